Imports Newtonsoft.Json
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

    ''' <summary>A new empty folder below the root.</summary>
    Public Function NewFolder(name As String) As String
        Dim folder = Path.Combine(Root, name)
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

End Module
