Imports PostStream_Core_API
Imports PostStream_Core_API.Repositories

Public Class AccountTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so the databases are prepared and the
    ''' configuration is read again before every test.
    ''' </summary>
    Public Sub New()
        PrepareDatabases()
        InitConfig()
    End Sub

    ''' <summary>
    ''' The other fields are derived from the name, so assertions can predict them. The four flags
    ''' map, in order, to Setting_ckb_OverSaveVersion, Setting_ckb_GlobalePostfachsuche,
    ''' Setting_ckb_GlobalePostfachsucheOpen and BI, as the assertions on emil show.
    ''' </summary>
    Private Shared Function Add(name As String, password As String, Optional uuid As String = "", Optional isFromImport As Boolean = False) As Boolean
        Return AddUser(name, password, "Vor " & name, "Nach " & name, "/srv/" & name, "Einkauf", "blau", True, True, False, True, uuid, isFromImport)
    End Function

    <Fact>
    Public Sub VerifyAccount_ChecksTheBcryptHash()
        Assert.True(Add("carla", "geheim"))

        ' The stored password is a bcrypt hash, recognisable by its "$2" prefix, and not the plain
        ' text.
        Assert.StartsWith("$2", GetUser("carla").Password)
        Assert.True(VerifyAccount("carla", "geheim"))
        Using answer As New DialogAnswer
            ' The name differs from the stored one only in case and still verifies; this check
            ' runs while a DialogAnswer is in scope.
            Assert.True(VerifyAccount("Carla", "geheim"))
        End Using
        Assert.False(VerifyAccount("carla", "falsch"))
    End Sub

    <Fact>
    Public Sub VerifyAccount_LegacyPasswordAndUnknownUser()
        Assert.True(Add("dora", "klartext", isFromImport:=True))

        Using answer As New DialogAnswer
            ' A password added with isFromImport is still accepted, and this raises answer.Count
            ' to 1.
            Assert.True(VerifyAccount("dora", "klartext"))
            Assert.Equal(1, answer.Count)
        End Using
        Using answer As New DialogAnswer
            Assert.False(VerifyAccount("dora", "anders"))
            Assert.False(VerifyAccount("niemand", "klartext"))
            ' A wrong password for dora and an unknown user both fail, and together they leave
            ' answer.Count at 1.
            Assert.Equal(1, answer.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Users_AddUpdateListActivateAndDelete()
        Assert.True(Add("emil", "pw1", "u-emil"))
        Dim emil = GetUser("emil")
        Assert.Equal({"Vor emil", "Nach emil", "/srv/emil", "Einkauf", "blau", "u-emil"},
                     {emil.FirstName, emil.LastName, emil.FilePath, emil.Abteilung, emil.Farbe, emil.Uuid})
        ' The last value shows that a freshly added user is not active.
        Assert.Equal({True, True, False, True, False},
                     {emil.Setting_ckb_OverSaveVersion, emil.Setting_ckb_GlobalePostfachsuche, emil.Setting_ckb_GlobalePostfachsucheOpen, emil.BI, GetUserActiv("emil")})
        Assert.Equal("emil", GetUserFromID(emil.Id).Username)

        UpdateUser(CStr(emil.Id), "emil", "Emil", "Neu", "/srv/neu", "Verkauf", "rot", False, False, True, False)
        Dim updated = GetUserFromID(emil.Id)
        Assert.Equal({"Emil", "Neu", "/srv/neu", "Verkauf", "rot"}, {updated.FirstName, updated.LastName, updated.FilePath, updated.Abteilung, updated.Farbe})
        Assert.Equal({False, False, True, False}, {updated.Setting_ckb_OverSaveVersion, updated.Setting_ckb_GlobalePostfachsuche, updated.Setting_ckb_GlobalePostfachsucheOpen, updated.BI})
        ' An update without a password argument keeps the old password; the next call passes one
        ' and replaces it.
        Assert.True(VerifyAccount("emil", "pw1"))
        UpdateUser(CStr(emil.Id), "emil", "Emil", "Neu", "/srv/neu", "Verkauf", "rot", False, False, True, False, "pw2")
        Assert.True(VerifyAccount("emil", "pw2"))

        SetUserActiv("emil", True)
        Assert.True(GetUserActiv("emil"))
        ' Activating a user sets LastActiv to a non-empty value.
        Assert.NotEqual("", GetUser("emil").LastActiv)
        SetUserActiv("emil", False)
        Assert.False(GetUserActiv("emil"))

        Assert.Contains("emil", GetUserList().Select(Function(u) u.Username))
        ' Passing a uuid to GetUserList leaves out the user with that uuid.
        Assert.DoesNotContain("emil", GetUserList("u-emil").Select(Function(u) u.Username))
        DelUser(emil.Id)
        Assert.DoesNotContain("emil", GetUserList().Select(Function(u) u.Username))
    End Sub

    <Fact>
    Public Sub AddUser_RefusesAnExistingName()
        Assert.True(Add("franz", "pw"))
        Using answer As New DialogAnswer
            Assert.False(Add("franz", "anders"))
            Assert.Equal(1, answer.Count)
        End Using
        ' The refused second add must leave the first password in place.
        Assert.True(VerifyAccount("franz", "pw"))
    End Sub

    <Fact>
    Public Sub InfoPresets_AddListUsersAndDelete()
        Add("gina", "pw")
        Add("hugo", "pw")
        AddInfoPreset(GetUser("gina").Id, "Team")
        AddInfoPreset(GetUser("hugo").Id, "Team")
        AddInfoPreset(GetUser("gina").Id, "Chefin")

        ' The results are sorted because their order is not asserted. "Team" is held by two users
        ' but is listed once.
        Assert.Equal({"Chefin", "Team"}, GetInfoPresets().OrderBy(Function(n) n))
        Assert.Equal({"gina", "hugo"}, GetInfoUsersOfPreset("Team").OrderBy(Function(n) n))
        ' Deleting a preset by name removes it for every user that had it.
        DelInfoPreset("Team")
        Assert.Equal({"Chefin"}, GetInfoPresets())
        Assert.Empty(GetInfoUsersOfPreset("Team"))
    End Sub

    <Fact>
    Public Sub Lookups_FilePathsNamesAndSortOrder()
        ' The row is inserted directly, with only a name, a path and a sort order, and so bypasses
        ' AddUser; the V3 lookup reads that row's FilePath.
        SettingsDb("INSERT INTO Accounts (Username, FilePath, PostfachDGVSortorder) VALUES (@p0, @p1, @p2)", "ida", "/srv/v3/ida", "Datum ASC")
        Dim id = CInt(SettingsDb("SELECT Id FROM Accounts WHERE Username = @p0", "ida"))
        Add("jan", "pw", "u-jan")

        Assert.Equal("/srv/v3/ida", GetUserFilePathByUsernameV3("ida"))
        Assert.Equal("/srv/jan", GetUserFilePathByUsernameV4("jan"))
        ' The V4 lookup finds the same path by username or by uuid.
        Assert.Equal("/srv/jan", GetUserFilePathByUsernameV4("u-jan"))
        Assert.Equal("jan", GetUsernameByUuid("u-jan"))
        Assert.Equal("", GetUsernameByUuid("u-niemand"))
        ' An unknown uuid and an empty one both give an empty name.
        Assert.Equal("", GetUsernameByUuid(""))

        Assert.Equal("Datum ASC", GetSortOrderFromUserid(id))
        UpdateDGVSortorderByUserId(id, "Name DESC")
        Assert.Equal("Name DESC", GetSortOrderFromUserid(id))
    End Sub

End Class
