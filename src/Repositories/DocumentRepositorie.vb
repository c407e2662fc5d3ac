' Reads document records from the Documents SQL Server database using the connection string held
' in conStr. Each function opens its own connection, runs one parameterized query by GUID, and
' closes the reader, command and connection in Finally. A SqlException is rethrown unchanged, and
' a null GUID is sent as an empty string.
Imports System.Data.SqlClient
Imports PostStream_Core_API.Models
Imports System.Reflection

Namespace Repositories
Friend Module DocumentRepositorie
    ''' <summary>
    ''' Set when the module is first used, so GetDBConStr runs once and every later call reuses the
    ''' same string.
    ''' </summary>
    Dim conStr As String = GetDBConStr("Documents")

    Public Function GetDocInHist(_guid As String) As Global.PostStream_Core_API.Models.Historie
        Dim ret As Global.PostStream_Core_API.Models.Historie = Nothing

        Dim sqlstr As String = "SELECT filename, user_aktuell, VW_GUID FROM [Documents].[dbo].[historie] where VW_GUID = @guid and state_ not like 'gelöscht'"
        Dim sqlCon As New SqlConnection(conStr)
        Dim cmd As New SqlCommand(sqlstr, sqlCon)
        cmd.Parameters.AddWithValue("@guid", If(_guid, String.Empty))
        Dim sqlDR As SqlDataReader = Nothing
        Try
            If sqlCon.State <> ConnectionState.Open Then
                sqlCon.Open()
            End If
            sqlDR = cmd.ExecuteReader()
            If sqlDR.HasRows Then
                ret = New Historie()
                ' Each row overwrites the previous values and the query has no ORDER BY, so with
                ' several matching rows the one read last wins; with no rows, Nothing is returned.
                While sqlDR.Read
                    ret.Filename = sqlDR.Item("filename").ToString
                    ret.User_aktuell = sqlDR.Item("user_aktuell").ToString
                    ret.guid = sqlDR.Item("VW_GUID").ToString
                End While
            End If
        Catch ex As SqlException
            Throw
        Finally
            If sqlDR IsNot Nothing Then
                sqlDR.Close()
            End If
            cmd.Dispose()
            If sqlCon.State <> ConnectionState.Closed Then
                sqlCon.Close()
            End If
        End Try

        Return ret
    End Function

    Public Function GetDocInArchiv(_guid As String) As String
        ' Returned as "" when no row matches.
        Dim ret As String = ""

        ' CONCAT joins filename and extension into one value, and ORDER BY id DESC makes the row
        ' with the highest id the first one read.
        Dim sqlstr As String = "SELECT id, CONCAT(filename, extension) as filename, version, VW_GUID FROM [Documents].[dbo].[document] where VW_GUID = @guid and version not like 'GoBD konformes Original' order by id desc"
        Dim sqlCon As New SqlConnection(conStr)
        Dim cmd As New SqlCommand(sqlstr, sqlCon)
        cmd.Parameters.AddWithValue("@guid", If(_guid, String.Empty))
        Dim sqlDR As SqlDataReader = Nothing
        Try
            If sqlCon.State <> ConnectionState.Open Then
                sqlCon.Open()
            End If
            sqlDR = cmd.ExecuteReader()
            If sqlDR.HasRows Then
                While sqlDR.Read
                    ret = sqlDR.Item("filename").ToString
                    If ret IsNot String.Empty Then
                        Exit While
                    End If
                End While
            End If
        Catch ex As SqlException
            Throw
        Finally
            cmd.Dispose()
            If sqlDR IsNot Nothing Then
                sqlDR.Close()
            End If
            If sqlCon.State <> ConnectionState.Closed Then
                sqlCon.Close()
            End If
        End Try

        Return ret
    End Function

End Module
End Namespace
