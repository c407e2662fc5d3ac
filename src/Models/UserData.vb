' The top-level JSON payload that joins a Client, a transaction type string, a list of Relations
' and a Locale, each mapped to its lowercase key. Nothing is created by default, so Client,
' Relations and Locale stay Nothing until assigned or deserialized.
Imports Newtonsoft.Json

Namespace Models
<JsonObject>
Public Class UserData
    Private _client As Client
    <JsonProperty(PropertyName:="client")>
    Public Property Client() As Client
        Get
            Return Me._client
        End Get
        Set(value As Client)
            Me._client = value
        End Set
    End Property

    Private _transaction_type As String
    <JsonProperty(PropertyName:="transaction_type")>
    Public Property Transaction_type() As String
        Get
            Return _transaction_type
        End Get
        Set(value As String)
            _transaction_type = value
        End Set
    End Property

    ''' <summary>
    ''' When the relations key is missing from the JSON, this stays Nothing rather than becoming an
    ''' empty list, so callers must check it before iterating.
    ''' </summary>
    Private _relations As List(Of Relations)
    <JsonProperty(PropertyName:="relations")>
    Public Property Relations() As List(Of Relations)
        Get
            Return Me._relations
        End Get
        Set(value As List(Of Relations))
            Me._relations = value
        End Set
    End Property

    Private _locale As Locale
    <JsonProperty(PropertyName:="locale")>
    Public Property Locale() As Locale
        Get
            Return Me._locale
        End Get
        Set(value As Locale)
            Me._locale = value
        End Set
    End Property

End Class
End Namespace
