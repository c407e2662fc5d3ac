' Describes one stamp with its name, text, owner's user name, size, image and two flags for adding
' text and date. Compared with Stamp, it holds a user name instead of an account Id, and it keeps
' UebergabeStatus as a string rather than an integer, so copying between the two types needs a
' conversion. Values start as 0, False, an empty string, or Nothing for the image.
Imports System.Drawing

Namespace Models
Public Class OldStampsDgv
    Private _id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Private _stampName As String = String.Empty
    Public Property StampName() As String
        Get
            Return _stampName
        End Get
        Set(value As String)
            _stampName = value
        End Set
    End Property

    Private _stampText As String = String.Empty
    Public Property StampText() As String
        Get
            Return _stampText
        End Get
        Set(value As String)
            _stampText = value
        End Set
    End Property

    Private _userName As String = String.Empty
    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(value As String)
            _userName = value
        End Set
    End Property

    ''' <summary>
    ''' The size is a plain integer with no unit or range check, and it defaults to 0.
    ''' </summary>
    Private _size As Integer = 0
    Public Property Size() As Integer
        Get
            Return _size
        End Get
        Set(value As Integer)
            _size = value
        End Set
    End Property

    ''' <summary>
    ''' Holds only a reference to the image; nothing here disposes it, so the owner of the Image
    ''' stays responsible for it.
    ''' </summary>
    Private _image As Image = Nothing
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
        End Set
    End Property

    Private _addText As Boolean = False
    Public Property AddText() As Boolean
        Get
            Return _addText
        End Get
        Set(value As Boolean)
            _addText = value
        End Set
    End Property

    Private _addDate As Boolean = False
    Public Property AddDate() As Boolean
        Get
            Return _addDate
        End Get
        Set(value As Boolean)
            _addDate = value
        End Set
    End Property

    ''' <summary>
    ''' This is text here, whereas Stamp stores UebergabeStatus as an Integer, so moving a value
    ''' between them needs parsing or formatting.
    ''' </summary>
    Private _uebergabeStatus As String = String.Empty
    Public Property UebergabeStatus() As String
        Get
            Return _uebergabeStatus
        End Get
        Set(value As String)
            _uebergabeStatus = value
        End Set
    End Property

End Class
End Namespace
