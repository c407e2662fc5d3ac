' Defines settings and key containers that Newtonsoft.Json converts to and from JSON.
' InterfacesSettings and ExpertenSettings each hold a flat set of flags, texts and numbers.
' RegKeys wraps a list of Key entries, and each entry is a Fingerprint/RegKey pair. Every value
' lives in a private field with an initializer, and its public property only reads or writes that
' field, with no validation. Json.NET builds these objects through their parameterless constructor
' before it applies the keys it finds, so the initializers act as defaults for any key missing
' from a stored file.
Imports Newtonsoft.Json

Namespace JsonFunctions.Models
''' <summary>
''' No JsonProperty here gives a name, so each JSON key is exactly the property name. Renaming a
''' property changes its key, and a file written under the old name then loads that value as the
''' field's default.
''' </summary>
<JsonObject>
Public Class InterfacesSettings
    ''' <summary>
    ''' Kept as a String with default "0" rather than a number, so callers compare or parse text; an
    ''' absent key yields "0", not Nothing.
    ''' </summary>
    Private _rbnFibuInterface As String = "0"
    Private _ckbSFrim As Boolean = False
    ''' <summary>
    ''' String fields start as String.Empty, so an object built in code, or loaded from JSON that
    ''' lacks these keys, returns no Nothing here; an explicit JSON null can still set Nothing
    ''' through the setter.
    ''' </summary>
    Private _tbxKontorahmen1 As String = String.Empty
    Private _tbxBerater As String = String.Empty
    Private _tbxKontorahmen2 As String = String.Empty
    Private _ckbDatevIFDirektArchiv As Boolean = False
    Private _ckbDatevIFDuevos As Boolean = False
    Private _ckbDatevIFSWG As Boolean = False
    ''' <summary>
    ''' Plain Integer with default 0; nothing here limits its range, so any value in the JSON is
    ''' accepted as is.
    ''' </summary>
    Private _datevStandardbuchung As Integer = 0
    Private _ckbDatev As Boolean = False
    Private _tbxDatev As String = String.Empty
    ''' <summary>
    ''' Unlike the other fields it has no control-style prefix, but it is serialized the same way,
    ''' under the key FreitextAlsBuchungstext.
    ''' </summary>
    Private _freitextAlsBuchungstext As Boolean = False

    <JsonProperty>
    Public Property RbnFibuInterface() As String
        Get
            Return _rbnFibuInterface
        End Get
        Set(ByVal value As String)
            _rbnFibuInterface = value
        End Set
    End Property
    <JsonProperty>
    Public Property CkbSFrim() As Boolean
        Get
            Return _ckbSFrim
        End Get
        Set(ByVal value As Boolean)
            _ckbSFrim = value
        End Set
    End Property
    <JsonProperty>
    Public Property TbxKontorahmen1() As String
        Get
            Return _tbxKontorahmen1
        End Get
        Set(ByVal value As String)
            _tbxKontorahmen1 = value
        End Set
    End Property
    <JsonProperty>
    Public Property TbxBerater() As String
        Get
            Return _tbxBerater
        End Get
        Set(ByVal value As String)
            _tbxBerater = value
        End Set
    End Property
    <JsonProperty>
    Public Property TbxKontorahmen2() As String
        Get
            Return _tbxKontorahmen2
        End Get
        Set(ByVal value As String)
            _tbxKontorahmen2 = value
        End Set
    End Property
    <JsonProperty>
    Public Property CkbDatevIFDirektArchiv() As Boolean
        Get
            Return _ckbDatevIFDirektArchiv
        End Get
        Set(ByVal value As Boolean)
            _ckbDatevIFDirektArchiv = value
        End Set
    End Property
    <JsonProperty>
    Public Property CkbDatevIFDuevos() As Boolean
        Get
            Return _ckbDatevIFDuevos
        End Get
        Set(ByVal value As Boolean)
            _ckbDatevIFDuevos = value
        End Set
    End Property
    <JsonProperty>
    Public Property CkbDatevIFSWG() As Boolean
        Get
            Return _ckbDatevIFSWG
        End Get
        Set(ByVal value As Boolean)
            _ckbDatevIFSWG = value
        End Set
    End Property
    <JsonProperty>
    Public Property DatevStandardbuchung() As Integer
        Get
            Return _datevStandardbuchung
        End Get
        Set(ByVal value As Integer)
            _datevStandardbuchung = value
        End Set
    End Property
    <JsonProperty>
    Public Property CkbDatev() As Boolean
        Get
            Return _ckbDatev
        End Get
        Set(ByVal value As Boolean)
            _ckbDatev = value
        End Set
    End Property
    <JsonProperty>
    Public Property TbxDatev() As String
        Get
            Return _tbxDatev
        End Get
        Set(ByVal value As String)
            _tbxDatev = value
        End Set
    End Property
    <JsonProperty>
    Public Property FreitextAlsBuchungstext() As Boolean
        Get
            Return _freitextAlsBuchungstext
        End Get
        Set(ByVal value As Boolean)
            _freitextAlsBuchungstext = value
        End Set
    End Property
