' Links two UUID strings, UuidVertreter and UuidVertretener, under an integer Id. Every value
' starts as 0 or an empty string, never Nothing, and is stored unchecked exactly as assigned.
Namespace Models
Public Class AccVertreter
    Private _id As Integer = 0
    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Private _uuidVertreter As String = ""
    Public Property UuidVertreter() As String
        Get
            Return _uuidVertreter
        End Get
        Set(value As String)
            _uuidVertreter = value
        End Set
    End Property

    Private _uuidVertretener As String = ""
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
