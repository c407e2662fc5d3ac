Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

'''<summary>
''' Usage:
'''    Put this code somewhere during initialization: 
'''        EmbeddedAssembly.Load("MyProgram.DLL", "MyProgram.dll")
'''        EmbeddedAssembly.Load("MyProgram.Extras.DLL", "MyProgram.Extras.dll")
''' 
'''    Then hand back EmbeddedAssembly.Get(args.Name) from a handler of the
'''    AppDomain.AssemblyResolve event.
'''        
'''        Since the CLR has already determined that it can't bind the assembly,
'''        you have to load it and hand it back. To load the assembly from a byte
'''        array that is embedded in the EXE, you have to call the Assembly.Load
'''        method. 
''' </summary>
Public Class EmbeddedAssembly

#Region "Load"

    Shared dic As Dictionary(Of String, [Assembly])

    ''' <summary>
    ''' Loads an assembly from an embedded resource. If the assembly cannot
    ''' be loaded, and exception is thrown. 
    ''' </summary>
    ''' <param name="embeddedResource">The name of the embedded resource.</param>
    ''' <param name="fileName">The name of the file to load if the assembly cannot be
    ''' loaded directly from the EXE</param>
    Public Shared Sub Load(ByVal embeddedResource As String, ByVal fileName As String)

        If dic Is Nothing Then
            dic = New Dictionary(Of String, [Assembly])()
        End If

        ' The bytes to read into.
        Dim ba As Byte() = Nothing
        Dim asm As [Assembly] = Nothing

        Using stm As Stream = [Assembly].GetExecutingAssembly().GetManifestResourceStream(embeddedResource)

            '' Either the file wasn't found or we don't have permission to read it.
            If stm Is Nothing Then
                Throw New Exception(embeddedResource & " is not found in Embedded Resources.")
            End If

            '' Read the bytes from the stream
            ba = New Byte(CInt(stm.Length - 1)) {}
            stm.Read(ba, 0, CInt(stm.Length))

            ' If loading from the byte array throws, the bytes are written to a temp file and
            ' loaded from there instead.
            Try

                '' If the assembly is managed, try to load it
                asm = [Assembly].Load(ba)
                ' Add throws if an assembly with the same FullName is already stored, so each
                ' assembly must be loaded only once.
                dic.Add(asm.FullName, asm)
                Return
            Catch
                '' If this failed, we have to write the assembly to disk and load it
            End Try

        End Using

        Dim tempFileIsCurrent As Boolean = False
        Dim tempFileName As [String] = ""

        Using sha As New SHA1CryptoServiceProvider()

            '' Compare the embedded bytes with an existing temporary file
            Dim hash As String = BitConverter.ToString(sha.ComputeHash(ba)).Replace("-", [String].Empty)
            ' GetTempPath ends with a separator, so the cached file sits directly in the
            ' user's temp folder under fileName.
            tempFileName = Path.GetTempPath() + fileName

            If File.Exists(tempFileName) Then
                Dim bb As Byte() = File.ReadAllBytes(tempFileName)

                Dim hash2 As String = BitConverter.ToString(sha.ComputeHash(bb)).Replace("-", [String].Empty)

                If hash = hash2 Then
                    ' The cached temp file has the same SHA-1 as the embedded bytes, so the
                    ' existing file is reused and not rewritten.
                    tempFileIsCurrent = True
                Else
                    tempFileIsCurrent = False
                End If

            Else
                tempFileIsCurrent = False
            End If

        End Using

        If Not tempFileIsCurrent Then
            '' Write the temporary file to disk
            File.WriteAllBytes(tempFileName, ba)
        End If

        '' Load the assembly from disk
        asm = Assembly.LoadFile(tempFileName)
        dic.Add(asm.FullName, asm)

    End Sub
    ' Load

    Public Shared Function [Get](ByVal assemblyFullName As String) As [Assembly]
        ' Returning Nothing lets the AssemblyResolve handler report that it cannot supply the
        ' assembly.
        If dic Is Nothing OrElse dic.Count = 0 Then
            Return Nothing
        End If
        ' The key must match the requested full name exactly, including version, culture and
        ' public key token.
        If dic.ContainsKey(assemblyFullName) Then
            Return dic(assemblyFullName)
        End If
        Return Nothing
    End Function


#End Region


End Class
