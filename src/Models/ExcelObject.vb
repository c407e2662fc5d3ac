' Holds four independent string values as plain get/set properties with no validation or logic;
' none has an initializer, so each starts as Nothing.
Namespace Models
Public Class ExcelObject

#Region "Properties"

    ''' <summary>
    ''' The property name is bracketed because Object is a Visual Basic keyword; after a
    ''' member-access dot, callers can write it without brackets.
    ''' </summary>
    Private _Object As String
    Public Property [Object]() As String
        Get
            Return Me._Object
        End Get
        Set(ByVal value As String)
            Me._Object = value
        End Set
    End Property

    Private _Firma As String
    Public Property Firma() As String
        Get
            Return Me._Firma
        End Get
        Set(ByVal value As String)
            Me._Firma = value
        End Set
    End Property

    Private _Ziel1 As String
    Public Property Ziel1() As String
        Get
            Return Me._Ziel1
        End Get
        Set(ByVal value As String)
            Me._Ziel1 = value
        End Set
    End Property

    Private _Ziel2 As String
    Public Property Ziel2() As String
        Get
            Return Me._Ziel2
        End Get
        Set(ByVal value As String)
            Me._Ziel2 = value
        End Set
    End Property

#End Region

End Class
End Namespace
