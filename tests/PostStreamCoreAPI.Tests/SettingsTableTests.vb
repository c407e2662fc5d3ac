Imports PostStream_Core_API
Imports PostStream_Core_API.Repositories

Public Class SettingsTableTests

    ''' <summary>
    ''' PrepareDatabases builds the settings database from the shipped schema only once per run, so
    ''' rows changed by one test are still changed in the next.
    ''' </summary>
    Public Sub New()
        PrepareDatabases()
        InitConfig()
    End Sub

    <Fact>
    Public Sub Settings_ReadAndUpdated()
        ' Values go in as @p0 and @p1; the row's Id is then read because UpdSetting takes both the
        ' Id and the name.
        SettingsDb("UPDATE Settings SET Value = @p0, Beschreibung = @p1 WHERE Name = 'tbx_Berater'", "Berater 1", "Steuerberater")
        Dim id = CInt(SettingsDb("SELECT Id FROM Settings WHERE Name = 'tbx_Berater'"))

        Assert.Equal("Berater 1", GlobalModule.GetSettingValuebyName("tbx_Berater"))
        Assert.Equal("Berater 1", SettingRepository.GetSettingValuebyName("tbx_Berater"))
        Assert.Equal("Steuerberater", GetSettingBeschreibungbyName("tbx_Berater"))

        UpdSetting(id, "tbx_Berater", "Berater 2")
        Assert.Equal("Berater 2", SettingRepository.GetSettingValuebyName("tbx_Berater"))
        ' Id and name belong to different rows here: tbx_Berater keeps its value and tbx_datev
        ' reads as an empty string.
        UpdSetting(id, "tbx_datev", "falsch")
        Assert.Equal("Berater 2", SettingRepository.GetSettingValuebyName("tbx_Berater"))
        Assert.Equal("", SettingRepository.GetSettingValuebyName("tbx_datev"))
        ' For an unknown name GlobalModule gives Nothing, while the repository gives an empty
        ' string; inside the DialogAnswer scope, Count must stay zero through both lookups.
        Assert.Null(GlobalModule.GetSettingValuebyName("keine Einstellung"))
        Using answer As New DialogAnswer
            Assert.Equal("", SettingRepository.GetSettingValuebyName("keine Einstellung"))
            Assert.Equal("", GetSettingBeschreibungbyName("keine Einstellung"))
            Assert.Equal(0, answer.Count)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheSettingsDatabase_NothingIsReadOrWritten()
        Dim id = CInt(SettingsDb("SELECT Id FROM Settings WHERE Name = 'tbx_Kontorahmen1'"))
        Dim saved = BasicConfigJson.DbPathSQLite
        ' The path names a file that does not exist: both reads give empty strings, and the read
        ' after the Finally shows the update wrote nothing. Restoring the path keeps later tests
        ' on the real database.
        BasicConfigJson.DbPathSQLite = Path.Combine(Root, "Database", "fehlt.s3db")
        Try
            Assert.Equal("", SettingRepository.GetSettingValuebyName("tbx_Kontorahmen1"))
            Assert.Equal("", GetSettingBeschreibungbyName("tbx_Kontorahmen1"))
            UpdSetting(id, "tbx_Kontorahmen1", "SKR04")
        Finally
            BasicConfigJson.DbPathSQLite = saved
        End Try
        Assert.Equal("", SettingRepository.GetSettingValuebyName("tbx_Kontorahmen1"))
    End Sub

End Class
