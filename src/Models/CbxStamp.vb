' Pairs a stamp name with an image path. Both start as empty strings rather than Nothing, so they
' can be read before any assignment.
Namespace Models
Public Class CbxStamp
    Private _stampName As String = String.Empty
    Public Property StampName() As String
        Get
            Return _stampName
        End Get
        Set(value As String)
            _stampName = value
        End Set
    End Property

    Private _imagePath As String = String.Empty
    Public Property ImagePath() As String
        Get
            Return _imagePath
        End Get
        Set(value As String)
            _imagePath = value
        End Set
    End Property

End Class
End Namespace
