Imports PostStream_Core_API

''' <summary>
''' Each test runs on a fresh instance, so PrepareDatabases and InitConfig run again before every
''' fact in this class.
''' </summary>
Public Class DocumentTests

    Public Sub New()
        PrepareDatabases()
        InitConfig()
    End Sub

    ''' <summary>
    ''' The SQL placeholders take the values in the order file, holder, guid, state, which is not
    ''' the order of the method's parameters, so keep both lists aligned when adding columns.
    ''' </summary>
    Private Shared Sub AddHistory(guid As String, file As String, holder As String, state As String)
        SqlServer("Documents", "INSERT INTO historie (filename, user_aktuell, VW_GUID, state_) VALUES (@p0, @p1, @p2, @p3)", file, holder, guid, state)
    End Sub

    Private Shared Sub AddArchived(guid As String, file As String, extension As String, version As String)
        SqlServer("Documents", "INSERT INTO document (filename, extension, version, VW_GUID) VALUES (@p0, @p1, @p2, @p3)", file, extension, version, guid)
    End Sub

    <Fact>
    Public Sub Version3_FileIsInTheFolderOfItsHolder()
        ' In version 3 the history row names the holder by plain username, and the holder's folder
        ' comes from the Accounts table in the settings database.
        AddHistory("g-v3", "brief.pdf", "anna", "im Postfach")
        SettingsDb("INSERT INTO Accounts (Username, FilePath) VALUES (@p0, @p1)", "anna", "/srv/anna")
        BasicConfigJson.PsVersion = SW_Info.PsVersion.V_3

        Assert.Equal(Path.Combine("/srv/anna", "brief.pdf"), GetDocByGuid("g-v3"))
        ' The upper-case GUID resolves to the same file, so the lookup does not depend on the case
        ' of the GUID.
        Assert.Equal(Path.Combine("/srv/anna", "brief.pdf"), GetDocByGuid("G-V3"))
        Assert.Equal("anna", GetUserByGUID("g-v3"))
    End Sub

    <Fact>
    Public Sub Version4_HolderIsAnAccountUuid()
        ' In version 4 the folder comes from the account table in the Accounts SQL Server
        ' database, keyed here by the uuid "u-bert".
        SqlServer("Accounts", "INSERT INTO account (Username, FilePath, uuid) VALUES (@p0, @p1, @p2)", "bert", "/srv/bert", "u-bert")
        AddHistory("g-v4", "angebot.pdf", "u-bert", "im Postfach")
        ' This row stores the username instead of the uuid, and the asserts below expect it to
        ' resolve to the same folder and user.
        AddHistory("g-v4-name", "notiz.pdf", "bert", "im Postfach")
        BasicConfigJson.PsVersion = SW_Info.PsVersion.V_4
        ' PsVersion is shared configuration, so the Finally block puts it back to V_3 for the
        ' other tests even when an assert fails.
        Try
            Assert.Equal(Path.Combine("/srv/bert", "angebot.pdf"), GetDocByGuid("g-v4"))
            Assert.Equal("bert", GetUserByGUID("g-v4"))
            Assert.Equal(Path.Combine("/srv/bert", "notiz.pdf"), GetDocByGuid("g-v4-name"))
            Assert.Equal("bert", GetUserByGUID("g-v4-name"))
            ' An unknown GUID yields an empty string, not an exception.
            Assert.Equal("", GetUserByGUID("g-unknown"))
        Finally
            BasicConfigJson.PsVersion = SW_Info.PsVersion.V_3
        End Try
    End Sub

    <Fact>
    Public Sub ArchivedDocument_IsInTheArchiveFolder()
        ' Two archive rows share one GUID. The expected path is the "Version 1" row's filename
        ' plus extension under Root/Archiv, not the original row.
        AddArchived("g-archiv", "rechnung", ".pdf", "Version 1")
        AddArchived("g-archiv", "rechnung_original", ".pdf", "GoBD konformes Original")

        Assert.Equal(Path.Combine(Root, "Archiv", "rechnung.pdf"), GetDocByGuid("g-archiv"))
        ' An archived document with no history row has no holder, so the user lookup is empty.
        Assert.Equal("", GetUserByGUID("g-archiv"))
    End Sub

    ''' <summary>Runs the lookup while the table is renamed, as if it were missing.</summary>
    Private Shared Sub WithoutTable(table As String, lookup As Action, Optional settingsDb As Boolean = False)
        ' The table is renamed to its name plus "_weg" and renamed back afterwards, so a rename
        ' that is never undone would break every later test that uses it.
        Dim rename = "ALTER TABLE {0} RENAME TO {1}"
        ' The settingsDb flag routes the statement to the settings database. Otherwise, only the
        ' "account" table goes to the Accounts database and every other table goes to Documents.
        Dim run = Sub(sql As String) If settingsDb Then TestEnvironment.SettingsDb(sql) Else SqlServer(If(table = "account", "Accounts", "Documents"), sql)
        run(String.Format(rename, table, table & "_weg"))
        Try
            lookup()
        Finally
            ' The rename back runs in Finally, so the table returns even when the lookup's
            ' Assert.Throws fails.
            run(String.Format(rename, table & "_weg", table))
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseErrors_ReachTheCaller()
        AddHistory("g-error", "fehler.pdf", "anna", "im Postfach")
        ' With historie gone, both lookups let the SqlException reach the caller instead of
        ' returning "".
        WithoutTable("historie", Sub()
                                     Assert.Throws(Of SqlClient.SqlException)(Function() GetDocByGuid("g-error"))
                                     Assert.Throws(Of SqlClient.SqlException)(Function() GetUserByGUID("g-error"))
                                 End Sub)
        ' The GUID has no history row, so the lookup moves on to the document table, whose absence
        ' then raises.
        WithoutTable("document", Sub() Assert.Throws(Of SqlClient.SqlException)(Function() GetDocByGuid("g-unknown")))
        ' The settings database is SQLite, so a missing Accounts table there surfaces as
        ' SQLiteException. g-error has history, so the V_3 lookup reaches the holder's folder
        ' query.
        WithoutTable("Accounts", Sub() Assert.Throws(Of SQLite.SQLiteException)(Function() GetDocByGuid("g-error")), True)
        BasicConfigJson.PsVersion = SW_Info.PsVersion.V_4
        Try
            ' Under V_4 the folder query goes to the SQL Server account table instead.
            WithoutTable("account", Sub() Assert.Throws(Of SqlClient.SqlException)(Function() GetDocByGuid("g-error")))
        Finally
            BasicConfigJson.PsVersion = SW_Info.PsVersion.V_3
        End Try
    End Sub

    <Fact>
    Public Sub DeletedOrUnknownDocument_IsNotFound()
        ' A "gelöscht" state and a null state are both treated like an unknown GUID: each lookup
        ' returns "".
        AddHistory("g-deleted", "weg.pdf", "anna", "gelöscht")
        AddHistory("g-nostate", "ohne.pdf", "anna", Nothing)

        Assert.Equal("", GetDocByGuid("g-deleted"))
        Assert.Equal("", GetDocByGuid("g-nostate"))
        Assert.Equal("", GetDocByGuid("g-unknown"))
        Assert.Equal("", GetUserByGUID("g-deleted"))
    End Sub

End Class
