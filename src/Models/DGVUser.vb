' Pairs an integer Id with a username. Id starts at 0 and Username as an empty string, so both can
' be read before any assignment.
Namespace Models
Public Class DGVUser
    Private _id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Private _username As String = String.Empty
    Public Property Username() As String
        Get
            Return _username
        End Get
        Set(value As String)
            _username = value
        End Set
    End Property

End Class
End Namespace
