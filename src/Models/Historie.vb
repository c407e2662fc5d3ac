' Holds one history record as settable fields with no logic, defaults or validation, so strings
' start as Nothing and integers as 0 until a caller assigns them. DocumentRepositorie.GetDocInHist
' fills only Filename, User_aktuell and guid from its query. Every other member of an instance it
' returns keeps its default. Date-like values such as Time_Create, Frist1 and Frist2 are strings,
' so any date handling has to parse them.
Namespace Models

''' <summary>
''' Properties declared without an access modifier are Public in a VB class, so every member below
''' is readable and writable from outside, while the backing fields stay Private.
''' </summary>
Public Class Historie
    ''' <summary>
    ''' Id defaults to 0 and nothing here assigns it, so a 0 can mean the value was never set rather
    ''' than a real row id.
    ''' </summary>
    Private _Id As Integer
    Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Private _Filename As String
    Property Filename() As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property

    ''' <summary>
    ''' User_before and User_aktuell are two independent strings; nothing here keeps them in step or
    ''' copies one into the other.
    ''' </summary>
    Private _User_before As String
    Property User_before() As String
        Get
            Return _User_before
        End Get
        Set(ByVal value As String)
            _User_before = value
        End Set
    End Property

    Private _User_aktuell As String
    Property User_aktuell() As String
        Get
            Return _User_aktuell
        End Get
        Set(ByVal value As String)
            _User_aktuell = value
        End Set
    End Property

    Private _State As String
    Property State() As String
        Get
            Return _State
        End Get
        Set(ByVal value As String)
            _State = value
        End Set
    End Property

    ''' <summary>
    ''' Time_Create and Date_DocName are strings, not dates, so comparing or sorting them compares
    ''' text; that matches time order only if the stored format does.
    ''' </summary>
    Private _Time_Create As String
    Property Time_Create() As String
        Get
            Return _Time_Create
        End Get
        Set(ByVal value As String)
            _Time_Create = value
        End Set
    End Property

    Private _Date_DocName As String
    Property Date_DocName() As String
        Get
            Return _Date_DocName
        End Get
        Set(ByVal value As String)
            _Date_DocName = value
        End Set
    End Property

    ''' <summary>
    ''' Multi_Stamp is an Integer that defaults to 0; the class puts no range on it.
    ''' </summary>
    Private _Multi_Stamp As Integer
    Property Multi_Stamp() As Integer
        Get
            Return _Multi_Stamp
        End Get
        Set(ByVal value As Integer)
            _Multi_Stamp = value
        End Set
    End Property

    ''' <summary>
    ''' Frist1 and Frist2 pair with Bezeichnung_Frist1 and Bezeichnung_Frist2 only by name; the
    ''' class does not link them, so the caller must update both members of a pair.
    ''' </summary>
    Private _Frist1 As String
    Property Frist1() As String
        Get
            Return _Frist1
        End Get
        Set(ByVal value As String)
            _Frist1 = value
        End Set
    End Property

    Private _Frist2 As String
    Property Frist2() As String
        Get
            Return _Frist2
        End Get
        Set(ByVal value As String)
            _Frist2 = value
        End Set
    End Property

    Private _Bezeichnung_Frist1 As String
    Property Bezeichnung_Frist1() As String
        Get
            Return _Bezeichnung_Frist1
        End Get
        Set(ByVal value As String)
            _Bezeichnung_Frist1 = value
        End Set
    End Property

    Private _Bezeichnung_Frist2 As String
    Property Bezeichnung_Frist2() As String
        Get
            Return _Bezeichnung_Frist2
        End Get
        Set(ByVal value As String)
            _Bezeichnung_Frist2 = value
        End Set
    End Property

    ''' <summary>
    ''' Fristen_erledigt is a String, not a Boolean, so callers must compare text.
    ''' </summary>
    Private _Fristen_erledigt As String
    Property Fristen_erledigt() As String
        Get
            Return _Fristen_erledigt
        End Get
        Set(ByVal value As String)
            _Fristen_erledigt = value
        End Set
    End Property

    ''' <summary>
    ''' Akte_Id stays 0 until set, like Id.
    ''' </summary>
    Private _Akte_Id As Integer
    Property Akte_Id() As Integer
        Get
            Return _Akte_Id
        End Get
        Set(ByVal value As Integer)
            _Akte_Id = value
        End Set
    End Property

    ''' <summary>
    ''' The vw_ members are plain strings; vw_dynval1 to vw_dynval5 are five separate slots rather
    ''' than a collection, so code that handles all of them must name each one.
    ''' </summary>
    Private _vw_klassifizierung As String
    Property vw_klassifizierung() As String
        Get
            Return _vw_klassifizierung
        End Get
        Set(ByVal value As String)
            _vw_klassifizierung = value
        End Set
    End Property

    Private _vw_herkunft As String
    Property vw_herkunft() As String
        Get
            Return _vw_herkunft
        End Get
        Set(ByVal value As String)
            _vw_herkunft = value
        End Set
    End Property

    Private _vw_doktyp As String
    Property vw_doktyp() As String
        Get
            Return _vw_doktyp
        End Get
        Set(ByVal value As String)
            _vw_doktyp = value
        End Set
    End Property

    Private _vw_dynval1 As String
    Property vw_dynval1() As String
        Get
            Return _vw_dynval1
        End Get
        Set(ByVal value As String)
            _vw_dynval1 = value
        End Set
    End Property

    Private _vw_dynval2 As String
    Property vw_dynval2() As String
        Get
            Return _vw_dynval2
        End Get
        Set(ByVal value As String)
            _vw_dynval2 = value
        End Set
    End Property

    Private _vw_dynval3 As String
    Property vw_dynval3() As String
        Get
            Return _vw_dynval3
        End Get
        Set(ByVal value As String)
            _vw_dynval3 = value
        End Set
    End Property

    Private _vw_dynval4 As String
    Property vw_dynval4() As String
        Get
            Return _vw_dynval4
        End Get
        Set(ByVal value As String)
            _vw_dynval4 = value
        End Set
    End Property

    Private _vw_dynval5 As String
    Property vw_dynval5() As String
        Get
            Return _vw_dynval5
        End Get
        Set(ByVal value As String)
            _vw_dynval5 = value
        End Set
    End Property

    ''' <summary>
    ''' Datevsended, ocr_full_ready and is_info_letter are Integers, not Booleans, so any flag-style
    ''' test has to compare numbers.
    ''' </summary>
    Private _datevsended As Integer
    Property Datevsended() As Integer
        Get
            Return _datevsended
        End Get
        Set(ByVal value As Integer)
            _datevsended = value
        End Set
    End Property

    ''' <summary>
    ''' The meta_ strings are independent of each other and of the vw_ group, and none has a
    ''' default.
    ''' </summary>
    Private _meta_mandant As String
    Property meta_mandant() As String
        Get
            Return _meta_mandant
        End Get
        Set(ByVal value As String)
            _meta_mandant = value
        End Set
    End Property
    Private _meta_status As String
    Property meta_status() As String
        Get
            Return _meta_status
        End Get
        Set(ByVal value As String)
            _meta_status = value
        End Set
    End Property
    Private _meta_projekt As String
    Property meta_projekt() As String
        Get
            Return _meta_projekt
        End Get
        Set(ByVal value As String)
            _meta_projekt = value
        End Set
    End Property
    Private _meta_gewerk As String
    Property meta_gewerk() As String
        Get
            Return _meta_gewerk
        End Get
        Set(ByVal value As String)
            _meta_gewerk = value
        End Set
    End Property
    Private _meta_metadaten As String
    Property meta_metadaten() As String
        Get
            Return _meta_metadaten
        End Get
        Set(ByVal value As String)
            _meta_metadaten = value
        End Set
    End Property
    Private _ocr_full As String
    Property ocr_full() As String
        Get
            Return _ocr_full
        End Get
        Set(ByVal value As String)
            _ocr_full = value
        End Set
    End Property
    Private _ocr_full_ready As Integer
    Property ocr_full_ready() As Integer
        Get
            Return _ocr_full_ready
        End Get
        Set(ByVal value As Integer)
            _ocr_full_ready = value
        End Set
    End Property
    Private _is_info_letter As Integer
    Property is_info_letter() As Integer
        Get
            Return _is_info_letter
        End Get
        Set(ByVal value As Integer)
            _is_info_letter = value
        End Set
    End Property
    ''' <summary>
    ''' info_document_id is an Integer that stays 0 unless assigned.
    ''' </summary>
    Private _info_document_id As Integer
    Property info_document_id() As Integer
        Get
            Return _info_document_id
        End Get
        Set(ByVal value As Integer)
            _info_document_id = value
        End Set
    End Property
    Private _guid As String
    ''' <summary>
    ''' VB names are case-insensitive, so inside this class guid refers to this property, and the
    ''' framework type must be written as System.Guid; GetDocInHist fills it from the VW_GUID column
    ''' as text.
    ''' </summary>
    Property guid() As String
        Get
            Return _guid
        End Get
        Set(ByVal value As String)
            _guid = value
        End Set
    End Property

End Class

End Namespace
