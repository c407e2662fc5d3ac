' Carries an Id, a readable UserName and the UuidVertretener string. Unlike AccVertreter, it holds
' a user name in place of UuidVertreter. Every value starts as 0 or an empty string.
Namespace Models
Public Class AccVertreterDgv
    Private _id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Private _userName As String = String.Empty
    Public Property UserName() As String
        Get
            Return _userName
        End Get
        Set(value As String)
            _userName = value
        End Set
    End Property

    Private _uuidVertretener As String = String.Empty
    Public Property UuidVertretener() As String
        Get
            Return _uuidVertretener
        End Get
        Set(value As String)
            _uuidVertretener = value
        End Set
    End Property

End Class
End Namespace
