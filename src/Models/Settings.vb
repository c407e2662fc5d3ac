Namespace Models
''' <summary>
''' One named setting. Value is always a string whatever it represents, so callers must convert it.
''' Berechtigungs_ID and Kategorie_ID default to 0.
''' </summary>
Public Class Settings
    Private _Id As Integer
    ''' <summary>
    ''' Defaults to 0 until assigned.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Private _Name As String
    ''' <summary>
    ''' Nothing here enforces unique names, so two instances may share a Name.
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Private _Value As String
    ''' <summary>
    ''' Integer.Parse throws on both Nothing and an empty string. For example, a stored "30" parses
    ''' to 30, but an unset Value would throw, so TryParse suits values that may be missing.
    ''' </summary>
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(value As String)
            _Value = value
        End Set
    End Property

    Private _Beschreibung As String
    Public Property Beschreibung() As String
        Get
            Return _Beschreibung
        End Get
        Set(value As String)
            _Beschreibung = value
        End Set
    End Property

    Private _Berechtigungs_ID As Integer
    ''' <summary>
    ''' Only stored. This class does not use or check it.
    ''' </summary>
    Public Property Berechtigungs_ID() As Integer
        Get
            Return _Berechtigungs_ID
        End Get
        Set(value As Integer)
            _Berechtigungs_ID = value
        End Set
    End Property

    Private _Kategorie_ID As Integer
    ''' <summary>
    ''' Stored only, like Berechtigungs_ID, with no check of its range.
    ''' </summary>
    Public Property Kategorie_ID() As Integer
        Get
            Return _Kategorie_ID
        End Get
        Set(value As Integer)
            _Kategorie_ID = value
        End Set
    End Property

End Class
End Namespace
