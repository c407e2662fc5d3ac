' Carries archive settings as plain get/set pairs that Newtonsoft maps to and from JSON through
' the JsonProperty attributes. Most options come as a Boolean switch beside the string it governs,
' such as the two copy slots, the secondary archive and the trash folder. The class itself never
' checks that a path is filled in when its switch is on. Every string starts as an empty string
' and every Boolean as False, so keys missing from the JSON keep these defaults after
' deserializing.
Imports Newtonsoft.Json
Namespace JsonFunctions.Models
<JsonObject()>
Public Class ArchivSettings

    ''' <summary>
    ''' Stays empty when the JSON has no ArchivPfad key, but an explicit null in the JSON does
    ''' replace it with Nothing.
    ''' </summary>
    Private _archivPfad As String = String.Empty
    <JsonProperty> Public Property ArchivPfad As String
        Get
            Return _archivPfad
        End Get
        Set(value As String)
            _archivPfad = value
        End Set
    End Property

    Private _ckbKlassifizierung As Boolean = False
    <JsonProperty> Public Property CkbKlassifizierung As Boolean
        Get
            Return _ckbKlassifizierung
        End Get
        Set(value As Boolean)
            _ckbKlassifizierung = value
        End Set
    End Property

    Private _ckbRevilockEnable As Boolean = False
    <JsonProperty> Public Property CkbRevilockEnable As Boolean
        Get
            Return _ckbRevilockEnable
        End Get
        Set(value As Boolean)
            _ckbRevilockEnable = value
        End Set
    End Property

    ''' <summary>
    ''' In the first copy slot, this switch, the path in TbxArchivierungsKopie1 and its _kurz
    ''' companion are three independent values, so turning the switch off leaves the stored strings
    ''' untouched.
    ''' </summary>
    Private _cbxArchivierungsKopie1 As Boolean = False
    <JsonProperty> Public Property CbxArchivierungsKopie1 As Boolean
        Get
            Return _cbxArchivierungsKopie1
        End Get
        Set(value As Boolean)
            _cbxArchivierungsKopie1 = value
        End Set
    End Property

    Private _tbxArchivierungsKopie1 As String = String.Empty
    <JsonProperty> Public Property TbxArchivierungsKopie1 As String
        Get
            Return _tbxArchivierungsKopie1
        End Get
        Set(value As String)
            _tbxArchivierungsKopie1 = value
        End Set
    End Property


    Private _tbxArchivierungsKopie1_kurz As String = String.Empty
    <JsonProperty> Public Property TbxArchivierungsKopie1_kurz As String
        Get
            Return _tbxArchivierungsKopie1_kurz
        End Get
        Set(value As String)
            _tbxArchivierungsKopie1_kurz = value
        End Set
    End Property

    ''' <summary>
    ''' The second copy slot mirrors the first, with its own switch and two strings; the two slots
    ''' share no state.
    ''' </summary>
    Private _cbxArchivierungsKopie2 As Boolean = False
    <JsonProperty> Public Property CbxArchivierungsKopie2 As Boolean
        Get
            Return _cbxArchivierungsKopie2
        End Get
        Set(value As Boolean)
            _cbxArchivierungsKopie2 = value
        End Set
    End Property

    Private _tbxArchivierungsKopie2 As String = String.Empty
    <JsonProperty> Public Property TbxArchivierungsKopie2 As String
        Get
            Return _tbxArchivierungsKopie2
        End Get
        Set(value As String)
            _tbxArchivierungsKopie2 = value
        End Set
    End Property


    Private _tbxArchivierungsKopie2_kurz As String = String.Empty
    <JsonProperty> Public Property TbxArchivierungsKopie2_kurz As String
        Get
            Return _tbxArchivierungsKopie2_kurz
        End Get
        Set(value As String)
            _tbxArchivierungsKopie2_kurz = value
        End Set
    End Property

    ''' <summary>
    ''' The secondary archive switch has its path in TbxArchivSecondary. CkbArchivSecondaryAddArchiv
    ''' below is a separate flag and is stored whether or not this one is on.
    ''' </summary>
    Private _ckbArchivSecondary As Boolean = False
    <JsonProperty> Public Property CkbArchivSecondary As Boolean
        Get
            Return _ckbArchivSecondary
        End Get
        Set(value As Boolean)
            _ckbArchivSecondary = value
        End Set
    End Property

    Private _tbxArchivSecondary As String = String.Empty
    <JsonProperty> Public Property TbxArchivSecondary As String
        Get
            Return _tbxArchivSecondary
        End Get
        Set(value As String)
            _tbxArchivSecondary = value
        End Set
    End Property


    Private _ckbArchivSecondaryAddArchiv As Boolean = False
    <JsonProperty> Public Property CkbArchivSecondaryAddArchiv As Boolean
        Get
            Return _ckbArchivSecondaryAddArchiv
        End Get
        Set(value As Boolean)
            _ckbArchivSecondaryAddArchiv = value
        End Set
    End Property


    Private _ckbCopyCustomArchiveToArchive As Boolean = False
    <JsonProperty> Public Property CkbCopyCustomArchiveToArchive As Boolean
        Get
            Return _ckbCopyCustomArchiveToArchive
        End Get
        Set(value As Boolean)
            _ckbCopyCustomArchiveToArchive = value
        End Set
    End Property


    ''' <summary>
    ''' The trash switch is paired with TbxTrashFolder; clearing the switch keeps the folder string
    ''' as it was.
    ''' </summary>
    Private _ckbUserTrash As Boolean = False
    <JsonProperty> Public Property CkbUserTrash As Boolean
        Get
            Return _ckbUserTrash
        End Get
        Set(value As Boolean)
            _ckbUserTrash = value
        End Set
    End Property

    Private _tbxTrashFolder As String = String.Empty
    <JsonProperty> Public Property TbxTrashFolder As String
        Get
            Return _tbxTrashFolder
        End Get
        Set(value As String)
            _tbxTrashFolder = value
        End Set
    End Property

End Class
End Namespace
