''' <summary>
''' Holds the settings that describe a database connection as plain get/set properties, with no
''' validation or cross-checks, so each value is stored exactly as assigned. Server, Database, User
''' and Password start as empty strings. Instancename, IPAddress, MultipleActiveResultSets,
''' InitialCatalog and NetworkLibrary start as Nothing, so readers must handle both cases.
''' Trusted_Connection and MultipleActiveResultSets are kept as text rather than Boolean, and
''' Trusted_Connection starts as False.ToString, which is "False". Port is the only numeric setting
''' and starts at 1433. The class only stores values and does not join them into a connection
''' string.
''' </summary>
Public Class ConnectionStringProperties
    Private _Server As String = String.Empty
    Public Property Server() As String
        Get
            Return _Server
        End Get
        Set(value As String)
            _Server = value
        End Set
    End Property

    Private _Database As String = String.Empty
    Public Property [Database]() As String
        Get
            Return _Database
        End Get
        Set(value As String)
            _Database = value
        End Set
    End Property

    Private _Instancename As String
    Public Property Instancename() As String
        Get
            Return _Instancename
        End Get
        Set(value As String)
            _Instancename = value
        End Set
    End Property

    Private _User As String = String.Empty
    Public Property User() As String
        Get
            Return _User
        End Get
        Set(value As String)
            _User = value
        End Set
    End Property

    Private _Password As String = String.Empty
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property

    Private _IPAdress As String
    Public Property IPAddress() As String
        Get
            Return Me._IPAdress
        End Get
        Set(value As String)
            Me._IPAdress = value
        End Set
    End Property

    Private _MultipleActiveResultSets As String
    Public Property MultipleActiveResultSets() As String
        Get
            Return Me._MultipleActiveResultSets
        End Get
        Set(value As String)
            Me._MultipleActiveResultSets = value
        End Set
    End Property

    Private _Trusted_Connection As String = False.ToString
    Public Property Trusted_Connection() As String
        Get
            Return Me._Trusted_Connection
        End Get
        Set(value As String)
            Me._Trusted_Connection = value
        End Set
    End Property

    Private _InitialCatalog As String
    Public Property InitialCatalog() As String
        Get
            Return Me._InitialCatalog
        End Get
        Set(value As String)
            Me._InitialCatalog = value
        End Set
    End Property

    Private _Port As Integer = 1433
    Public Property Port() As Integer
        Get
            Return Me._Port
        End Get
        Set(value As Integer)
            Me._Port = value
        End Set
    End Property

    Private _NetworkLibrary As String
    Public Property NetworkLibrary() As String
        Get
            Return Me._NetworkLibrary
        End Get
        Set(value As String)
            Me._NetworkLibrary = value
        End Set
    End Property

End Class
