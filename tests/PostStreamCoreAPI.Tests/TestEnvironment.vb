Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports Newtonsoft.Json
Imports PostStream_Core_API
Imports PostStream_Core_API.JsonFunctions.Models

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The installation that the tests run on. GlobalModule reads basicConfig.json beside the test
''' assembly at its first touch, so Prepare writes it, and the root it names, before that.
''' </summary>
Public Module TestEnvironment

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "PostStreamCoreAPI.Tests")
    Public ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    Private prepared As Boolean
    Private databasesPrepared As Boolean

    Public Function Config() As BasicConfig
        Return New BasicConfig With {
            .PsRoot = Root,
            .DbPathSQLite = Path.Combine(Root, "Database", "settings.s3db"),
            .ServerIP = "127.0.0.1",
            .DbInstanceName = "POSTSTREAM"}
    End Function

    Public Sub Prepare()
        If prepared Then Return
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Directory.CreateDirectory(Path.Combine(Root, "config"))
        Directory.CreateDirectory(Path.Combine(Root, "Archiv"))
        File.WriteAllText(Path.Combine(BaseDir, "basicConfig.json"), JsonConvert.SerializeObject(Config()))
        Dim settings As New Settings
        settings.ArchivSet.ArchivPfad = Path.Combine(Root, "Archiv")
        settings.AccountSet.Tbx_admin_globalPath = Path.Combine(Root, "global")
        File.WriteAllText(Path.Combine(Root, "config", "settings.json"), JsonConvert.SerializeObject(settings))
        prepared = True
    End Sub

    ''' <summary>
    ''' Makes the databases of a new installation from the shipped schemas: the SQLite settings
    ''' database, and Accounts and Documents in the SQL Server stand-in, which the test run starts.
    ''' </summary>
    Public Sub PrepareDatabases()
        Prepare()
        If databasesPrepared Then Return
        Directory.CreateDirectory(Path.Combine(Root, "Database"))
        SettingsDb(File.ReadAllText(Path.Combine(BaseDir, "Database", "Settings.sql")))
        SqlServer("Accounts", File.ReadAllText(Path.Combine(BaseDir, "Database", "Accounts.sql")))
        SqlServer("Documents", File.ReadAllText(Path.Combine(BaseDir, "Database", "Documents.sql")))
        databasesPrepared = True
    End Sub

    ''' <summary>Runs SQL on the SQLite settings database, with values as @p0, @p1, ...</summary>
    Public Function SettingsDb(sql As String, ParamArray values As Object()) As Object
        Using connection As New SQLiteConnection("Data Source=" & Config().DbPathSQLite), command As New SQLiteCommand(sql, connection)
            connection.Open()
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs SQL on a database of the SQL Server stand-in, with values as @p0, @p1, ...</summary>
    Public Function SqlServer(database As String, sql As String, ParamArray values As Object()) As Object
        Using connection As New SqlConnection(GetDBConStr(database)), command As New SqlCommand(sql, connection)
            connection.Open()
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A new empty folder below the root.</summary>
    Public Function NewFolder(name As String) As String
        Dim folder = Path.Combine(Root, name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

End Module
