' Holds two stamp-number settings, a flag and a text, for Newtonsoft.Json. Neither JsonProperty
' gives a name, so the JSON keys are the property names CkbStempelNr and TbxStempelNr.
Imports Newtonsoft.Json

Namespace JsonFunctions.Models
<JsonObject>
Public Class StempSettings
    Private _ckbStempelNr As Boolean = False
    <JsonProperty>
    Public Property CkbStempelNr As Boolean
        Get
            Return Me._ckbStempelNr
        End Get
        Set(ByVal value As Boolean)
            Me._ckbStempelNr = value
        End Set
    End Property

    Private _tbxStempelNr As String = String.Empty
    <JsonProperty>
    Public Property TbxStempelNr As String
        Get
            Return Me._tbxStempelNr
        End Get
        Set(ByVal value As String)
            Me._tbxStempelNr = value
        End Set
    End Property

End Class

End Namespace
