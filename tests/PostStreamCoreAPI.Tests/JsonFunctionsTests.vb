Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports PostStream_Core_API
Imports PostStream_Core_API.JsonFunctions.[Module]
Imports PostStream_Core_API.JsonFunctions.Models

Public Class JsonFunctionsTests

    Public Sub New()
        Prepare()
        InitConfig()
    End Sub

    <Fact>
    Public Sub BasicConfig_WrittenAndReadBack()
        Dim target = Path.Combine(NewFolder("json_basic"), "basicConfig.json")
        Dim written = Config()
        written.Branding = "Dorlefen Archiv"
        written.PsVersion = SW_Info.PsVersion.V_4
        ' With no dialog, the config is written straight to the given target.
        Assert.True(WriteBasicConfig(written, Nothing, target))

        Dim saved = pathBasicConfig
        ' pathBasicConfig points at a missing file during the read, so a successful read shows
        ' that the explicit target argument is what gets read.
        pathBasicConfig = Path.Combine(Root, "none.json")
        Try
            Dim read = ReadBasicConfig(target)
            Assert.True(read.Exists)
            Assert.Equal("Dorlefen Archiv", read.Branding)
            ' V_4 is written and read back as 1.
            Assert.Equal(1, read.PsVersion)
            Assert.Equal(Root, read.PsRoot)
            ' DbServerPort defaults to "1433" when not set.
            Assert.Equal("1433", read.DbServerPort)
            Assert.False(ReadBasicConfig(Path.Combine(Root, "missing.json")).Exists)
        Finally
            pathBasicConfig = saved
        End Try
    End Sub

    <Fact>
    Public Sub BasicConfig_WrittenWhereTheDialogSays()
        Dim dir = NewFolder("json_dialog")
        Dim chosen = Path.Combine(dir, "chosen.json"), copy = Path.Combine(dir, "copy.json")
        ' DialogAnswer types the chosen path into the save dialog and accepts it. The config goes
        ' to that path, and an identical copy goes to the passed target.
        Using answer As New DialogAnswer(chosen), dialog As New SaveFileDialog
            Assert.True(WriteBasicConfig(Config(), dialog, copy))
        End Using
        Assert.Equal(Root, JsonConvert.DeserializeObject(Of BasicConfig)(File.ReadAllText(chosen)).PsRoot)
        Assert.Equal(File.ReadAllText(chosen), File.ReadAllText(copy))

        Dim cancelled = Path.Combine(dir, "cancelled.json")
        Using answer As New DialogAnswer, dialog As New SaveFileDialog
            ' With the dialog closed unanswered, the call still returns True but writes nothing to
            ' the fallback path.
            Assert.True(WriteBasicConfig(Config(), dialog, cancelled))
        End Using
        Assert.False(File.Exists(cancelled))
    End Sub

    <Fact>
    Public Sub RegKeys_WrittenAndReadBack()
        Dim keys As New RegKeys
        keys.k.Add(New Key With {.Fingerprint = "AABBCCDDEEFF", .RegKey = "Demo"})
        Assert.True(WriteJsonRegKey(keys))

        Dim read = ReadRegKey()
        Assert.True(read.Exists)
        Assert.Equal("AABBCCDDEEFF", read.k.Single().Fingerprint)
        Assert.Equal("Demo", read.k.Single().RegKey)
    End Sub

    <Fact>
    Public Sub Settings_WrittenAndReadBack()
        ' The shared settings file is saved here and written back in Finally.
        Dim original = File.ReadAllText(pathSettingsJson)
        Try
            Dim settings = ReadSettings()
            Assert.True(settings.Exists)
            settings.InterfaceSet.TbxBerater = "Berater 1"
            settings.ExpertSet.CBOCRToolQuality = 2
            Assert.True(WriteSettingsJson(settings))

            Dim read = ReadSettings()
            Assert.Equal("Berater 1", read.InterfaceSet.TbxBerater)
            Assert.Equal(2, read.ExpertSet.CBOCRToolQuality)
            ' Fields the test did not touch, such as ArchivPfad, survive the round trip.
            Assert.Equal(Path.Combine(Root, "Archiv"), read.ArchivSet.ArchivPfad)

            Dim export = Path.Combine(NewFolder("json_settings"), "export.json")
            ' An export with an explicit path writes the same content as the main settings file.
            Assert.True(WriteSettingsJson(settings, export))
            Assert.Equal(File.ReadAllText(pathSettingsJson), File.ReadAllText(export))
        Finally
            File.WriteAllText(pathSettingsJson, original)
        End Try
    End Sub

    <Fact>
    Public Sub UserSettings_WrittenAndReadBackByUuid()
        Dim user As New UserSettings With {.Uuid = "u-1", .CbxMailImport = True, .PostfachDgvSortOrder = "Datum DESC"}
        Assert.True(WriteUserSettings(user))
        ' User settings are stored as <uuid>_user.json under Root/config.
        Assert.True(File.Exists(Path.Combine(Root, "config", "u-1_user.json")))

        Dim read = ReadUserConfig("u-1")
        ' The flag is named Exits on UserSettings. An unknown uuid reports False.
        Assert.True(read.Exits)
        Assert.True(read.CbxMailImport)
        Assert.Equal("Datum DESC", read.PostfachDgvSortOrder)
        Assert.False(ReadUserConfig("u-2").Exits)
    End Sub

    <Fact>
    Public Sub Models_KeepDefaultsForMissingKeysAndLeaveOutIgnoredOnes()
        ' An empty JSON object leaves every model default in place, including -1 for the OCR
        ' quality and "0" for the interface choice.
        Dim settings = JsonConvert.DeserializeObject(Of Settings)("{}")
        Assert.True(settings.ExpertSet.CbxUseVerschlagwortungExtended)
        Assert.True(settings.ExpertSet.CbxLoadDocsOnShown)
        Assert.False(settings.ExpertSet.CbxUseVerschlagwortungOld)
        Assert.Equal(-1, settings.ExpertSet.CBOCRToolQuality)
        Assert.Equal("0", settings.InterfaceSet.RbnFibuInterface)
        Assert.Equal("", settings.AccountSet.Tbx_admin_globalPath)

        Dim json = JsonConvert.SerializeObject(New Settings With {.Exists = True})
        ' StampSet and Exists are left out of serialization.
        Assert.DoesNotContain("StampSet", json)
        Assert.DoesNotContain("Exists", json)

        Dim basic = Config()
        basic.Exists = True
        ' ToString gives indented JSON without Exists, with PsVersion 0 for this config.
        Assert.DoesNotContain("Exists", basic.ToString)
        Assert.Contains("""PsVersion"": 0", basic.ToString)
        ' A missing DbInstanceName defaults to POSTSTREAM.
        Assert.Equal("POSTSTREAM", JsonConvert.DeserializeObject(Of BasicConfig)("{}").DbInstanceName)
    End Sub

    <Fact>
    Public Sub Readers_ReportBrokenFilesAsMissing()
        Dim broken = Path.Combine(NewFolder("json_broken"), "broken.json")
        File.WriteAllText(broken, "{ not json")
        File.WriteAllText(Path.Combine(Root, "config", "bad_user.json"), "{ not json")
        ' All three shared paths are pointed at the broken file and restored in Finally.
        Dim savedSettings = pathSettingsJson, savedBasic = pathBasicConfig, savedRegKey = pathRegKeyJson
        Try
            pathSettingsJson = broken
            pathRegKeyJson = broken
            pathBasicConfig = broken
            Assert.False(ReadSettings().Exists)
            Assert.False(ReadRegKey().Exists)
            Assert.False(ReadUserConfig("bad").Exits)
            ' Of the readers, ReadBasicConfig reports the broken file in exactly one window, which
            ' DialogAnswer closes.
            Using answer As New DialogAnswer
                Assert.False(ReadBasicConfig().Exists)
                Assert.Equal(1, answer.Count)
            End Using
        Finally
            pathSettingsJson = savedSettings
            pathBasicConfig = savedBasic
            pathRegKeyJson = savedRegKey
        End Try
        ' Every writer returns False when given Nothing.
        Assert.False(WriteBasicConfig(Nothing))
        Assert.False(WriteJsonRegKey(Nothing))
        Assert.False(WriteSettingsJson(Nothing))
        Assert.False(WriteUserSettings(Nothing))
    End Sub

End Class
