Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.IO
Imports Newtonsoft.Json
Imports PostStream_Core_API.JsonFunctions.Models

''' <summary>
''' Makes the sample installation that the example runs on: basicConfig.json beside the example,
''' a root with config/settings.json and the settings database made from the shipped schema, and
''' the Documents database with one document in the SQL Server stand-in on 127.0.0.1.
''' </summary>
Module Program

    ''' <summary>SampleSetup &lt;example folder&gt; &lt;sample root&gt; &lt;document GUID&gt;</summary>
    Sub Main(args As String())
        Dim root = Path.GetFullPath(args(1))
        Dim config As New BasicConfig With {
            .PsRoot = root,
            .DbPathSQLite = Path.Combine(root, "Database", "settings.s3db"),
            .ServerIP = "127.0.0.1",
            .DbInstanceName = "POSTSTREAM"}
        File.WriteAllText(Path.Combine(args(0), "basicConfig.json"), config.ToString())
        Directory.CreateDirectory(Path.Combine(root, "config"))
        Directory.CreateDirectory(Path.Combine(root, "Database"))
        Dim settings As New Settings
        settings.ArchivSet.ArchivPfad = Path.Combine(root, "Archiv")
        File.WriteAllText(Path.Combine(root, "config", "settings.json"), JsonConvert.SerializeObject(settings))

        Dim schemas = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database")
        Using db As New SQLiteConnection("Data Source=" & config.DbPathSQLite)
            db.Open()
            Run(New SQLiteCommand(File.ReadAllText(Path.Combine(schemas, "Settings.sql")), db))
            Run(New SQLiteCommand("INSERT INTO Accounts (Username, FilePath) VALUES (@p0, @p1)", db), "anna", Path.Combine(root, "Postfach", "anna"))
        End Using
        Using documents As New SqlConnection(" Server=127.0.0.1\POSTSTREAM;Database=Documents;User=sa;Pwd=sample")
            documents.Open()
            Run(New SqlCommand(File.ReadAllText(Path.Combine(schemas, "Documents.sql")), documents))
            Run(New SqlCommand("INSERT INTO historie (filename, user_aktuell, VW_GUID, state_) VALUES (@p0, @p1, @p2, @p3)", documents),
                "Rechnung.pdf", "anna", args(2), "im Postfach")
        End Using
    End Sub

    ''' <summary>Runs the command with the values as @p0, @p1, ...</summary>
    Private Sub Run(command As DbCommand, ParamArray values As Object())
        Using command
            For i = 0 To values.Length - 1
                Dim parameter = command.CreateParameter()
                parameter.ParameterName = "@p" & i
                parameter.Value = values(i)
                command.Parameters.Add(parameter)
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

End Module
