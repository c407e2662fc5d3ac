Namespace Models
''' <summary>
''' Plain data holder for one stored document. Reference-type fields start as Nothing and integer
''' fields as 0. Only customArchivPath is normalized.
''' </summary>
Public Class Document
    Private _Id As Integer
    ''' <summary>
    ''' Every property in this class except customArchivPath is a plain pass-through. The setter
    ''' stores the value unchanged and the getter returns it, with no trimming, validation or change
    ''' notification.
    ''' </summary>
    Public Property Id() As Integer
        Get
            ' Reads 0 on a fresh instance, so this class alone cannot tell an unset Id from one
            ' explicitly set to 0.
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    ''' <summary>
    ''' Filename and Extension are stored separately, and nothing here joins them or checks for a
    ''' leading dot. For example, a caller that simply concatenates "report" and "pdf" gets
    ''' "reportpdf" unless it adds the dot itself.
    ''' </summary>
    Private _Filename As String
    Public Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(value As String)
            _Filename = value
        End Set
    End Property

    Private _Extension As String
    Public Property Extension() As String
        Get
            Return _Extension
        End Get
        Set(value As String)
            _Extension = value
        End Set
    End Property

    ''' <summary>
    ''' Free text. No set of allowed values is enforced, so comparisons depend on the exact spelling
    ''' and case the caller stored.
    ''' </summary>
    Private _Archiv_Typ As String
    Public Property Archiv_Typ() As String
        Get
            Return _Archiv_Typ
        End Get
        Set(value As String)
            _Archiv_Typ = value
        End Set
    End Property

    ''' <summary>
    ''' Version is kept as a string, so nothing here orders or compares versions numerically.
    ''' </summary>
    Private _Version As String
    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(value As String)
            _Version = value
        End Set
    End Property

    Private _Abstammung As Integer
    ''' <summary>
    ''' Defaults to 0, and nothing here checks it against Id or against any other record.
    ''' </summary>
    Public Property Abstammung() As Integer
        Get
            Return _Abstammung
        End Get
        Set(value As Integer)
            _Abstammung = value
        End Set
    End Property

    ''' <summary>
    ''' Time and date values are kept as strings. This class neither parses nor validates their
    ''' format.
    ''' </summary>
    Private _Time_Create As String
    Public Property Time_Create() As String
        Get
            Return _Time_Create
        End Get
        Set(value As String)
            _Time_Create = value
        End Set
    End Property

    Private _Date_DocName As String
    ''' <summary>
    ''' Like Time_Create, this is text. Ordinal string comparison only matches date order when both
    ''' values use the same fixed-width, most-significant-first layout. For example, "2.1" sorts
    ''' after "10.1" as text.
    ''' </summary>
    Public Property Date_DocName() As String
        Get
            Return _Date_DocName
        End Get
        Set(value As String)
            _Date_DocName = value
        End Set
    End Property

    Private _User As String
    ''' <summary>
    ''' User and State accept any string, including Nothing and the empty string, which stay
    ''' distinct when read back.
    ''' </summary>
    Public Property User() As String
        Get
            Return _User
        End Get
        Set(value As String)
            _User = value
        End Set
    End Property

    Private _State As String
    Public Property State() As String
        Get
            Return _State
        End Get
        Set(value As String)
            _State = value
        End Set
    End Property

    Private _Muster_Id As Integer
    ''' <summary>
    ''' Muster_Id and Bereiche_Id default to 0. Nothing here confirms that they refer to an existing
    ''' record.
    ''' </summary>
    Public Property Muster_Id() As Integer
        Get
            Return _Muster_Id
        End Get
        Set(value As Integer)
            _Muster_Id = value
        End Set
    End Property

    Private _Bereiche_Id As Integer
    Public Property Bereiche_Id() As Integer
        Get
            Return _Bereiche_Id
        End Get
        Set(value As Integer)
            _Bereiche_Id = value
        End Set
    End Property

    Private _OCR_Full As String
    ''' <summary>
    ''' No length limit or encoding check is applied to this text.
    ''' </summary>
    Public Property OCR_Full() As String
        Get
            Return _OCR_Full
        End Get
        Set(value As String)
            _OCR_Full = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer flag rather than a Boolean. Its values are not checked here.
    ''' </summary>
    Private _OCR_Full_ready As Integer
    ''' <summary>
    ''' Set independently of OCR_Full, so a reader can see text present while this flag is still 0,
    ''' or the flag set while OCR_Full is Nothing. Callers must update both.
    ''' </summary>
    Public Property OCR_Full_ready() As Integer
        Get
            Return _OCR_Full_ready
        End Get
        Set(value As Integer)
            _OCR_Full_ready = value
        End Set
    End Property

    Private _Version_changes As String
    ''' <summary>
    ''' Independent of Version. Changing Version does not clear or append to this field.
    ''' </summary>
    Public Property Version_changes() As String
        Get
            Return _Version_changes
        End Get
        Set(value As String)
            _Version_changes = value
        End Set
    End Property

    Private _Frist1 As String
    ''' <summary>
    ''' Frist1, Frist2 and the two Bezeichnung_Frist fields are linked only by their names. Clearing
    ''' Frist1 leaves Bezeichnung_Frist1 unchanged, so callers must keep each pair consistent
    ''' themselves.
    ''' </summary>
    Public Property Frist1() As String
        Get
            Return _Frist1
        End Get
        Set(value As String)
            _Frist1 = value
        End Set
    End Property

    Private _Frist2 As String
    Public Property Frist2() As String
        Get
            Return _Frist2
        End Get
        Set(value As String)
            _Frist2 = value
        End Set
    End Property

    Private _Bezeichnung_Frist1 As String
    Public Property Bezeichnung_Frist1() As String
        Get
            Return _Bezeichnung_Frist1
        End Get
        Set(value As String)
            _Bezeichnung_Frist1 = value
        End Set
    End Property

    Private _Bezeichnung_Frist2 As String
    Public Property Bezeichnung_Frist2() As String
        Get
            Return _Bezeichnung_Frist2
        End Get
        Set(value As String)
            _Bezeichnung_Frist2 = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string, not a Boolean.
    ''' </summary>
    Private _Fristen_erledigt As String
    ''' <summary>
    ''' Because any text is accepted, callers that test this value must agree on its exact spelling
    ''' and case.
    ''' </summary>
    Public Property Fristen_erledigt() As String
        Get
            Return _Fristen_erledigt
        End Get
        Set(value As String)
            _Fristen_erledigt = value
        End Set
    End Property

    Private _Akte_Id As Integer
    ''' <summary>
    ''' Defaults to 0 like the other Id fields, with no reference check here.
    ''' </summary>
    Public Property Akte_Id() As Integer
        Get
            Return _Akte_Id
        End Get
        Set(value As Integer)
            _Akte_Id = value
        End Set
    End Property

    Private _vw_klassifizierung As String
    ''' <summary>
    ''' The vw_klassifizierung, vw_herkunft and vw_doktyp fields are unchecked strings that stay
    ''' Nothing until assigned.
    ''' </summary>
    Public Property vw_klassifizierung() As String
        Get
            Return _vw_klassifizierung
        End Get
        Set(value As String)
            _vw_klassifizierung = value
        End Set
    End Property

    Private _vw_herkunft As String
    Public Property vw_herkunft() As String
        Get
            Return _vw_herkunft
        End Get
        Set(value As String)
            _vw_herkunft = value
        End Set
    End Property

    Private _vw_doktyp As String
    Public Property vw_doktyp() As String
        Get
            Return _vw_doktyp
        End Get
        Set(value As String)
            _vw_doktyp = value
        End Set
    End Property

    ''' <summary>
    ''' The five vw_dynval fields are independent strings. No count, order or format is enforced
    ''' among them.
    ''' </summary>
    Private _vw_dynval1 As String
    Public Property vw_dynval1() As String
        Get
            Return _vw_dynval1
        End Get
        Set(value As String)
            _vw_dynval1 = value
        End Set
    End Property

    Private _vw_dynval2 As String
    Public Property vw_dynval2() As String
        Get
            Return _vw_dynval2
        End Get
        Set(value As String)
            _vw_dynval2 = value
        End Set
    End Property

    Private _vw_dynval3 As String
    Public Property vw_dynval3() As String
        Get
            Return _vw_dynval3
        End Get
        Set(value As String)
            _vw_dynval3 = value
        End Set
    End Property

    Private _vw_dynval4 As String
    Public Property vw_dynval4() As String
        Get
            Return _vw_dynval4
        End Get
        Set(value As String)
            _vw_dynval4 = value
        End Set
    End Property

    Private _vw_dynval5 As String
    Public Property vw_dynval5() As String
        Get
            Return _vw_dynval5
        End Get
        Set(value As String)
            _vw_dynval5 = value
        End Set
    End Property

    Private _meta_mandant As String
    ''' <summary>
    ''' The meta_ fields are independent unchecked strings. None of them is derived from or kept in
    ''' step with another field in this class.
    ''' </summary>
    Public Property meta_mandant() As String
        Get
            Return _meta_mandant
        End Get
        Set(value As String)
            _meta_mandant = value
        End Set
    End Property

    Private _meta_status As String
    Public Property meta_status() As String
        Get
            Return _meta_status
        End Get
        Set(value As String)
            _meta_status = value
        End Set
    End Property

    Private _meta_projekt As String
    Public Property meta_projekt() As String
        Get
            Return _meta_projekt
        End Get
        Set(value As String)
            _meta_projekt = value
        End Set
    End Property

    Private _meta_gewerk As String
    Public Property meta_gewerk() As String
        Get
            Return _meta_gewerk
        End Get
        Set(value As String)
            _meta_gewerk = value
        End Set
    End Property

    Private _meta_metadaten As String
    Public Property meta_metadaten() As String
        Get
            Return _meta_metadaten
        End Get
        Set(value As String)
            _meta_metadaten = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer flag. Nothing here ties it to customArchivPath, so a path can be set while this
    ''' is 0.
    ''' </summary>
    Private _isCustomArchiv As Integer
    ''' <summary>
    ''' Accepts any Integer, not only 0 and 1. Callers that treat it as a flag decide for themselves
    ''' how other values count.
    ''' </summary>
    Public Property isCustomArchiv() As Integer
        Get
            Return _isCustomArchiv
        End Get
        Set(value As Integer)
            _isCustomArchiv = value
        End Set
    End Property

    ''' <summary>
    ''' Both the getter and the setter map Nothing to String.Empty. Callers can therefore use string
    ''' methods on it without a null check.
    ''' </summary>
    Private _customArchivPath As String
    Public Property customArchivPath() As String
        Get
            ' Nothing is mapped here as well as in the setter because the backing field starts as
            ' Nothing on a new instance, and the setter may never have run.
            If _customArchivPath Is Nothing Then
                Return String.Empty
            Else
                Return _customArchivPath
            End If
        End Get
        Set(value As String)
            ' Only Nothing is replaced. For example, assigning Nothing stores "", so a later read
            ' gives Length 0 instead of throwing NullReferenceException. An empty string or
            ' whitespace is stored exactly as given.
            If value Is Nothing Then
                value = String.Empty
            End If
            _customArchivPath = value
        End Set
    End Property

    ''' <summary>
    ''' Held as plain text. This class does not check that it is a well-formed GUID.
    ''' </summary>
    Private _GuIDString As String
    ''' <summary>
    ''' Any string is accepted, including Nothing, so callers that need a Guid must parse it and
    ''' handle failure.
    ''' </summary>
    Public Property GUIDString() As String
        Get
            Return _GuIDString
        End Get
        Set(value As String)
            _GuIDString = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a string, like the other dates in this class.
    ''' </summary>
    Private _BelegDatum As String
    ''' <summary>
    ''' Any format is accepted, and ordering it as text has the same limits as the other date
    ''' strings here.
    ''' </summary>
    Public Property BelegDatum() As String
        Get
            Return _BelegDatum
        End Get
        Set(value As String)
            _BelegDatum = value
        End Set
    End Property

End Class
End Namespace
