' Holds an IPv4 and an IPv6 address as two strings that start empty rather than Nothing; nothing
' here checks their format.
Namespace Models
Public Class IP

    Private _ipV4 As String = String.Empty
    Public Property IpV4() As String
        Get
            Return Me._ipV4
        End Get
        Set(ByVal value As String)
            Me._ipV4 = value
        End Set
    End Property

    Private _ipV6 As String = String.Empty
    Public Property IpV6() As String
        Get
            Return Me._ipV6
        End Get
        Set(ByVal value As String)
            Me._ipV6 = value
        End Set
    End Property

End Class
End Namespace
