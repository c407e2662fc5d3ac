Imports PostStream_Core_API
Imports PostStream_Core_API.Helfer

Public Class InstallationTests

    Public Sub New()
        Prepare()
        InitConfig()
    End Sub

    <Fact>
    Public Sub Directories_FromTheServerRootOrElseTheWorkingEnvironment()
        ' The Root folders are removed first so the getters have to fall back to the working
        ' environment.
        For Each folder In {"Manual", "Stapelverarbeitung"}
            If Directory.Exists(Path.Combine(Root, folder)) Then Directory.Delete(Path.Combine(Root, folder), True)
        Next
        Dim work = getWorkingEnvironment()
        ' The working environment is BaseDir without its trailing slash.
        Assert.Equal(BaseDir.TrimEnd("/"c), work)
        ' Most fallback paths are built by appending backslash segments to the string, while the
        ' Assemblies and AnyDesk folders use Path.Combine, so expected values must match each
        ' style.
        Assert.Equal(work & "\Manual\PostStreamServer\Manual", GetManualDirectory())
        Assert.Equal(work & "\Stapelverarbeitung\MusterScan", GetMusterScanDirectory())
        Assert.Equal(work & "\Stapelverarbeitung", StabelverarbeitungDirectory())
        Assert.Equal(work & "\PostStreamAppClient.exe", GetPostSreamClientExe())
        Assert.Equal(Path.Combine(work, "Assemblies"), GetClientAssemblyDirectory())
        Assert.Equal(Path.Combine(work, "AnyDesk"), GetClientAnyDeskDirectory())
        Assert.Equal(work & "\Stapelverarbeitung\MusterScan\ImagePart1.jpg", Get_MusterScan_OCRFile1())
        Assert.Equal(work & "\Stapelverarbeitung\MusterScan\ImagePart2.jpg", Get_MusterScan_OCRFile2())
        Assert.Equal(work & "\Stapelverarbeitung", Get_Stapelverarbeitung())
        Assert.Equal(work & "\Stapelverarbeitung\KopiererIN", Get_KopiererIN())
        Assert.Equal(work, Get_Root())
        Assert.Equal(work & "\OP\Bin", GetEngineDirectory())

        ' Once these folders exist under Root, the same getters switch to Root.
        NewFolder("Manual")
        NewFolder("Stapelverarbeitung/MusterScan")
        NewFolder("Stapelverarbeitung/ErrorFiles")
        Assert.Equal(Root & "\Manual", GetManualDirectory())
        Assert.Equal(Root & "\Stapelverarbeitung\MusterScan", GetMusterScanDirectory())
        Assert.Equal(Root & "\Stapelverarbeitung\ErrorFiles", GetErrorFilesDirectory())
        Assert.Equal(Root & "\Stapelverarbeitung", StabelverarbeitungDirectory())
        Assert.Equal(Path.Combine(Root, "Archiv"), GetArchivDirectory())
        ' The client root and basic.config path come from BaseDir whether or not the Root folders
        ' exist.
        Assert.Equal(BaseDir, GetPostSreamClientRoot())
        Assert.Equal(BaseDir & "basic.config", Get_BasicConfig())
        Directory.Delete(Path.Combine(Root, "Manual"))

        ' Creating these folders under BaseDir switches the OCR files, Outlook,
        ' Stapelverarbeitung, KopiererIN and Root getters to BaseDir, and the engine folder to
        ' work\Bin instead of work\OP\Bin.
        Dim outlook = Path.Combine(BaseDir, "Modul MSOutlook", "AddIn")
        Directory.CreateDirectory(outlook)
        Directory.CreateDirectory(Path.Combine(BaseDir, "Bin"))
        Directory.CreateDirectory(Path.Combine(BaseDir, "Stapelverarbeitung", "KopiererIN"))
        Directory.CreateDirectory(Path.Combine(BaseDir, "Stapelverarbeitung", "MusterScan"))
        File.WriteAllText(Path.Combine(BaseDir, "Stapelverarbeitung", "MusterScan", "ImagePart1.jpg"), "")
        File.WriteAllText(Path.Combine(BaseDir, "Stapelverarbeitung", "MusterScan", "ImagePart2.jpg"), "")
        Try
            Assert.Equal(BaseDir & "Stapelverarbeitung\MusterScan\ImagePart1.jpg", Get_MusterScan_OCRFile1())
            Assert.Equal(BaseDir & "Stapelverarbeitung\MusterScan\ImagePart2.jpg", Get_MusterScan_OCRFile2())
            Assert.Equal(work & "\Bin", GetEngineDirectory())
            Assert.Equal(Path.Combine(BaseDir, "Modul MSOutlook\AddIn"), GetClientOutlookDirectory())
            Assert.Equal(BaseDir & "Stapelverarbeitung", Get_Stapelverarbeitung())
            Assert.Equal(BaseDir & "Stapelverarbeitung\KopiererIN", Get_KopiererIN())
            Assert.Equal(BaseDir.TrimEnd("/"c), Get_Root())
        Finally
            ' These folders sit under BaseDir rather than Root, so Finally removes them for the
            ' other tests.
            Directory.Delete(Path.Combine(BaseDir, "Modul MSOutlook"), True)
            Directory.Delete(Path.Combine(BaseDir, "Bin"))
            Directory.Delete(Path.Combine(BaseDir, "Stapelverarbeitung"), True)
        End Try
    End Sub

    <Fact>
    Public Sub ArchiveAndTempDirectories()
        ' ArchivPfad is shared settings state, so it is saved and restored in Finally.
        Dim saved = SettingsJson.ArchivSet.ArchivPfad
        SettingsJson.ArchivSet.ArchivPfad = Path.Combine(Root, "kein Archiv")
        Try
            ' A configured archive path that does not exist yields "".
            Assert.Equal("", GetArchivDirectory())
        Finally
            SettingsJson.ArchivSet.ArchivPfad = saved
        End Try

        Dim temp = Path.Combine(Path.GetTempPath(), "PostStreamTemp")
        ' The temp folder is deleted first so the assert proves GetClientTempDirectory creates it.
        If Directory.Exists(temp) Then Directory.Delete(temp, True)
        Assert.Equal(temp, GetClientTempDirectory())
        Assert.True(Directory.Exists(temp))
        Directory.Delete(temp)
        ' Reading postStreamTempDirectory after the deletion finds the folder present again.
        Assert.Equal("PostStreamTemp", Path.GetFileName(postStreamTempDirectory))
        Assert.True(Directory.Exists(postStreamTempDirectory))
    End Sub

    <Fact>
    Public Sub ConnectionStrings_NameServerInstanceAndDatabase()
        Assert.Equal(" Server=127.0.0.1\POSTSTREAM;Database=Accounts;User=sa;Pwd=" & SW_Info.password, GetDBConStr("Accounts"))
        ' The Documents and Metadaten strings come from the same builder as Accounts.
        Assert.Equal(GetDBConStr("Documents"), Get_DBPfad())
        Assert.Equal(GetDBConStr("Metadaten"), DBConStr_metadaten)
        ' The stamps database is a SQLite file URI under Root/Database.
        Assert.Equal("URI=file://" & Path.Combine(Root, "Database", "stamps.s3db"), DBConStr_stamps)
        Assert.Equal(Path.Combine(Root, "Assemblies\Stamps"), StampImgDir)
    End Sub

    <Fact>
    Public Sub InstallPaths_AreTheProgramFilesFolders()
        ' On a 64-bit system the x86 Program Files folder is expected.
        Dim programs = If(Environment.Is64BitOperatingSystem, "C:\Program Files (x86)\Example Software AG", "C:\Program Files\Example Software AG")
        Assert.Equal(Path.Combine(programs, "PostStream Server"), serverdirectory)
        Assert.Equal(Path.Combine(programs, "PostStream Server", "PostStreamAppServer.exe"), serverfullpath)
        Assert.Equal(Path.Combine(programs, "PostStream Client"), clientdirectory)
        Assert.Equal(Path.Combine(programs, "PostStream Client", "PostStreamAppClient.exe"), clientfullpath)
        ' The updater folder is spelled "postStream" with a lower-case p, and the asserts depend
        ' on that exact spelling.
        Assert.Equal(Path.Combine(programs, "postStream Client-Updater"), updaterdirectory)
        Assert.Equal(Path.Combine(programs, "postStream Client-Updater", "postStream-Client-Updater.exe"), updaterfullpath)
    End Sub

    <Fact>
    Public Sub ServiceScripts_DebugFirstThenRelease()
        ' Assemblies folders are created under both BaseDir and Root, and only the BaseDir one is
        ' removed in Finally.
        Dim assemblies = Path.Combine(BaseDir, "Assemblies")
        Dim serverAssemblies = NewFolder("Assemblies")
        Directory.CreateDirectory(assemblies)
        Dim work = getWorkingEnvironment()
        Try
            Dim bat = Install_Service("Import")
            Assert.Equal(Path.Combine(work, "Assemblies\install_ServiceImport.bat"), bat)
            ' The first script points at the Debug build and adds failure actions: restart after
            ' 5000 ms, then after 30000 ms, with a 300-second reset.
            Assert.Equal({"sc create postStreamServiceImport start= auto binPath= """ & Path.Combine(work, "PostStream_Service_Import\bin\Debug\postStreamServiceImport.exe") & """",
                          "sc failure postStreamServiceImport reset= 300 actions= restart/5000/restart/30000"}, File.ReadAllLines(bat))
            ' work and BaseDir differ only by the trailing slash, so a second call rewrites the
            ' same file, now pointing at the exe directly in BaseDir.
            Assert.Equal(Path.Combine(BaseDir, "Assemblies\install_ServiceImport.bat"), Install_Service("Import"))
            Assert.Equal("sc create postStreamServiceImport start= auto binPath= """ & Path.Combine(BaseDir, "postStreamServiceImport.exe") & """", File.ReadAllLines(bat)(0))

            bat = Uninstall_Service("Import")
            Assert.Equal({"sc delete postStreamServiceImport binPath= """ & Path.Combine(work, "PostStream_Service_Import\bin\Debug\postStreamServiceImport.exe") & """"}, File.ReadAllLines(bat))
            Assert.Equal(Path.Combine(BaseDir, "Assemblies\uninstall_ServiceImport.bat"), Uninstall_Service("Import"))
            Assert.Equal({"sc delete postStreamServiceImport binPath= """ & Path.Combine(BaseDir, "postStreamServiceImport.exe") & """"}, File.ReadAllLines(bat))

            File.WriteAllText(Path.Combine(serverAssemblies, "install_ServiceOCR.bat"), "")
            File.WriteAllText(Path.Combine(serverAssemblies, "uninstall_ServiceOCR.bat"), "")
            ' With both OCR scripts already present in Root\Assemblies, passing Root makes Root
            ' the base of the scripts and the exe path.
            Assert.Equal(Path.Combine(Root, "Assemblies\install_ServiceOCR.bat"), Install_Service("OCR", Root))
            Assert.Equal("sc create postStreamServiceOCR start= auto binPath= """ & Path.Combine(Root, "postStreamServiceOCR.exe") & """",
                         File.ReadAllLines(Path.Combine(serverAssemblies, "install_ServiceOCR.bat"))(0))
            Assert.Equal(Path.Combine(Root, "Assemblies\uninstall_ServiceOCR.bat"), Uninstall_Service("OCR", Root))
            Assert.Equal({"sc delete postStreamServiceOCR binPath= """ & Path.Combine(Root, "postStreamServiceOCR.exe") & """"},
                         File.ReadAllLines(Path.Combine(serverAssemblies, "uninstall_ServiceOCR.bat")))

            ' A folder without scripts falls back to the working environment and the Debug build.
            bat = Install_Service("Scan", NewFolder("elsewhere"))
            Assert.Equal(Path.Combine(work, "Assemblies\install_ServiceScan.bat"), bat)
            Assert.Equal("sc create postStreamServiceScan start= auto binPath= """ & work & "\PostStream_Service_Scan\bin\Debug\postStreamServiceScan.exe""", File.ReadAllLines(bat)(0))
            ' Root has no Scan uninstall script, so the call falls back to work and writes the
            ' file into the BaseDir Assemblies folder.
            Assert.Equal(Path.Combine(work, "Assemblies\uninstall_ServiceScan.bat"), Uninstall_Service("Scan", Root))
            Assert.True(File.Exists(Path.Combine(assemblies, "uninstall_ServiceScan.bat")))
        Finally
            Directory.Delete(assemblies, True)
        End Try
    End Sub

    <Fact>
    Public Sub CheckVersion_TrueOnlyForANewerMsi()
        Dim update = NewFolder("Update")
        Dim client = NewFolder("client")
        ' The server copy sits in Update, and the client's copy sits in client\Update.
        Dim msi = Path.Combine(update, "Setup.msi"), local = Path.Combine(client, "Update", "Setup.msi")
        File.WriteAllText(Path.Combine(update, "Liesmich.txt"), "")
        File.WriteAllText(msi, "neu")
        File.WriteAllText(Path.Combine(update, "Version.txt"), "")
        File.SetLastWriteTime(msi, New Date(2026, 3, 1))
        ' With no local copy, the update is reported as needed.
        Assert.True(CheckVersion(client))

        Directory.CreateDirectory(Path.Combine(client, "Update"))
        File.WriteAllText(local, "alt")
        File.SetLastWriteTime(local, New Date(2026, 2, 1))
        ' An older local copy gives True, and an equal write time gives False.
        Assert.True(CheckVersion(client))
        File.SetLastWriteTime(local, New Date(2026, 3, 1))
        Assert.False(CheckVersion(client))

        ' Without an .msi in Update the result is False, and a missing Update folder throws
        ' DirectoryNotFoundException.
        File.Move(msi, Path.Combine(update, "Setup.txt"))
        Assert.False(CheckVersion(client))
        Directory.Delete(update, True)
        Assert.Throws(Of DirectoryNotFoundException)(Function() CheckVersion(client))
    End Sub

    <Fact>
    Public Sub DoUpdate_WithoutTheUpdaterIsFalse()
        ' This precondition requires that no updater is installed on the test machine.
        Assert.False(File.Exists(updaterfullpath))
        Assert.False(DoUpdate())
    End Sub

End Class
