' Describes a stamp: its Id, name, text, owning Account_Id, layout string, size, image path,
' loaded Image, and flags for adding text and date. ImagePath and Image are separate, and nothing
' here keeps them in step, so replacing the picture means updating both. Defaults are 0, False,
' empty strings, or Nothing for the image, so a new instance reads as Id 0 with account 0.
Imports System.Drawing

Namespace Models
Public Class Stamp
    Private _Id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Private _Name As String = String.Empty
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Text As String = String.Empty
    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
        End Set
    End Property

    ''' <summary>
    ''' This links the stamp to an account by integer, and nothing here checks it against any
    ''' account.
    ''' </summary>
    Private _Account_Id As Integer = 0
    Public Property Account_Id() As Integer
        Get
            Return _Account_Id
        End Get
        Set(value As Integer)
            _Account_Id = value
        End Set
    End Property

    ''' <summary>
    ''' The layout is free text, and no set of allowed values is checked here.
    ''' </summary>
    Private _Layout As String = String.Empty
    Public Property Layout() As String
        Get
            Return _Layout
        End Get
        Set(value As String)
            _Layout = value
        End Set
    End Property

    Private _Size As Integer = 0
    Public Property Size() As Integer
        Get
            Return _Size
        End Get
        Set(value As Integer)
            _Size = value
        End Set
    End Property

    Private _ImagePath As String = String.Empty
    Public Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(value As String)
            _ImagePath = value
        End Set
    End Property

    Private _AddText As Boolean = False
    Public Property AddText() As Boolean
        Get
            Return _AddText
        End Get
        Set(value As Boolean)
            _AddText = value
        End Set
    End Property

    Private _AddDate As Boolean = False
    Public Property AddDate() As Boolean
        Get
            Return _AddDate
        End Get
        Set(value As Boolean)
            _AddDate = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer starting at 0, unlike the string of the same name on OldStampsDgv.
    ''' </summary>
    Private _uebergabeStatus As Integer = 0
    Public Property UebergabeStatus() As Integer
        Get
            Return _uebergabeStatus
        End Get
        Set(value As Integer)
            _uebergabeStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Holds only a reference, and nothing here disposes it. It stays Nothing even after ImagePath
    ''' is set, until it is assigned directly.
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

End Class
End Namespace
