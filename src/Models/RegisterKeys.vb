' Holds one registration key string with an integer Id. The licensing module tries each
' RegisterKey in Scanner's oListRegKeys when the empty-key check fails.
Namespace Models
Public Class RegisterKeys
    Private _Id As Integer
    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Private _RegisterKey As String
    Public Property RegisterKey() As String
        Get
            Return _RegisterKey
        End Get
        Set(value As String)
            _RegisterKey = value
        End Set
    End Property

End Class
End Namespace
