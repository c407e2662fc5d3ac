' Holds one admin path string that Newtonsoft serializes through its JsonProperty attribute; the
' field starts empty, so JSON without that key leaves it empty rather than Nothing.
Imports Newtonsoft.Json
Namespace JsonFunctions.Models
<JsonObject()>
Public Class AccountSettings


    Private _tbx_admin_globalPath As String = String.Empty
    <JsonProperty> Public Property Tbx_admin_globalPath() As String
        Get
            Return Me._tbx_admin_globalPath
        End Get
        Set(value As String)
            Me._tbx_admin_globalPath = value
        End Set
    End Property

End Class
End Namespace
