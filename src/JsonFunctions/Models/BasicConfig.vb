Imports Newtonsoft.Json

Namespace JsonFunctions.Models
''' <summary>
''' Newtonsoft.Json fills a new instance, so any key missing from the file keeps the default set on
''' its property.
''' </summary>
<JsonObject>
Public Class BasicConfig

    ''' <summary> Der Pfad zur SQLite Datenbank ClientIni.db, welcher auf jedem Rechner sein kann. Default: String.Empty </summary>
    <JsonProperty>
    Public Property DbPathSQLite As String = String.Empty

    ''' <summary>Der Pfad unter welchem PostStream als Root funktionieren soll. (Zugriff auf die Transaktionsdatenbank hat) Default: String.Empty</summary>
    <JsonProperty>
    Public Property PsRoot As String = String.Empty

    ''' <summary> Beschreibt, unter welcher IP der Datenbankserver erreichbar ist. Der Default ist String.Empty </summary>
    <JsonProperty>
    Public Property ServerIP As String = String.Empty

    ''' <summary> Port, unter welchem der Datenbankserver erreichbar ist. Default ist 1433 </summary>
    <JsonProperty>
    Public Property DbServerPort As String = "1433"

    ''' <summary> Steuert, ob die Datei existiert.
    ''' <para> True, Datei existiert ansonsten False </para> Default ist False </summary>
    <JsonIgnore>
    Public Property Exists As Boolean = False

    ''' <summary> Der Name des Brandings, Default ist String.Empty </summary>
    <JsonProperty>
    Public Property Branding As String = String.Empty

    ''' <summary> Der Name der Cloud, Default ist String.Empty </summary>
    <JsonProperty>
    Public Property Cloud As String = String.Empty

    ''' <summary> Der Name der SQL Instanz, welche von PostStream als Datenbank verwendet werden soll. Default ist POSTSTREAM </summary>
    <JsonProperty>
    Public Property DbInstanceName As String = "POSTSTREAM"

    ''' <summary> Die Version, welche installiert wird. Default ist die Version 3 </summary>
    <JsonProperty>
    Public Property PsVersion As Integer = Global.PostStream_Core_API.SW_Info.PsVersion.V_3 ' Enthält die Version die verwendet werden soll 0 = Version 3, 1 = Version 4

    ''' <summary>
    ''' Ausgabe als Json String
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Exists is marked JsonIgnore and is left out of this output. PsVersion is written as a
        ' plain integer: 0 for V_3, 1 for V_4.
        Return JsonConvert.SerializeObject(Me, Formatting.Indented)
    End Function

End Class
End Namespace
