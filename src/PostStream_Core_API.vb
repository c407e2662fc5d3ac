' Provides entry points that load embedded libraries and then look up documents and users by GUID.
' InitAPI must run before any code needs CryptSharp, Newtonsoft.Json or System.Data.SQLite. It
' attaches an AssemblyResolve handler and loads the three embedded copies, only on its first call
' because of isInitialized. GetDocByGuid asks Historie before Archiv, and GetUserByGUID reads the
' current user from the history entry according to the configured PsVersion.
Imports System.Reflection
Imports PostStream_Core_API.Models
Imports PostStream_Core_API.Repositories

Public Module PostStream_Core_API
    ''' <summary>
    ''' These are the resource names of the embedded assemblies, each passed to
    ''' EmbeddedAssembly.Load together with its plain file name.
    ''' </summary>
    Private cryptsharpdll As String = "PostStream_Core_API.CryptSharp.dll"
    Private newtonsoftjsondll As String = "PostStream_Core_API.Newtonsoft.Json.dll"
    Private sqlitedll As String = "PostStream_Core_API.System.Data.SQLite.dll"
    Private isInitialized As Boolean = False
    Public Sub InitAPI()
        If Not isInitialized Then
            ' The handler is attached before the loads, so resolve requests raised during or after
            ' loading go to EmbeddedAssembly.Get.
            AddHandler System.AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
            EmbeddedAssembly.Load(cryptsharpdll, "CryptSharp.dll")
            EmbeddedAssembly.Load(newtonsoftjsondll, "Newtonsoft.Json.dll")
            EmbeddedAssembly.Load(sqlitedll, "System.Data.SQLite.dll")
            isInitialized = True
        End If

    End Sub

    Public Function GetDocByGuid(_guid As String) As String
        Dim path As String = String.Empty
        Try
            path = SearchDocInHistorie(_guid)
            If path Is String.Empty Then
                path = SearchDocInArchiv(_guid)
            End If
        Catch ex As Exception
            Throw
        End Try
        Return path
    End Function

    Public Function GetUserByGUID(docGuid As String) As String
        Dim usr As String = String.Empty
        Dim hist As Historie = Nothing
        Try
            hist = DocumentRepositorie.GetDocInHist(docGuid)
            ' PsVersion V_3 returns the stored user as-is. PsVersion V_4 maps it to a username and
            ' falls back to the stored value when no name is found. Any other PsVersion, or no
            ' history entry, returns an empty string.
            If BasicConfigJson.PsVersion = SW_Info.PsVersion.V_3 Then
                If hist IsNot Nothing Then
                    usr = hist.User_aktuell
                Else
                    usr = String.Empty
                End If
            ElseIf BasicConfigJson.PsVersion = SW_Info.PsVersion.V_4 Then
                If hist IsNot Nothing Then
                    usr = LoginRepository.GetUsernameByUuid(hist.User_aktuell)
                    If usr = String.Empty Then
                        usr = hist.User_aktuell
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

        Return usr
    End Function

    ''' <summary>
    ''' Returns whatever EmbeddedAssembly.Get gives for the requested name, and the runtime treats a
    ''' returned Nothing as an assembly it cannot resolve.
    ''' </summary>
    Private Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As [Assembly]
        Return EmbeddedAssembly.Get(args.[Name])
    End Function
End Module
