Imports System.Data.SQLite
Imports System.Drawing.Text
Imports System.IO

Namespace Repositories
''' <summary>
''' Reads and updates the Settings table in the local SQLite database. Each member does nothing, or
''' returns an empty string, when the file at BasicConfigJson.DbPathSQLite is missing or DBConStr is
''' not filled in. Errors go to a message box and are never thrown.
''' </summary>
Public Module SettingRepository


    ''' <summary>
    ''' check if connectionstring ist filled in
    ''' postdbundfilepath.json[DBConStr]
    ''' </summary>
    ''' <returns>boolean </returns>
    ''' <remarks>true if connectionstring is filled in; false if connectionstring isn't filled in</remarks>
    Private Function CheckConnectionString() As Boolean

        ' In Visual Basic a string compared with Nothing is also equal when it is empty, so
        ' Nothing and "" both count as not filled in.
        If DBConStr = Nothing Or DBConStr = String.Empty Then
            Return False
        End If
        Return True
    End Function
    Private DBConstr_Settings As String
    ''' <summary>
    ''' updates an existing entry in the Settings table
    ''' </summary>
    ''' <param name="id">the Id of the entry in the Settings table</param>
    ''' <param name="name">the new name of the entry in the Settings table</param>
    ''' <param name="value">the new value of the entry in the Settings table</param>
    Public Sub UpdSetting(id As Integer, name As String, value As String)

        ' The existence check uses BasicConfigJson.DbPathSQLite, while the connection is opened
        ' from DBConStr.
        If File.Exists(BasicConfigJson.DbPathSQLite) Then
            If Not CheckConnectionString() Then Exit Sub


            ' Name is only used to match the row and is never changed. Only Value is written, and
            ' only where both Id and Name match.
            Dim sqlUpdateSetting As String = "UPDATE Settings SET Value = @Value WHERE Id = @Id AND Name = @Name"

            Dim sqlCon As New SQLiteConnection(DBConStr)
            Dim sqlCmd As New SQLiteCommand(sqlUpdateSetting, sqlCon)
            Try
                sqlCmd.Parameters.AddWithValue("@Id", id)
                sqlCmd.Parameters.AddWithValue("@Name", name)
                sqlCmd.Parameters.AddWithValue("@Value", value)
                sqlCon.Open()
                ' The affected row count is ignored, so an id and name pair that matches no row
                ' gives no feedback.
                sqlCmd.ExecuteNonQuery()
            Catch ex As SQLiteException
                ' The error is shown and swallowed, so the caller cannot tell a failed update from
                ' a successful one.
                MsgBox("SQLiteException in SettingRepository.UpdSetting: " & ex.Message)
            Catch ex As Exception
                MsgBox("Exception in SettingRepository.UpdSetting: " & ex.Message)
            Finally
                sqlCmd.Dispose()
                sqlCon.Close()
                sqlCon.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' get the Value in the Settings table with the given settingName
    ''' </summary>
    ''' <param name="settingName">the Name of the entry in the Settings table</param>
    ''' <returns>value [string] of the entry in the specified Settings table row; if not exist -> empty string</returns>
    Public Function GetSettingValuebyName(settingName As String) As String
        ' Starts empty so that a NULL column or a caught error both return an empty string.
        Dim value As String = String.Empty

        If File.Exists(BasicConfigJson.DbPathSQLite) Then
            If Not CheckConnectionString() Then Return String.Empty

            ' If several rows share this Name, ExecuteScalar returns the first column of the first
            ' row only.
            Dim sqlViewSetting As String = "SELECT Value FROM Settings WHERE Name = @Name"
            Dim result As Object
            Dim sqlCon As New SQLiteConnection(DBConStr)
            Dim sqlCmd As New SQLiteCommand(sqlViewSetting, sqlCon)

            Try
                sqlCon.Open()
                sqlCmd.Parameters.AddWithValue("@Name", settingName)
                result = sqlCmd.ExecuteScalar()
                If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                    value = result.ToString
                End If
            Catch ex As SQLiteException
                MsgBox("SQLiteException in SettingRepository.GetSettingValuebyName: " & ex.Message)
                ' The Finally block still runs before this Return, so the connection is always
                ' closed.
                Return value
            Catch ex As Exception
                MsgBox("Exception in SettingRepository.GetSettingValuebyName: " & ex.Message)
                Return value
            Finally
                sqlCmd.Dispose()
                sqlCon.Close()
                sqlCon.Dispose()
            End Try
        End If
        Return value

    End Function


    ''' <summary>
    ''' get the Beschreibung in the Settings table with the given settingName
    ''' </summary>
    ''' <param name="settingName">the Name of the entry in the Settings table</param>
    ''' <returns>value [string] of the entry in the specified Settings table row; if not exist -> empty string</returns>
    Public Function GetSettingBeschreibungbyName(settingName As String) As String
        Dim value As String = String.Empty

        If File.Exists(BasicConfigJson.DbPathSQLite) Then
            If Not CheckConnectionString() Then Return String.Empty

            ' Same lookup as GetSettingValuebyName, but it reads the Beschreibung column instead
            ' of Value.
            Dim sqlViewSetting As String = "SELECT Beschreibung FROM Settings WHERE Name = @Name"
            Dim result As Object
            Dim sqlCon As New SQLiteConnection(DBConStr)
            Dim sqlCmd As New SQLiteCommand(sqlViewSetting, sqlCon)

            Try
                sqlCon.Open()
                sqlCmd.Parameters.AddWithValue("@Name", settingName)
                result = sqlCmd.ExecuteScalar()
                If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                    value = result.ToString
                End If
            Catch ex As SQLiteException
                MsgBox("SQLiteException in SettingRepository.GetSettingBeschreibungbyName: " & ex.Message)
                Return value
            Catch ex As Exception
                MsgBox("Exception in SettingRepository.GetSettingBeschreibungbyName: " & ex.Message)
                Return value
            Finally
                sqlCmd.Dispose()
                sqlCon.Close()
                sqlCon.Dispose()
            End Try
        End If
        Return value

    End Function

End Module

End Namespace
