' Bundles archive, interface, expert and account settings for Newtonsoft.Json serialization; each
' starts as a fresh default instance, so none is Nothing unless JSON sets it so.
Imports Newtonsoft.Json

Namespace JsonFunctions.Models
<JsonObject>
Public Class Settings

    <JsonProperty>
    Public Property ArchivSet As New Models.ArchivSettings

    ''' <summary>
    ''' Excluded from JSON, so stamp settings are never written and keep their default instance
    ''' after loading.
    ''' </summary>
    <JsonIgnore>
    Public Property StampSet As New Models.StempSettings

    <JsonProperty>
    Public Property InterfaceSet As New Models.InterfacesSettings

    <JsonProperty>
    Public Property ExpertSet As New Models.ExpertenSettings

    ''' <summary>
    ''' Eine Kontrolle, ob die Konfiguration vorhanden ist.
    ''' <para>Default: False</para>
    ''' </summary>
    <JsonIgnore>
    Public Property Exists As Boolean = False

    <JsonProperty>
    Public Property AccountSet As New Models.AccountSettings


End Class
End Namespace