End Class

''' <summary>
''' Follows the same pattern as InterfacesSettings; only the defaults differ, so check each field
''' initializer before assuming a flag starts False.
''' </summary>
<JsonObject>
Public Class ExpertenSettings
    Private _cbxUseVerschlagwortungOld As Boolean = False
    ''' <summary>
    ''' One of the two flags in this class that default to True, the other being
    ''' _cbxLoadDocsOnShown; a file without this key loads it as True.
    ''' </summary>
    Private _cbxUseVerschlagwortungExtended As Boolean = True
    Private _cbxAktiviereMandanten As Boolean = False
    Private _chbxBenutzeDatumBeiVerschl As Boolean = False
    Private _mcbxDubletten As Boolean = False
    ''' <summary>
    ''' Defaults to True, so it stays on unless the JSON explicitly stores false.
    ''' </summary>
    Private _cbxLoadDocsOnShown As Boolean = True
    Private _chbxZahlungsbedingungen As Boolean = False
    Private _cbxFristDurchVSWExtended As Boolean = False
    Private _ckbPostfachColumnsExtended As Boolean = False
    Private _cboBelegnummerVorDatum As Boolean = False
    Private _chbxFreitextNichtUebergeben As Boolean = False
    Private _chbxFreitextFettFarbig As Boolean = False
    ''' <summary>
    ''' Empty by default; the property does no parsing, so any color text in the JSON passes through
    ''' unchanged.
    ''' </summary>
    Private _freitextColor As String = String.Empty
    ''' <summary>
    ''' The underscore carries over into the property name Ckb_Volltextoptimierung, which is also
    ''' the JSON key.
    ''' </summary>
    Private _ckb_Volltextoptimierung As Boolean = False
    Private _chkOcrtools As Boolean = False
    ''' <summary>
    ''' Starts at -1 rather than 0, so a value that was never stored stays distinguishable from an
    ''' explicit 0 in the file.
    ''' </summary>
    Private _CBOCRToolQuality As Integer = -1
    Private _chkAutoDeskew As Boolean = False
    Private _cbxOCRTool32bit As Boolean = False

    <JsonProperty>
    Public Property CbxUseVerschlagwortungOld() As Boolean
        Get
            Return _cbxUseVerschlagwortungOld
        End Get
        Set(ByVal value As Boolean)
            _cbxUseVerschlagwortungOld = value
        End Set
    End Property
    <JsonProperty>
    Public Property CbxUseVerschlagwortungExtended() As Boolean
        Get
            Return _cbxUseVerschlagwortungExtended
        End Get
        Set(ByVal value As Boolean)
            _cbxUseVerschlagwortungExtended = value
        End Set
    End Property
    <JsonProperty>
    Public Property CbxAktiviereMandanten() As Boolean
        Get
            Return _cbxAktiviereMandanten
        End Get
        Set(ByVal value As Boolean)
            _cbxAktiviereMandanten = value
        End Set
    End Property
    <JsonProperty>
    Public Property ChbxBenutzeDatumBeiVerschl() As Boolean
        Get
            Return _chbxBenutzeDatumBeiVerschl
        End Get
        Set(ByVal value As Boolean)
            _chbxBenutzeDatumBeiVerschl = value
        End Set
    End Property
    <JsonProperty>
    Public Property McbxDubletten() As Boolean
        Get
            Return _mcbxDubletten
        End Get
        Set(ByVal value As Boolean)
            _mcbxDubletten = value
        End Set
    End Property
    <JsonProperty>
    Public Property CbxLoadDocsOnShown() As Boolean
        Get
            Return _cbxLoadDocsOnShown
        End Get
        Set(ByVal value As Boolean)
            _cbxLoadDocsOnShown = value
        End Set
    End Property
    <JsonProperty>
    Public Property ChbxZahlungsbedingungen() As Boolean
        Get
            Return _chbxZahlungsbedingungen
        End Get
        Set(ByVal value As Boolean)
            _chbxZahlungsbedingungen = value
        End Set
    End Property
    <JsonProperty>
    Public Property CbxFristDurchVSWExtended() As Boolean
        Get
            Return _cbxFristDurchVSWExtended
        End Get
        Set(ByVal value As Boolean)
            _cbxFristDurchVSWExtended = value
        End Set
    End Property
    <JsonProperty>
    Public Property CkbPostfachColumnsExtended() As Boolean
        Get
            Return _ckbPostfachColumnsExtended
        End Get
        Set(ByVal value As Boolean)
            _ckbPostfachColumnsExtended = value
        End Set
    End Property

    <JsonProperty>
    Public Property CboBelegnummerVorDatum() As Boolean
        Get
            Return _cboBelegnummerVorDatum
        End Get
        Set(ByVal value As Boolean)
            _cboBelegnummerVorDatum = value
        End Set
    End Property

    <JsonProperty>
    Public Property Ckb_Volltextoptimierung() As Boolean
        Get
            Return _ckb_Volltextoptimierung
        End Get
        Set(ByVal value As Boolean)
            _ckb_Volltextoptimierung = value
        End Set
    End Property

    <JsonProperty>
    Public Property ChkOcrtools() As Boolean
        Get
            Return _chkOcrtools
        End Get
        Set(ByVal value As Boolean)
            _chkOcrtools = value
        End Set
    End Property

    <JsonProperty>
    Public Property CBOCRToolQuality() As Integer
        Get
            Return _CBOCRToolQuality
        End Get
        Set(ByVal value As Integer)
            _CBOCRToolQuality = value
        End Set
    End Property

    <JsonProperty>
    Public Property ChkAutoDeskew() As Boolean
        Get
            Return _chkAutoDeskew
        End Get
        Set(ByVal value As Boolean)
            _chkAutoDeskew = value
        End Set
    End Property

    <JsonProperty>
    Public Property CbxOCRTool32bit() As Boolean
        Get
            Return _cbxOCRTool32bit
        End Get
        Set(ByVal value As Boolean)
            _cbxOCRTool32bit = value
        End Set
    End Property
    ''' <summary>
    ''' Declared after the OCR properties although its field sits earlier; Json.NET matches keys by
    ''' name, not by position, so the order does not affect loading.
    ''' </summary>
    <JsonProperty>
    Public Property ChbxFreitextNichtUebergeben() As Boolean
        Get
            Return _chbxFreitextNichtUebergeben
        End Get
        Set(ByVal value As Boolean)
            _chbxFreitextNichtUebergeben = value
        End Set
    End Property
    <JsonProperty>
    Public Property ChbxFreitextFettFarbig() As Boolean
        Get
            Return _chbxFreitextFettFarbig
        End Get
        Set(ByVal value As Boolean)
            _chbxFreitextFettFarbig = value
        End Set
    End Property
    <JsonProperty>
    Public Property FreitextColor() As String
        Get
            Return _freitextColor
        End Get
        Set(ByVal value As String)
            _freitextColor = value
        End Set
    End Property
End Class

''' <summary>
''' The JSON root for a list of Key entries; only k is written to JSON, while Exists is held in
''' memory only.
''' </summary>
<JsonObject>
Public Class RegKeys
    ''' <summary>
    ''' Starts as an empty list, so k can be enumerated without a null check on a new object or one
    ''' loaded without a "k" key; a JSON "k": null replaces it with Nothing.
    ''' </summary>
    Private _regKeys As List(Of Key) = New List(Of Key)
    Private _exists As Boolean = False

    ''' <summary>
    ''' The one-letter property name is also the JSON key, "k".
    ''' </summary>
    <JsonProperty>
    Public Property k() As List(Of Key)
        Get
            Return _regKeys
        End Get
        Set(ByVal value As List(Of Key))
            _regKeys = value
        End Set
    End Property
    ''' <summary>
    ''' JsonIgnore excludes this from both writing and reading, so right after deserialization it is
    ''' False until code sets it.
    ''' </summary>
    <JsonIgnore>
    Public Property Exists() As Boolean
        Get
            Return _exists
        End Get
        Set(ByVal value As Boolean)
            _exists = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of the k list: two strings, both empty by default, stored under the keys Fingerprint
''' and RegKey.
''' </summary>
<JsonObject>
Public Class Key
    Private _fingerprint As String = String.Empty

    Private _regKey As String = String.Empty

    <JsonProperty>
    Public Property Fingerprint() As String
        Get
            Return _fingerprint
        End Get
        Set(ByVal value As String)
            _fingerprint = value
        End Set
    End Property

    <JsonProperty>
    Public Property RegKey() As String
        Get
            Return _regKey
        End Get
        Set(ByVal value As String)
            _regKey = value
        End Set
    End Property
End Class
End Namespace
