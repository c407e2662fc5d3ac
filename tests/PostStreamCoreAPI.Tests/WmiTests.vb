Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports Newtonsoft.Json
Imports PostStream_Core_API
Imports PostStream_Core_API.JsonFunctions.Models

Public Class WmiTests

    ''' <summary>
    ''' Used to build the expected UNC paths of this machine.
    ''' </summary>
    Private ReadOnly host As String = Dns.GetHostName()

    Public Sub New()
        PrepareDatabases()
        InitConfig()
        ' A Samba configuration with sections, made the active one through SMB_CONF; only
        ' PostStreamServer and Scans are expected to resolve.
        Dim smbConf = Path.Combine(Root, "smb.conf")
        File.WriteAllLines(smbConf, {"[global]", "   workgroup = WORKGROUP", "[homes]", "[PostStreamServer]", "   path = /srv/poststream", "[printers]", "[Scans]"})
        Environment.SetEnvironmentVariable("SMB_CONF", smbConf)
    End Sub

    <Fact>
    Public Sub GetFreigabeUNC_NamesTheShareOnThisMachine()
        ' A listed share gives \\host\name; "global" and a name that is absent both give an empty
        ' string.
        Assert.Equal("\\" & host & "\PostStreamServer", GetFreigabeUNC("PostStreamServer"))
        Assert.Equal("\\" & host & "\Scans", GetFreigabeUNC("Scans"))
        Assert.Equal("", GetFreigabeUNC("global"))
        Assert.Equal("", GetFreigabeUNC("Fehlt"))
    End Sub

    <Fact>
    Public Sub GetIpFromSystem_GivesAnIPv4AddressOfThisMachine()
        ' The IPv4 addresses of interfaces that are up and not loopback; the address from
        ' GetIpFromSystem must be one of them.
        Dim own = NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(nic) nic.OperationalStatus = OperationalStatus.Up AndAlso nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback).
            SelectMany(Function(nic) nic.GetIPProperties().UnicastAddresses).
            Where(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork).
            Select(Function(a) a.Address.ToString())

        Assert.Contains(GetIpFromSystem().IpV4, own)
    End Sub

    <Fact>
    Public Sub ChangePSVersion_MovesTheConfigurationOntoTheShare()
        ' The share as Mono sees \\host\PostStreamServer, and the server folder below the working directory.
        Dim share = "/" & host & "/PostStreamServer"
        ' Folder below the working directory where the server copy of basicConfig.json is
        ' expected.
        Dim serverConfig = Path.Combine(Environment.CurrentDirectory, "CyveZo", "PostStream Server")
        ' Kept so the Finally block can restore this machine's configuration.
        Dim ownConfig = File.ReadAllText(pathBasicConfig)
        ' The share is prepared as a local folder with config and Database, holding a settings
        ' database with chosen values.
        Directory.CreateDirectory(Path.Combine(share, "config"))
        Directory.CreateDirectory(Path.Combine(share, "Database"))
        If Directory.Exists(serverConfig) Then Directory.Delete(serverConfig, True)
        Directory.CreateDirectory(serverConfig)
        Using db As New System.Data.SQLite.SQLiteConnection("Data Source=" & Path.Combine(share, "Database", "settings.s3db"))
            db.Open()
            ' Schema plus updates; the '#' before '/kopie' is expected to turn into an unticked
            ' copy 1 with the path '/kopie'.
            Using schema As New System.Data.SQLite.SQLiteCommand(File.ReadAllText(Path.Combine(BaseDir, "Database", "Settings.sql")) &
                "UPDATE Settings SET Value = '/archiv' WHERE Name = 'tbx_ArchivPfad';
                 UPDATE Settings SET Value = '#/kopie', Beschreibung = 'Kopie' WHERE Name = 'tbx_ArchivierungsKopie1';
                 UPDATE Settings SET Value = 'Berater 7' WHERE Name = 'tbx_Berater';
                 UPDATE Settings SET Value = '2' WHERE Name = 'OCRTool_Quality';
                 UPDATE Settings SET Value = 'Demo' WHERE Name = 'RegistrierungsKey';", db)
                schema.ExecuteNonQuery()
            End Using
        End Using
        Try
            ' Afterwards basicConfig.json names the UNC share as root, the settings database on
            ' it, this machine's IPv4 and the instance name, and the server folder holds an
            ' identical copy.
            Assert.True(ChangePSVersion())

            Dim unc = "\\" & host & "\PostStreamServer"
            Dim written = JsonConvert.DeserializeObject(Of BasicConfig)(File.ReadAllText(pathBasicConfig))
            Assert.Equal({unc, unc & "\Database\settings.s3db", GetIpFromSystem().IpV4, "POSTSTREAM"},
                         {written.PsRoot, written.DbPathSQLite, written.ServerIP, written.DbInstanceName})
            Assert.Equal(File.ReadAllText(pathBasicConfig), File.ReadAllText(Path.Combine(serverConfig, "basicConfig.json")))

            ' The database values reach settings.json: the quality text '2' becomes the number 2,
            ' while copy 2 and LoadDocsOnShown come out True though no update here sets them.
            Dim settings = JsonConvert.DeserializeObject(Of Settings)(File.ReadAllText(Path.Combine(share, "config", "settings.json")))
            Assert.Equal("/archiv", settings.ArchivSet.ArchivPfad)
            Assert.False(settings.ArchivSet.CbxArchivierungsKopie1)
            Assert.Equal("/kopie", settings.ArchivSet.TbxArchivierungsKopie1)
            Assert.Equal("Kopie", settings.ArchivSet.TbxArchivierungsKopie1_kurz)
            Assert.True(settings.ArchivSet.CbxArchivierungsKopie2)
            Assert.Equal("Berater 7", settings.InterfaceSet.TbxBerater)
            Assert.Equal(2, settings.ExpertSet.CBOCRToolQuality)
            Assert.True(settings.ExpertSet.CbxLoadDocsOnShown)

            ' regkey.json holds one entry: the "Demo" key from the database, bound to this
            ' machine's fingerprint.
            Dim key = JsonConvert.DeserializeObject(Of RegKeys)(File.ReadAllText(Path.Combine(share, "config", "regkey.json"))).k.Single()
            Assert.Equal(New Licensing.Scanner().GetHardwareFingerprint(), key.Fingerprint)
            Assert.Equal("Demo", key.RegKey)
        Finally
            ' Restores and reloads this machine's configuration, then deletes the share tree and
            ' the CyveZo folder so a rerun starts fresh.
            File.WriteAllText(pathBasicConfig, ownConfig)
            InitConfig()
            Directory.Delete("/" & host, True)
            Directory.Delete(Path.Combine(Environment.CurrentDirectory, "CyveZo"), True)
        End Try
    End Sub

End Class
