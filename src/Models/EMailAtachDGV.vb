' Holds one file row for a list: its 1-based number and file name.
Namespace Models
Public Class EMailAtachDGV
    Public Property Index As Integer = 0
    Public Property Filename As String = String.Empty

End Class
End Namespace
