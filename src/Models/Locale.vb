' Holds a language string and a country string, and UserData nests it under its locale key. Both
' start as Nothing and are stored without checks.
Namespace Models
Public Class Locale
    Private _language As String
    Public Property Language() As String
        Get
            Return Me._language
        End Get
        Set(value As String)
            Me._language = value
        End Set
    End Property

    Private _country As String
    Public Property Country() As String
        Get
            Return Me._country
        End Get
        Set(value As String)
            Me._country = value
        End Set
    End Property

End Class
End Namespace
