Imports PostStream_Core_API

''' <summary>
''' What a calling program does: load the library's embedded libraries, then ask where a document
''' is and who holds it. The library reads basicConfig.json beside this program.
''' </summary>
Module Program

    Function Main(args As String()) As Integer
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: PostStreamExample <document GUID>")
            Return 2
        End If
        InitAPI()
        Console.WriteLine("Dokument " & args(0))
        Console.WriteLine("  Datei:   " & GetDocByGuid(args(0)))
        Console.WriteLine("  Inhaber: " & GetUserByGUID(args(0)))
        Return 0
    End Function

End Module
