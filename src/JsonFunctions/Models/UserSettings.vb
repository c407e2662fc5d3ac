Imports Newtonsoft.Json

Namespace JsonFunctions.Models
''' <summary>
''' Files written before a property existed still load, and that property keeps its default. Exits
''' is marked JsonIgnore, so it is never stored and is False after loading until code sets it.
''' </summary>
<JsonObject()>
Public Class UserSettings

    ''' <summary> Die Benutzer ID - Default: string.empty </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property Uuid As String = String.Empty

    ''' <summary> Steuert das Popup Fenster beim Mail Import. Default ist false </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property CbxMailImport As Boolean = False

    ''' <summary> Steuert das Popup Fenster für die zusätzlichen Archivierungsfelder. Default ist false </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property CbxExtraArchivForm As Boolean = False

    ''' <summary> Anzeigevorgabe des FristenMonitor Popup. Default ist String.Empty </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property FristenMonitorPopUp As String = String.Empty

    ''' <summary>
    ''' This value is stored with the other settings, and False is kept when the key is absent.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property CbxDatev2 As Boolean = False

    ''' <summary>
    ''' This value is stored like the others, and an absent key leaves String.Empty.
    ''' </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property TbxDatev2 As String = String.Empty

    ''' <summary> Anzeigevorgabe der Smart Control Ansicht im Viewer. Default ist true </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property SmartControlStatus As Boolean = True

    ''' <summary> Modifikator für die Smart Control. Default ist "STRG" </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property SmartControlHotKey As String = "STRG"

    ''' <summary> Sortierung im Postfach Default String.Empty </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property PostfachDgvSortOrder As String = String.Empty

    ''' <summary> Leere Seiten unterdrücken für den Virtuellen Drucker Import. Default false </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property ScannerImportLeerseiten As Boolean = False

    ''' <summary> Posteingangstempel unterdrücken für den Virtuellen Drucker Import. Default false </summary>
    <Newtonsoft.Json.JsonProperty>
    Public Property ScannerImportPosteingansStempel As Boolean = False

    ''' <summary> Steuert, ob die Datei existiert.
    ''' <para> True, Datei existiert ansonsten False </para> Default ist False </summary>
    <Newtonsoft.Json.JsonIgnore>
    Public Property Exits As Boolean = False
End Class
End Namespace
