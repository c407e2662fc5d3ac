' Describes one user as a mutable record: identity and login fields, display data, a block of
' per-user settings values, and an optional link to another User held in UserVertreter. All
' members are plain field/property pairs with no validation, so any consistency between them is
' left to the code that fills them. Apart from Uuid, which starts empty, and UserVertreter, which
' is explicitly Nothing, the fields take the language defaults: Nothing for strings, 0 for
' integers and False for Booleans.
Namespace Models
Public Class User

#Region "Properties"

    ''' <summary>
    ''' Defaults to 0 until assigned, so this class cannot tell 0 apart from an Id that was never
    ''' set.
    ''' </summary>
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property


    Private _Username As String
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            Me._Username = value
        End Set
    End Property

    ''' <summary>
    ''' Kept exactly as assigned; the class applies no transformation to the value.
    ''' </summary>
    Private _Password As String
    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal value As String)
            Me._Password = value
        End Set
    End Property

    Private _FirstName As String
    Public Property FirstName() As String
        Get
            Return Me._FirstName
        End Get
        Set(ByVal value As String)
            Me._FirstName = value
        End Set
    End Property


    Private _LastName As String
    Public Property LastName() As String
        Get
            Return Me._LastName
        End Get
        Set(ByVal value As String)
            Me._LastName = value
        End Set
    End Property

    Private _FilePath As String
    Public Property FilePath() As String
        Get
            Return Me._FilePath
        End Get
        Set(ByVal value As String)
            Me._FilePath = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer rather than a Boolean, so any number can be stored; this class gives no meaning
    ''' to particular values.
    ''' </summary>
    Private _UserActive As Integer
    Public Property UserActive() As Integer
        Get
            Return Me._UserActive
        End Get
        Set(ByVal value As Integer)
            Me._UserActive = value
        End Set
    End Property

    ''' <summary>
    ''' Held as plain text; nothing here parses or validates it.
    ''' </summary>
    Private _LastActiv As String
    Public Property LastActiv() As String
        Get
            Return Me._LastActiv
        End Get
        Set(ByVal value As String)
            Me._LastActiv = value
        End Set
    End Property

    Private _Abteilung As String
    Public Property Abteilung() As String
        Get
            Return Me._Abteilung
        End Get
        Set(ByVal value As String)
            Me._Abteilung = value
        End Set
    End Property

    Private _Farbe As String
    Public Property Farbe() As String
        Get
            Return Me._Farbe
        End Get
        Set(ByVal value As String)
            Me._Farbe = value
        End Set
    End Property

    ' Config Einstellungen
    Private _Setting_ckb_Mailimport As Boolean
    ''' <summary>
    ''' The Setting_ and Settings_ properties below are stored per user; they mix Booleans, strings
    ''' and Integers, each starting at its language default.
    ''' </summary>
    Public Property Setting_ckb_Mailimport() As Boolean
        Get
            Return Me._Setting_ckb_Mailimport
        End Get
        Set(ByVal value As Boolean)
            Me._Setting_ckb_Mailimport = value
        End Set
    End Property

    Private _Setting_ckb_ExtraArchivForm As Boolean
    Public Property Setting_ckb_ExtraArchivForm() As Boolean
        Get
            Return Me._Setting_ckb_ExtraArchivForm
        End Get
        Set(ByVal value As Boolean)
            Me._Setting_ckb_ExtraArchivForm = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string rather than a flag, so its allowed values are decided by whatever writes
    ''' it.
    ''' </summary>
    Private _Setting_Fristenmonitor_Popup As String
    Public Property Setting_Fristenmonitor_Popup() As String
        Get
            Return Me._Setting_Fristenmonitor_Popup
        End Get
        Set(ByVal value As String)
            Me._Setting_Fristenmonitor_Popup = value
        End Set
    End Property

    Private _Setting_ckb_OverSaveVersion As Boolean
    Public Property Setting_ckb_OverSaveVersion() As Boolean
        Get
            Return Me._Setting_ckb_OverSaveVersion
        End Get
        Set(ByVal value As Boolean)
            Me._Setting_ckb_OverSaveVersion = value
        End Set
    End Property

    Private _Setting_ckb_GlobalePostfachsuche As Boolean
    Public Property Setting_ckb_GlobalePostfachsuche() As Boolean
        Get
            Return Me._Setting_ckb_GlobalePostfachsuche
        End Get
        Set(ByVal value As Boolean)
            Me._Setting_ckb_GlobalePostfachsuche = value
        End Set
    End Property

    Private _Setting_ckb_datev_2 As Boolean
    Public Property Setting_ckb_datev_2() As Boolean
        Get
            Return Me._Setting_ckb_datev_2
        End Get
        Set(ByVal value As Boolean)
            Me._Setting_ckb_datev_2 = value
        End Set
    End Property

    Private _Setting_tbx_datev_2 As String
    Public Property Setting_tbx_datev_2() As String
        Get
            Return Me._Setting_tbx_datev_2
        End Get
        Set(ByVal value As String)
            Me._Setting_tbx_datev_2 = value
        End Set
    End Property


    Private _Setting_ckb_GlobalePostfachsucheOpen As Boolean
    Public Property Setting_ckb_GlobalePostfachsucheOpen() As Boolean
        Get
            Return Me._Setting_ckb_GlobalePostfachsucheOpen
        End Get
        Set(ByVal value As Boolean)
            Me._Setting_ckb_GlobalePostfachsucheOpen = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer that defaults to 0; this class does not enforce any range for it.
    ''' </summary>
    Private _Settings_cb_smartControl_Activation As Integer
    Public Property Settings_cb_smartControl_Activation() As Integer
        Get
            Return Me._Settings_cb_smartControl_Activation
        End Get
        Set(ByVal value As Integer)
            Me._Settings_cb_smartControl_Activation = value
        End Set
    End Property

    Private _Settings_chb_smartControl_Key As String
    Public Property Settings_chb_smartControl_Key() As String
        Get
            Return Me._Settings_chb_smartControl_Key
        End Get
        Set(ByVal value As String)
            Me._Settings_chb_smartControl_Key = value
        End Set
    End Property

    Private _BI As Boolean
    ''' <summary>
    ''' Declared without an access modifier, which for a property in a class means Public, so it is
    ''' as reachable as the other properties.
    ''' </summary>
    Property BI() As Boolean
        Get
            Return Me._BI
        End Get
        Set(ByVal value As Boolean)
            Me._BI = value
        End Set
    End Property
    Private _buttonId As Integer
    Public Property ButtonId() As Integer
        Get
            Return Me._buttonId
        End Get
        Set(ByVal value As Integer)
            Me._buttonId = value
        End Set
    End Property

    ''' <summary>
    ''' The sort order is kept as a free-form string; nothing here checks its format.
    ''' </summary>
    Private _postfachDGVSortorder As String
    Public Property PostfachDGVSortorder() As String
        Get
            Return Me._postfachDGVSortorder
        End Get
        Set(ByVal value As String)
            Me._postfachDGVSortorder = value
        End Set
    End Property

    ''' <summary>
    ''' uuid of user
    ''' </summary>
    Private _uuid As String = String.Empty
    ''' <summary>
    ''' The only string here initialised to empty, so reading it before assignment returns an empty
    ''' string rather than Nothing.
    ''' </summary>
    Public Property Uuid() As String
        Get
            Return Me._uuid
        End Get
        Set(ByVal value As String)
            Me._uuid = value
        End Set
    End Property


    ''' <summary>
    ''' user Obj of UserVertreter
    ''' </summary>
    Private _userVertreter As User = Nothing
    ''' <summary>
    ''' Refers to another User. Nothing stops a chain of such links or a user pointing to itself, so
    ''' code that follows this link must stop on its own.
    ''' </summary>
    Public Property UserVertreter() As User
        Get
            Return Me._userVertreter
        End Get
        Set(ByVal value As User)
            Me._userVertreter = value
        End Set
    End Property

#End Region

End Class
End Namespace
