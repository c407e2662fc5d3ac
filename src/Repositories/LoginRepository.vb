Imports System.Data.SQLite
Imports CryptSharp
Imports PostStream_Core_API.Models

Namespace Repositories
''' <summary>
''' Account storage helpers that talk to two stores. The SqlClient methods use mssqlConStr and the
''' "account" table. GetSortOrderFromUserid, UpdateDGVSortorderByUserId and
''' GetUserFilePathByUsernameV3 use SQLite through conStr and the "Accounts" table. Each method
''' opens its own connection and releases it in Finally or a Using block. Most methods show database
''' errors in a MsgBox and then return their default value. The exceptions are the two file-path
''' lookups, which rethrow, and the two SQLite sort-order methods, which swallow errors silently.
''' </summary>
Public Module LoginRepository
    ''' <summary>
    ''' Read once, when the module is first used. Every SqlClient method below builds its connection
    ''' from this value.
    ''' </summary>
    Private mssqlConStr As String = GetDBConStr("Accounts")

    ''' <summary>
    ''' Module-wide state shared by every caller. None of the methods below read or write it, so it
    ''' only changes through the property setter.
    ''' </summary>
    Private _currentUserName As String = String.Empty
    Public Property CurrentUserName() As String
        Get
            Return _currentUserName
        End Get
        Set(ByVal value As String)
            _currentUserName = value
        End Set
    End Property

    ''' <summary>
    ''' SQLite connection string, used only by the three methods that query the "Accounts" table.
    ''' </summary>
    Private conStr As String = GlobalModule.DBConStr

    ''' <summary>
    ''' Returns True only when exactly one account row has this username and the typed password
    ''' matches its stored pwd. A missing user, a duplicated username, a NULL pwd or any database
    ''' error all return False.
    ''' </summary>
    Public Function VerifyAccount(ByVal username As String, ByVal password As String) As Boolean

        ' Starts False so that every path that never reaches a successful check returns False.
        Dim check As Boolean = False
        Dim sBlowFishPassword As String = String.Empty

        Dim sqlQuery As String = "SELECT pwd FROM account WHERE Username = @username"
        ' Run before the pwd lookup so the password is only fetched when the count is exactly 1. A
        ' count of 0, or of 2 for duplicate usernames, takes the "user does not exist" branch
        ' instead.
        Dim sqlQueryIsUserAvail As String = "SELECT count(id) FROM account WHERE Username = @username"
        Dim sqlConnection1 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmd As New SqlClient.SqlCommand(sqlQueryIsUserAvail, sqlConnection1)
        Dim cmdPassword As New SqlClient.SqlCommand(sqlQuery, sqlConnection1)
        ' Each command needs its own copy of the parameter. A Nothing username is bound as an
        ' empty string.
        cmd.Parameters.AddWithValue("@username", If(username, String.Empty))
        cmdPassword.Parameters.AddWithValue("@username", If(username, String.Empty))

        Try
            If Not sqlConnection1.State = ConnectionState.Open Then sqlConnection1.Open()
            ' ExecuteScalar returns the single count value, which CInt turns into the number
            ' compared below.
            Dim AvailUser As Integer = CInt(cmd.ExecuteScalar)
            If AvailUser = 1 Then
                ' Surrounding whitespace is stripped from the stored value before it is compared.
                ' A NULL pwd makes CStr throw, which lands in the general handler, so check stays
                ' False.
                sBlowFishPassword = CStr(cmdPassword.ExecuteScalar).Trim
                'hier checken gegen blowfish passworthash
                Try
                    ' CheckPassword validates the password against a crypt-format hash. If it
                    ' throws, for example on a stored value that is not a recognised hash, the
                    ' plain-text comparison below is used instead.
                    check = Crypter.CheckPassword(password, sBlowFishPassword)

                Catch ex As Exception
                    'Legacy-Support für Nutzer mit ungesicherten Passwort. diese müssen ein neue vorgeben.
                    If password = sBlowFishPassword Then
                        ' A stored value that is plain text and equals the typed password still
                        ' logs in. The row is not changed here, so the message appears at every
                        ' login until a new password is saved through UpdateUser.
                        check = True
                        MsgBox("Dieser Nutzer verwendet ein ungesichertes Passwort. Legen Sie in der Administration ein neues Passwort fest.")
                    Else
                        check = False
                    End If
                End Try

            Else
                ' Reached both for an unknown username and for a username stored on several rows.
                MsgBox("Der Benutzer existiert nicht. Wenden Sie sich bitte an Ihre Administration.")
            End If
        Catch ex As SqlClient.SqlException
            ' After either handler, check keeps whatever value it had, which is False unless
            ' CheckPassword had already succeeded.
            MsgBox("SQLException in VerifyAccount: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in VerifyAccount: " & ex.Message)
        Finally
            ' Commands are disposed first. The connection is closed and disposed only if it is not
            ' already closed, so when Open itself failed the Dispose call is skipped.
            cmd.Dispose()
            cmdPassword.Dispose()
            If Not sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Close()
                sqlConnection1.Dispose()
            End If
        End Try

        Return check

    End Function

    ''' <summary>
    ''' Inserts one new account and returns True only if the insert statement ran. Normally the
    ''' password is hashed here. With isFromImport the given value is stored as-is, so import
    ''' callers must pass a value that CheckPassword can verify, or plain text that falls into
    ''' VerifyAccount's legacy path.
    ''' </summary>
    Public Function AddUser(ByVal username As String, ByVal password As String, ByVal firstName As String,
                            ByVal lastName As String, ByVal FilePath As String, ByVal Abteilung As String,
                            ByVal Farbe As String, ByVal cbxOverSaveVersion As Boolean,
                            ByVal cbxGlobalePostfachsuche As Boolean, ByVal cbxGlobalePostfachsucheOpen As Boolean,
                            ByVal ckBIZugriff As Boolean,
                            ByVal uuid As String, Optional isFromImport As Boolean = False) As Boolean

        Dim Blockpassword As String = String.Empty

        If Not isFromImport Then
            'Passwort mit Blowfishverschlüsseln
            Dim Blow As New BlowfishCrypter
            ' BlowfishCrypter.Crypt picks a fresh salt, so hashing the same password twice gives
            ' two different strings. Stored values can therefore only be checked through
            ' Crypter.CheckPassword, never by comparing strings.
            Blockpassword = Blow.Crypt(password)
        Else
            ' Import path: the value is written to pwd unchanged.
            Blockpassword = password
        End If



        Dim sqlQueryCheck As String = "SELECT count(id) FROM account WHERE Username = @username"
        ' isActive is written as the literal 0, so every new account starts inactive until
        ' SetUserActiv sets it.
        Dim sqlQuery As String =
            "INSERT INTO account (Username, pwd, FirstName, LastName, FilePath, isActive ,Abteilung, Farbe, cbxOverSaveVersion, cbxGlobalePostfachsuche, cbxGlobalePostfachsucheOpen, BI,uuid) VALUES
                                  (@username, @pwd, @firstName, @lastName, @filePath, 0, @abteilung, @farbe, @overSaveVersion, @globalePostfachsuche, @globalePostfachsucheOpen, @bi, @uuid)"

        Dim sqlConnection1 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmdUserExist As New SqlClient.SqlCommand(sqlQueryCheck, sqlConnection1)
        Dim cmdUserInsert As New SqlClient.SqlCommand(sqlQuery, sqlConnection1)
        cmdUserExist.Parameters.AddWithValue("@username", If(username, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@username", If(username, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@pwd", If(Blockpassword, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@firstName", If(firstName, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@lastName", If(lastName, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@filePath", If(FilePath, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@abteilung", If(Abteilung, String.Empty))
        cmdUserInsert.Parameters.AddWithValue("@farbe", If(Farbe, String.Empty))
        ' The four flags are converted with BooleanToInt, and GetUser, GetUserFromID and
        ' GetUserList read them back with IntToBoolean.
        cmdUserInsert.Parameters.AddWithValue("@overSaveVersion", BooleanToInt(cbxOverSaveVersion))
        cmdUserInsert.Parameters.AddWithValue("@globalePostfachsuche", BooleanToInt(cbxGlobalePostfachsuche))
        cmdUserInsert.Parameters.AddWithValue("@globalePostfachsucheOpen", BooleanToInt(cbxGlobalePostfachsucheOpen))
        cmdUserInsert.Parameters.AddWithValue("@bi", BooleanToInt(ckBIZugriff))
        ' An empty uuid is stored as an empty string, not NULL. GetUserList's "not uuid = @uuid"
        ' filter then compares it like any other value.
        cmdUserInsert.Parameters.AddWithValue("@uuid", If(uuid, String.Empty))
        ' Stays False unless the insert completes, so both an existing user and an exception
        ' return False.
        Dim checkUserinsert As Boolean = False
        Try
            If Not sqlConnection1.State = ConnectionState.Open Then sqlConnection1.Open()
            Dim AvailUser As Integer = CInt(cmdUserExist.ExecuteScalar)
            ' Only a count of exactly 0 inserts. Any other count shows the message and leaves the
            ' table untouched.
            If AvailUser = 0 Then
                cmdUserInsert.ExecuteNonQuery()
                ' Set only after ExecuteNonQuery returns without throwing. If the insert fails,
                ' the handlers run with this value still False.
                checkUserinsert = True
            Else
                checkUserinsert = False
                MsgBox("Der Benutzer existiert schon und wird daher nicht angelegt.")
            End If
        Catch ex As SqlClient.SqlException
            MsgBox("SQLException in AddUser exist: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in AddUser exist: " & ex.Message)
        Finally
            cmdUserExist.Dispose()
            cmdUserInsert.Dispose()
            If Not sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Close()
                sqlConnection1.Dispose()
            End If
        End Try

        Return checkUserinsert

    End Function
    ''' <summary>
    ''' Removes the account row first and then its accStamp rows. The two statements run one after
    ''' the other without a transaction, so if the second fails the account is already gone while
    ''' its stamps remain. Rows in Presets_Infoschreiben are not touched.
    ''' </summary>
    Public Sub DelUser(ByVal userid As Integer)
        ' userid is an Integer, so only its decimal digits are appended. For example, 42 gives
        ' "DELETE FROM account WHERE id = 42".
        Dim sqlQuery As String = "DELETE FROM account WHERE id = " & userid
        Dim sqlQuery_DelAccStamp As String = "DELETE FROM accStamp where id_acc = " & userid

        Dim sqlConnection1 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection1)
        Dim cmd2 As New SqlClient.SqlCommand(sqlQuery_DelAccStamp, sqlConnection1)
        Try
            If Not sqlConnection1.State = ConnectionState.Open Then sqlConnection1.Open()
            cmd.ExecuteNonQuery()
            cmd2.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            MsgBox("SqlException in DelUser: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in DelUser: " & ex.Message)
        Finally
            cmd.Dispose()
            cmd2.Dispose()
            If Not sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Close()
                sqlConnection1.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Updates every editable account column for the row with this id. The pwd column is rewritten
    ''' only when a password is passed, and then it is hashed the same way as in AddUser.
    ''' </summary>
    Public Sub UpdateUser(ByVal id As String, ByVal username As String, ByVal firstName As String,
                          ByVal lastName As String, ByVal filePath As String, ByVal Abteilung As String,
                          ByVal Farbe As String, ByVal cbxOverSaveVersion As Boolean,
                          ByVal cbxGlobalePostfachsuche As Boolean,
                          ByVal cbxGlobalePostfachsucheOpen As Boolean,
                          ByVal ckBIZugriff As Boolean,
                          Optional ByVal password As String = "")



        Dim sqlQuery As String = String.Empty
        Dim Blockpassword As String = String.Empty

        ' IsNot compares references, not text. The default argument takes the no-password branch,
        ' and Nothing takes the hashing branch; which branch an empty string takes depends on it
        ' being the String.Empty instance.
        If password IsNot String.Empty Then
            'Passwort mit Blowfishverschlüsseln
            Dim Blow As New BlowfishCrypter
            ' The new hash gets a fresh salt. The pwd column therefore changes on every update
            ' that includes a password, even if the password itself is unchanged.
            Blockpassword = Blow.Crypt(password)

            sqlQuery =
               "UPDATE account SET Username = @username, pwd = @pwd, FirstName = @firstName, LastName = @lastName, FilePath = @filePath, Abteilung = @abteilung, Farbe = @farbe, cbxOverSaveVersion = @overSaveVersion, cbxGlobalePostfachsuche = @globalePostfachsuche, cbxGlobalePostfachsucheOpen = @globalePostfachsucheOpen, BI = @bi WHERE id = @id"
        Else
            ' This statement has no pwd column, so the @pwd parameter added below is bound but
            ' never referenced.
            sqlQuery =
              "UPDATE account SET Username = @username, FirstName = @firstName, LastName = @lastName, FilePath = @filePath, Abteilung = @abteilung, Farbe = @farbe, cbxOverSaveVersion = @overSaveVersion, cbxGlobalePostfachsuche = @globalePostfachsuche, cbxGlobalePostfachsucheOpen = @globalePostfachsucheOpen, BI = @bi WHERE id = @id"
        End If

        Dim sqlConnection1 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection1)
        cmd.Parameters.AddWithValue("@username", If(username, String.Empty))
        cmd.Parameters.AddWithValue("@pwd", If(Blockpassword, String.Empty))
        cmd.Parameters.AddWithValue("@firstName", If(firstName, String.Empty))
        cmd.Parameters.AddWithValue("@lastName", If(lastName, String.Empty))
        cmd.Parameters.AddWithValue("@filePath", If(filePath, String.Empty))
        cmd.Parameters.AddWithValue("@abteilung", If(Abteilung, String.Empty))
        cmd.Parameters.AddWithValue("@farbe", If(Farbe, String.Empty))
        cmd.Parameters.AddWithValue("@overSaveVersion", BooleanToInt(cbxOverSaveVersion))
        cmd.Parameters.AddWithValue("@globalePostfachsuche", BooleanToInt(cbxGlobalePostfachsuche))
        cmd.Parameters.AddWithValue("@globalePostfachsucheOpen", BooleanToInt(cbxGlobalePostfachsucheOpen))
        cmd.Parameters.AddWithValue("@bi", BooleanToInt(ckBIZugriff))
        ' The id arrives as a string and is bound as text for the comparison with the id column. A
        ' Nothing id becomes an empty string.
        cmd.Parameters.AddWithValue("@id", If(id, String.Empty))
        Try
            If Not sqlConnection1.State = ConnectionState.Open Then sqlConnection1.Open()
            ' The affected-row count is ignored, so an id that matches no row finishes silently.
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            MsgBox("SqlException in UpdateUser: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in UpdateUser: " & ex.Message)
        Finally
            cmd.Dispose()
            If Not sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Close()
                sqlConnection1.Dispose()
            End If
        End Try
    End Sub

    Public Function GetUserList(Optional uuid As String = "") As List(Of User)
        Dim templist As New List(Of User)
        Dim tempUser As User

        Dim sqlQuery As String = String.Empty

        ' Same reference test as in UpdateUser. The default argument selects the unfiltered query.
        If uuid IsNot String.Empty Then
            sqlQuery = "SELECT * FROM account where not uuid = @uuid"
        Else
            sqlQuery = "SELECT * FROM account"
        End If

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlCmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        ' Bound in both cases. The unfiltered query simply ignores it.
        sqlCmd.Parameters.AddWithValue("@uuid", If(uuid, String.Empty))
        Dim sqlDR As SqlClient.SqlDataReader = Nothing

        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            sqlDR = sqlCmd.ExecuteReader
            If sqlDR IsNot Nothing AndAlso sqlDR.HasRows Then
                Do While sqlDR.Read = True
                    ' Columns are looked up by name, and SqlDataReader falls back to a
                    ' case-insensitive match. "username", for example, finds the Username column.
                    tempUser = New User With {
                           .Id = sqlDR("id").ToString,
                           .Username = sqlDR("username").ToString,
                           .Password = sqlDR("pwd").ToString,
                           .FirstName = sqlDR("firstname").ToString,
                           .LastName = sqlDR("lastname").ToString,
                           .FilePath = sqlDR("filepath").ToString
                        }
                    ' A non-NULL isActive goes through ToString and CInt. For example, a stored 1
                    ' becomes "1" and then 1.
                    If Not IsDBNull(sqlDR("isActive")) Then
                        tempUser.UserActive = CInt(sqlDR("isActive").ToString)
                    Else
                        tempUser.UserActive = 0
                    End If
                    ' Here IsDBNull is applied to the text, which is never DBNull, so the first
                    ' branch always runs. A NULL column still ends up empty because
                    ' DBNull.ToString returns an empty string. The same holds for abteilung and
                    ' farbe below.
                    If Not IsDBNull(sqlDR("lastActive").ToString) Then
                        tempUser.LastActiv = sqlDR("lastActive").ToString
                    Else
                        tempUser.LastActiv = String.Empty
                    End If
                    If Not IsDBNull(sqlDR("abteilung").ToString) Then
                        tempUser.Abteilung = sqlDR("abteilung").ToString
                    Else
                        tempUser.Abteilung = String.Empty
                    End If
                    If Not IsDBNull(sqlDR("farbe").ToString) Then
                        tempUser.Farbe = sqlDR("farbe").ToString
                    Else
                        tempUser.Farbe = String.Empty
                    End If
                    ' A NULL flag reads as False. Otherwise the integer is mapped back by
                    ' IntToBoolean, mirroring BooleanToInt on write.
                    If Not IsDBNull(sqlDR("cbxOverSaveVersion")) Then
                        tempUser.Setting_ckb_OverSaveVersion = IntToBoolean(CInt(sqlDR("cbxOverSaveVersion")))
                    Else
                        tempUser.Setting_ckb_OverSaveVersion = False
                    End If
                    If Not IsDBNull(sqlDR("cbxGlobalePostfachsuche")) Then
                        tempUser.Setting_ckb_GlobalePostfachsuche = IntToBoolean(
                               CInt(sqlDR("cbxGlobalePostfachsuche")))
                    Else
                        tempUser.Setting_ckb_GlobalePostfachsuche = False
                    End If
                    If Not IsDBNull(sqlDR("cbxGlobalePostfachsucheOpen")) Then
                        tempUser.Setting_ckb_GlobalePostfachsucheOpen = IntToBoolean(
                               CInt(sqlDR("cbxGlobalePostfachsucheOpen")))
                    Else
                        tempUser.Setting_ckb_GlobalePostfachsucheOpen = False
                    End If
                    If Not IsDBNull(sqlDR("bi")) Then
                        tempUser.BI = IntToBoolean(CInt(sqlDR("bi")))
                    Else
                        tempUser.BI = False
                    End If
                    If Not IsDBNull(sqlDR("uuid")) Then
                        tempUser.Uuid = sqlDR("uuid").ToString
                    Else
                        tempUser.Uuid = String.Empty
                    End If
                    ' Each row is added as soon as it is mapped. If a later row throws, the list
                    ' still holds the earlier rows and is returned after the message.
                    templist.Add(tempUser)
                Loop
            End If
        Catch ex As SqlClient.SqlException
            MsgBox("SQLException in GetUserList: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in GetUserList: " & ex.Message)
        Finally
            sqlCmd.Dispose()
            ' The reader is closed after the command is disposed but before the connection closes.
            ' It stays Nothing if ExecuteReader never ran.
            If sqlDR IsNot Nothing Then sqlDR.Close()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try

        Return templist
    End Function

    ''' <summary>
    ''' Always returns a User object. An unknown username or a failed query yields a freshly
    ''' constructed User with default fields. If the username occurs on several rows, each row
    ''' overwrites the fields, so the last row read wins.
    ''' </summary>
    Public Function GetUser(ByVal username As String) As User
        Dim tempUser As New User

        Dim sqlQuery As String = "SELECT * FROM account WHERE Username = @username"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlCmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        sqlCmd.Parameters.AddWithValue("@username", If(username, String.Empty))
        Dim sqlDR As SqlClient.SqlDataReader = Nothing

        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            sqlDR = sqlCmd.ExecuteReader
            If sqlDR IsNot Nothing AndAlso sqlDR.HasRows Then
                Do While sqlDR.Read = True
                    ' Assigned from the raw column value with implicit conversion to the Id
                    ' property's type, whereas GetUserList converts with ToString.
                    tempUser.Id = sqlDR("id")
                    tempUser.Username = sqlDR("username").ToString
                    tempUser.Password = sqlDR("pwd").ToString
                    tempUser.FirstName = sqlDR("firstname").ToString
                    tempUser.LastName = sqlDR("lastname").ToString
                    tempUser.FilePath = sqlDR("filepath").ToString

                    ' Unlike GetUserList, the IsDBNull checks here test the raw column value, so
                    ' each Else branch really runs for a NULL column.
                    If Not IsDBNull(sqlDR("isActive")) Then
                        tempUser.UserActive = CInt(sqlDR("isActive"))
                    Else
                        tempUser.UserActive = 0 'False
                    End If
                    If Not IsDBNull(sqlDR("lastActive")) Then
                        tempUser.LastActiv = sqlDR("lastActive").ToString
                    Else
                        tempUser.LastActiv = String.Empty
                    End If
                    If Not IsDBNull(sqlDR("abteilung")) Then
                        tempUser.Abteilung = sqlDR("abteilung").ToString
                    Else
                        tempUser.Abteilung = String.Empty
                    End If
                    If Not IsDBNull(sqlDR("farbe")) Then
                        tempUser.Farbe = sqlDR("farbe").ToString
                    Else
                        tempUser.Farbe = String.Empty
                    End If

                    If Not IsDBNull(sqlDR("cbxOverSaveVersion")) Then
                        tempUser.Setting_ckb_OverSaveVersion = IntToBoolean(CInt(sqlDR("cbxOverSaveVersion")))
                    Else
                        tempUser.Setting_ckb_OverSaveVersion = False
                    End If
                    If Not IsDBNull(sqlDR("cbxGlobalePostfachsuche")) Then
                        tempUser.Setting_ckb_GlobalePostfachsuche = IntToBoolean(
                            CInt(sqlDR("cbxGlobalePostfachsuche")))
                    Else
                        tempUser.Setting_ckb_GlobalePostfachsuche = False
                    End If
                    If Not IsDBNull(sqlDR("cbxGlobalePostfachsucheOpen")) Then
                        tempUser.Setting_ckb_GlobalePostfachsucheOpen = IntToBoolean(
                            CInt(sqlDR("cbxGlobalePostfachsucheOpen")))
                    Else
                        tempUser.Setting_ckb_GlobalePostfachsucheOpen = False
                    End If
                    If Not IsDBNull(sqlDR("bi")) Then
                        tempUser.BI = IntToBoolean(CInt(sqlDR("bi")))
                    Else
                        tempUser.BI = False
                    End If

                    If Not IsDBNull(sqlDR("uuid")) Then
                        tempUser.Uuid = sqlDR("uuid").ToString
                    Else
                        tempUser.Uuid = String.Empty
                    End If
                Loop
            End If
        Catch ex As SqlClient.SqlException
            ' A connection failure surfaces as a SqlException when Open runs, which is why this
            ' message points to the network.
            MsgBox(
                "Die Verbindung zum PostStream-Server konnte nicht hergestellt werden. Überprüfen Sie Ihr Netzwerk!" &
                vbNewLine + vbNewLine + "SQLException in GetUser: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in GetUser: " & ex.Message)
        Finally
            sqlCmd.Dispose()
            If sqlDR IsNot Nothing Then sqlDR.Close()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try

        ' Callers cannot tell "not found" from an error except by checking the returned fields,
        ' for example an empty Username.
        Return tempUser
    End Function
    ''' <summary>
    ''' Same mapping as GetUser, but looked up by numeric id. An id with no row returns a default
    ''' User.
    ''' </summary>
    Public Function GetUserFromID(ByVal id As Integer) As User
        Dim tempUser As New User

        ' id is an Integer, so only its digits are appended. For example, 7 gives "SELECT * FROM
        ' account WHERE ID = 7".
        Dim sqlQuery As String = "SELECT * FROM account WHERE ID = " & id

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlCmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        Dim sqlDR As SqlClient.SqlDataReader = Nothing

        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            sqlDR = sqlCmd.ExecuteReader
            If sqlDR IsNot Nothing AndAlso sqlDR.HasRows Then
                Do While sqlDR.Read = True
                    tempUser.Id = sqlDR("id")
                    tempUser.Username = sqlDR("username").ToString
                    tempUser.Password = sqlDR("pwd").ToString
                    tempUser.FirstName = sqlDR("firstname").ToString
                    tempUser.LastName = sqlDR("lastname").ToString
                    tempUser.FilePath = sqlDR("filepath").ToString

                    If Not IsDBNull(sqlDR("isActive")) Then
                        tempUser.UserActive = CInt(sqlDR("isActive"))
                    Else
                        tempUser.UserActive = 0 'False
                    End If
                    If Not IsDBNull(sqlDR("lastActive")) Then
                        tempUser.LastActiv = sqlDR("lastActive").ToString
                    Else
                        tempUser.LastActiv = String.Empty
                    End If
                    If Not IsDBNull(sqlDR("abteilung")) Then
                        tempUser.Abteilung = sqlDR("abteilung").ToString
                    Else
                        tempUser.Abteilung = String.Empty
                    End If
                    If Not IsDBNull(sqlDR("farbe")) Then
                        tempUser.Farbe = sqlDR("farbe").ToString
                    Else
                        tempUser.Farbe = String.Empty
                    End If

                    If Not IsDBNull(sqlDR("cbxOverSaveVersion")) Then
                        tempUser.Setting_ckb_OverSaveVersion = IntToBoolean(CInt(sqlDR("cbxOverSaveVersion")))
                    Else
                        tempUser.Setting_ckb_OverSaveVersion = False
                    End If
                    If Not IsDBNull(sqlDR("cbxGlobalePostfachsuche")) Then
                        tempUser.Setting_ckb_GlobalePostfachsuche = IntToBoolean(
                            CInt(sqlDR("cbxGlobalePostfachsuche")))
                    Else
                        tempUser.Setting_ckb_GlobalePostfachsuche = False
                    End If
                    If Not IsDBNull(sqlDR("cbxGlobalePostfachsucheOpen")) Then
                        tempUser.Setting_ckb_GlobalePostfachsucheOpen = IntToBoolean(
                            CInt(sqlDR("cbxGlobalePostfachsucheOpen")))
                    Else
                        tempUser.Setting_ckb_GlobalePostfachsucheOpen = False
                    End If
                    If Not IsDBNull(sqlDR("bi")) Then
                        tempUser.BI = IntToBoolean(CInt(sqlDR("bi")))
                    Else
                        tempUser.BI = False
                    End If

                    If Not IsDBNull(sqlDR("uuid")) Then
                        tempUser.Uuid = sqlDR("uuid").ToString
                    Else
                        tempUser.Uuid = String.Empty
                    End If
                Loop
            End If
        Catch ex As SQLiteException
            ' The command is a SqlClient command, so a SqlException raised here is not a
            ' SQLiteException. It is handled by the general Catch below and shows the "Fehler in
            ' GetUser" text instead.
            MsgBox(
                "Die Verbindung zum PostStream-Server konnte nicht hergestellt werden. Überprüfen Sie Ihr Netzwerk!" &
                vbNewLine + vbNewLine + "SQLException in GetUser: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in GetUser: " & ex.Message)
        Finally
            sqlCmd.Dispose()
            If sqlDR IsNot Nothing Then sqlDR.Close()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try

        Return tempUser
    End Function

    ''' <summary>
    ''' Reads isActive for one username. An unknown name makes ExecuteScalar return Nothing, which
    ''' CInt turns into 0 before IntToBoolean. A NULL isActive makes CInt throw, so the message
    ''' shows and False is returned.
    ''' </summary>
    Public Function GetUserActiv(ByVal name As String) As Boolean

        Dim sqlQuery As String = "SELECT isActive FROM account WHERE Username = @name"

        Dim sqlConnection1 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmdIsActiv As New SqlClient.SqlCommand(sqlQuery, sqlConnection1)
        cmdIsActiv.Parameters.AddWithValue("@name", If(name, String.Empty))
        Dim check As Boolean = False

        Try
            If Not sqlConnection1.State = ConnectionState.Open Then sqlConnection1.Open()
            check = IntToBoolean(CInt(cmdIsActiv.ExecuteScalar))

        Catch ex As SqlClient.SqlException
            MsgBox("SQLException in GetUserActiv: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in GetUserActiv: " & ex.Message)
        Finally
            cmdIsActiv.Dispose()
            If Not sqlConnection1.State = ConnectionState.Closed Then
                sqlConnection1.Close()
                sqlConnection1.Dispose()
            End If
        End Try

        Return check
    End Function
    ''' <summary>
    ''' Marks a user active or inactive and stamps lastActive in the same statement. An unknown name
    ''' updates no row and shows no message.
    ''' </summary>
    Public Sub SetUserActiv(ByVal name As String, ByVal isActiv As Boolean)
        ' The flag is converted by BooleanToInt and placed directly into the statement text. The
        ' name and timestamp are bound as parameters.
        Dim sqlQuery As String = "UPDATE account SET isActive = " & BooleanToInt(isActiv) & ", lastActive = @lastActive " &
                                 "WHERE Username = @name"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        ' The timestamp is stored as text produced by CStr, so its format follows the current
        ' culture. GetUser returns it as that same text in LastActiv.
        cmd.Parameters.AddWithValue("@lastActive", CStr(Date.Now))
        cmd.Parameters.AddWithValue("@name", If(name, String.Empty))
        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            MsgBox("SQLException In SetUserActiv: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in SetUserActiv: " & ex.Message)
        Finally
            cmd.Dispose()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A preset is the set of Presets_Infoschreiben rows that share a preset_name, one row per
    ''' user. There is no duplicate check, so adding the same user to the same preset twice stores
    ''' two rows, and GetInfoUsersOfPreset then lists that username twice.
    ''' </summary>
    Public Sub AddInfoPreset(ByVal id_user As Integer, ByVal preset_name As String)

        ' id_user is an Integer and is appended as digits. preset_name is bound as a parameter.
        Dim sqlQuery As String = "INSERT INTO Presets_Infoschreiben (id_user, preset_name) VALUES (" & id_user &
                                 ", @preset_name)"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        cmd.Parameters.AddWithValue("@preset_name", If(preset_name, String.Empty))
        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            MsgBox("SQLException in AddInfoPreset: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in AddInfoPreset: " & ex.Message)
        Finally
            cmd.Dispose()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns each preset name once, because DISTINCT collapses the per-user rows. No ORDER BY is
    ''' given, so the list order is whatever the server returns.
    ''' </summary>
    Public Function GetInfoPresets() As List(Of String)
        Dim templist As New List(Of String)

        Dim sqlQuery As String = "SELECT DISTINCT(preset_name) FROM Presets_Infoschreiben"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlCmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        Dim sqlDR As SqlClient.SqlDataReader = Nothing

        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            sqlDR = sqlCmd.ExecuteReader
            If sqlDR IsNot Nothing AndAlso sqlDR.HasRows Then
                Do While sqlDR.Read = True
                    templist.Add(sqlDR("preset_name").ToString)
                Loop
            End If
        Catch ex As SqlClient.SqlException
            MsgBox("SQLException in GetInfoPresets: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in GetInfoPresets: " & ex.Message)
        Finally
            sqlCmd.Dispose()
            If sqlDR IsNot Nothing Then sqlDR.Close()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try

        Return templist
    End Function
    ''' <summary>
    ''' Lists the usernames in one preset. The inner join drops preset rows whose id_user no longer
    ''' matches an account, for example after DelUser, which leaves these rows in place.
    ''' </summary>
    Public Function GetInfoUsersOfPreset(ByVal preset_name As String) As List(Of String)
        Dim templist As New List(Of String)

        Dim sqlQuery As String = "SELECT Username FROM account
                                    INNER JOIN Presets_Infoschreiben ON Presets_Infoschreiben.id_user = account.Id
                                    WHERE Presets_Infoschreiben.preset_name = @preset_name"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlCmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        sqlCmd.Parameters.AddWithValue("@preset_name", If(preset_name, String.Empty))
        Dim sqlDR As SqlClient.SqlDataReader = Nothing

        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            sqlDR = sqlCmd.ExecuteReader
            If sqlDR IsNot Nothing AndAlso sqlDR.HasRows Then
                Do While sqlDR.Read = True
                    ' One entry per matching preset row, so duplicates added through AddInfoPreset
                    ' appear more than once.
                    templist.Add(sqlDR("Username").ToString)
                Loop
            End If
        Catch ex As SqlClient.SqlException
            MsgBox("SQLiteException in GetInfoPresets: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in GetInfoPresets: " & ex.Message)
        Finally
            sqlCmd.Dispose()
            If sqlDR IsNot Nothing Then sqlDR.Close()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try

        Return templist
    End Function
    ''' <summary>
    ''' Deletes every row with this name, which removes the whole preset for all users at once.
    ''' </summary>
    Public Sub DelInfoPreset(ByVal preset_name As String)
        Dim sqlQuery As String = "DELETE FROM Presets_Infoschreiben WHERE preset_name = @preset_name"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim cmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        cmd.Parameters.AddWithValue("@preset_name", If(preset_name, String.Empty))
        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            MsgBox("SQLException in AddInfoPreset: " & ex.Message)
        Catch ex As Exception
            MsgBox("Fehler in AddInfoPreset: " & ex.Message)
        Finally
            cmd.Dispose()
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
                sqlConnection2.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored grid sort order from the SQLite Accounts table. Every exception is
    ''' swallowed, so a failure returns an empty string. An id with no row makes CStr(Nothing)
    ''' return Nothing rather than an empty string.
    ''' </summary>
    Public Function GetSortOrderFromUserid(ByVal id As Integer) As String
        Dim sortOrder As String = String.Empty
        Dim sqlQuery As String = "SELECT PostfachDGVSortorder FROM Accounts WHERE Id = @id"

        Try
            ' Using disposes the connection and command even when an exception skips the explicit
            ' Close below.
            Using sqliteConnection As New SQLiteConnection(conStr)
                sqliteConnection.Open()

                Using sqliteCmd As New SQLiteCommand(sqlQuery, sqliteConnection)
                    sqliteCmd.Parameters.AddWithValue("@id", id)
                    sortOrder = CStr(sqliteCmd.ExecuteScalar)
                End Using

                sqliteConnection.Close()
            End Using
        Catch ex As Exception

        End Try

        Return sortOrder
    End Function

    ''' <summary>
    ''' Writes the sort order for one id in the SQLite Accounts table. Errors are swallowed and the
    ''' affected-row count is ignored, so a failed write or an unknown id leaves no trace for the
    ''' caller.
    ''' </summary>
    Public Sub UpdateDGVSortorderByUserId(ByVal id As Integer, ByVal sortorder As String)
        Dim sqlQuery As String = "UPDATE Accounts SET PostfachDGVSortorder = @sortorder WHERE Id = @id"

        Try
            Using sqliteConnection As New SQLiteConnection(conStr)
                sqliteConnection.Open()

                Using sqliteCmd As New SQLiteCommand(sqlQuery, sqliteConnection)
                    sqliteCmd.Parameters.AddWithValue("@id", id)
                    sqliteCmd.Parameters.AddWithValue("@sortorder", sortorder)
                    sqliteCmd.ExecuteNonQuery()
                End Using

                sqliteConnection.Close()
            End Using
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Looks up a file path with one value matched against both username and uuid, so a caller may
    ''' pass either. If several rows match, ExecuteScalar returns the first column of whichever row
    ''' comes first.
    ''' </summary>
    Public Function GetUserFilePathByUsernameV4(ByVal username As String) As String
        Dim filePath As String = String.Empty
        Dim sqlQuery As String = "Select filepath from account where username = @username or uuid = @username"

        Dim sqlConnection2 As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlCmd As New SqlClient.SqlCommand(sqlQuery, sqlConnection2)
        sqlCmd.Parameters.AddWithValue("@username", If(username, String.Empty))

        Try
            If Not sqlConnection2.State = ConnectionState.Open Then sqlConnection2.Open()
            ' No matching row gives CStr(Nothing), which is Nothing. A NULL filepath makes CStr
            ' throw, and that exception reaches the caller because only SqlException is caught
            ' here.
            filePath = CStr(sqlCmd.ExecuteScalar)
        Catch ex As SqlClient.SqlException
            ' Rethrows the SqlException to the caller with its original stack, after Finally has
            ' run.
            Throw
        Finally
            sqlCmd.Dispose()
            ' Here the connection is only closed, not disposed.
            If Not sqlConnection2.State = ConnectionState.Closed Then
                sqlConnection2.Close()
            End If
        End Try

        Return filePath
    End Function
    ''' <summary>
    ''' Returns the username for a uuid, or an empty string when there is no match or an error
    ''' occurs.
    ''' </summary>
    Public Function GetUsernameByUuid(ByVal uuid As String) As String

        ' In VB string comparison Nothing equals String.Empty, so a Nothing uuid also returns here
        ' without touching the database.
        If uuid = String.Empty Then Return String.Empty

        Dim connection As New SqlClient.SqlConnection(mssqlConStr)
        Dim sqlQuery = "select username from account where uuid = @uuid"
        Dim sqlCmd = New SqlClient.SqlCommand(sqlQuery, connection)
        sqlCmd.Parameters.AddWithValue("@uuid", uuid)

        Dim result As String = ""

        Try
            connection.Open()
            ' ExecuteScalar is called twice, once to test and once to read, which means two round
            ' trips. A NULL username comes back as DBNull, which is not Nothing, and its ToString
            ' yields an empty string.
            If sqlCmd.ExecuteScalar IsNot Nothing Then
                result = sqlCmd.ExecuteScalar.ToString
            Else
                result = ""
            End If

        Catch ex As Exception
            ' The whole exception, including its stack trace, is formatted into the message.
            MsgBox(String.Format("Fehler in Mod_Accounts.GetUsernameByUuid Fehler: {0}", ex))
        Finally
            sqlCmd.Dispose()
            ' Closed and disposed only when still open. If Open failed, the connection is left
            ' undisposed.
            If connection.State = ConnectionState.Open Then
                connection.Close()
                connection.Dispose()
            End If
        End Try

        Return result

    End Function
    ''' <summary>
    ''' SQLite variant of the file-path lookup. It reads FilePath from the Accounts table by
    ''' username only. No row gives Nothing, and a SQLiteException is rethrown to the caller after
    ''' Finally closes the connection.
    ''' </summary>
    Public Function GetUserFilePathByUsernameV3(ByVal username As String) As String
        Dim filePath As String = ""
        Dim sqlQuery As String = "Select FilePath from Accounts where username = @username"

        Dim sqliteConnection As New SQLiteConnection(conStr)
        Dim sqliteCmd As New SQLiteCommand(sqlQuery, sqliteConnection)
        sqliteCmd.Parameters.AddWithValue("@username", If(username, String.Empty))
        Try
            If sqliteConnection.State <> ConnectionState.Open Then sqliteConnection.Open()
            filePath = CStr(sqliteCmd.ExecuteScalar)
        Catch ex As SQLiteException
            Throw
        Finally
            sqliteCmd.Dispose()
            If sqliteConnection.State <> ConnectionState.Closed Then sqliteConnection.Close()
        End Try

        Return filePath
    End Function
End Module
End Namespace
