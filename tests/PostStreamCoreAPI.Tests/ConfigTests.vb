Imports PostStream_Core_API

Public Class ConfigTests

    ''' <summary>
    ''' This runs before each test, as xUnit makes a new instance per test.
    ''' </summary>
    Public Sub New()
        Prepare()
    End Sub

    <Fact>
    Public Sub InitConfig_ReadsBasicConfigAndSettings()
        InitConfig()

        Assert.True(BasicConfigJson.Exists)
        Assert.Equal(Root, serverRoot)
        Assert.Equal(Path.Combine(Root, "Archiv"), SettingsJson.ArchivSet.ArchivPfad)
        Assert.Equal(Path.Combine(Root, "global"), globalPath)
        Assert.Equal("URI=file://" & Path.Combine(Root, "Database", "settings.s3db"), DBConStr)
        ' The Documents connection string keeps its leading space and takes its password from
        ' SW_Info.password.
        Assert.Equal(" Server=127.0.0.1\POSTSTREAM;Database=Documents;User=sa;Pwd=" & SW_Info.password, DBConStr_documents)
    End Sub

    <Fact>
    Public Sub GetRoot_TakesBasicConfigLineElevenThenPsRoot()
        Dim serverDir = NewFolder("server")
        Dim basicConfig = Path.Combine(BaseDir, "basic.config")
        Try
            ' The eleventh line of basic.config names the server folder. While that folder has no
            ' PostStreamAppServer.exe, GetRoot gives the fixed default path.
            File.WriteAllLines(basicConfig, Enumerable.Repeat("x", 10).Concat({serverDir}))
            Assert.Equal("C:\Program Files (x86)\CyveZo\PostStream Server", GetRoot())
            File.WriteAllText(Path.Combine(serverDir, "PostStreamAppServer.exe"), "")
            Assert.Equal(serverDir, GetRoot())

            File.Delete(basicConfig)
            ' With basic.config gone, GetRoot takes Root once the executable exists there.
            File.WriteAllText(Path.Combine(Root, "PostStreamAppServer.exe"), "")
            Assert.Equal(Root, GetRoot())
        Finally
            File.Delete(basicConfig)
            ' Reading the configuration again undoes whatever root the test left behind.
            InitConfig()
        End Try
    End Sub

    <Fact>
    Public Sub InitConfig_WithoutBasicConfig_CopiesItFromTheRootThatBasicConfigNames()
        Dim serverDir = NewFolder("recovery")
        Dim basicConfig = Path.Combine(BaseDir, "basic.config")
        File.WriteAllText(Path.Combine(serverDir, "PostStreamAppServer.exe"), "")
        File.Copy(pathBasicConfig, Path.Combine(serverDir, "basicConfig.json"))
        File.WriteAllLines(basicConfig, Enumerable.Repeat("x", 10).Concat({serverDir}))
        File.Delete(pathBasicConfig)
        Try
            ' basicConfig.json is missing, so InitConfig copies it from the folder that
            ' basic.config names. serverRoot stays Root because the copied file still names Root.
            InitConfig()

            Assert.True(File.Exists(pathBasicConfig))
            Assert.Equal(Root, serverRoot)
        Finally
            File.Delete(basicConfig)
            ' The file is put back if InitConfig did not restore it, so later tests find it.
            If Not File.Exists(pathBasicConfig) Then File.Copy(Path.Combine(serverDir, "basicConfig.json"), pathBasicConfig)
        End Try
    End Sub

    ''' <summary>
    ''' Matching is case-sensitive: "dorlefen archiv" falls back to PostStream, as the empty
    ''' branding does.
    ''' </summary>
    <Theory>
    <InlineData("", "PostStream")>
    <InlineData("POSTSTREAM", "PostStream")>
    <InlineData("LV Prozess-Manager", "LV Prozess-Manager")>
    <InlineData("Dorlefen Archiv", "Dorlefen Archiv")>
    <InlineData("dorlefen archiv", "PostStream")>
    Public Sub SetBranding_GivesNameIconAndPictures(branding As String, name As String)
        BasicConfigJson.Branding = branding
        BasicConfigJson.Cloud = "Kunde"
        Try
            SW_Info.SetBranding()
        Finally
            ' Branding is reset so that other tests see the default; Cloud is left set.
            BasicConfigJson.Branding = ""
        End Try

        Assert.Equal(name, SW_Info.SoftwareName)
        Assert.Equal("Kunde", SW_Info.SoftwareKunde)
        Assert.NotNull(SW_Info.SoftwareIcon)
        Assert.NotNull(SW_Info.SoftwareBild)
        Assert.NotNull(SW_Info.SoftwarePostfachBild)
        Assert.NotNull(SW_Info.SoftwareArchivBild)
        Assert.NotNull(SW_Info.SoftwareSettingsBild)
    End Sub

End Class
