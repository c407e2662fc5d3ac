''' <summary>
''' Checks that after InitAPI, EmbeddedAssembly.Get returns each of three libraries when asked for
''' the exact full name that the core assembly references, and that the returned assembly carries
''' that same full name.
''' </summary>
Public Class EmbeddedAssemblyTests

    <Fact>
    Public Sub InitAPI_LoadsTheThreeEmbeddedLibraries()
        PostStream_Core_API.PostStream_Core_API.InitAPI()

        For Each name In {"CryptSharp", "Newtonsoft.Json", "System.Data.SQLite"}
            Dim fullName = GetType(PostStream_Core_API.EmbeddedAssembly).Assembly.GetReferencedAssemblies().
                First(Function(a) a.Name = name).FullName
            Dim asm = PostStream_Core_API.EmbeddedAssembly.Get(fullName)
            Assert.NotNull(asm)
            Assert.Equal(fullName, asm.FullName)
        Next
    End Sub

End Class
