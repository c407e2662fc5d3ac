Imports PostStream_Core_API
Imports PostStream_Core_API.JsonFunctions.[Module]
Imports PostStream_Core_API.JsonFunctions.Models
Imports PostStream_Core_API.Licensing

''' <summary>No valid key is made: only refusals and the code's own "Demo" path run.</summary>
Public Class LicenceTests

    ''' <summary>
    ''' Nineteen characters long, but every check in these tests is expected to refuse it; the
    ''' three-character "ABC" is the short counterpart.
    ''' </summary>
    Private Const WrongKey As String = "ABCDEFGHIJKLMNOPQRS"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor resets shared state each
    ''' time: Prepare writes the installation on its first run only, InitConfig runs after it, and
    ''' the cached regKey and the version flag are reset.
    ''' </summary>
    Public Sub New()
        Prepare()
        InitConfig()
        ' Clearing regKey keeps a key read in an earlier test out of this one.
        regKey = Nothing
        ' Professional is the starting point, so the asserts can tell a refused key, which leaves
        ' the flag alone, from "Demo", which lowers it.
        SW_Info.VersionsFlag = SW_Info.VersionEnum.Professional
    End Sub

    ''' <summary>
    ''' Replaces the key store: any old file is always deleted, and a call with no entries writes
    ''' nothing, so the store is then absent.
    ''' </summary>
    Private Shared Sub StoreKeys(ParamArray entries As Key())
        If File.Exists(pathRegKeyJson) Then File.Delete(pathRegKeyJson)
        If entries.Length > 0 Then WriteJsonRegKey(New RegKeys With {.k = entries.ToList()})
    End Sub

    <Fact>
    Public Sub ValidateKey_RefusesWrongKeysAndAcceptsDemo()
        Dim scanner As New Scanner
        ' The fingerprint is expected as twelve uppercase hex digits, the same form as the
        ' "000000000001" used below for a machine that is not this one.
        Assert.Matches("^[0-9A-F]{12}$", scanner.GetHardwareFingerprint())

        ' A wrong key of nineteen characters and a three-character key are both refused, and
        ' neither refusal changes the version flag.
        Assert.False(scanner.ValidateKey(WrongKey))
        Assert.False(scanner.ValidateKey("ABC"))
        Assert.Equal(SW_Info.VersionEnum.Professional, SW_Info.VersionsFlag)

        ' "Demo" is accepted, lowers the version to Demo and sets anzClients to the demo client
        ' limit.
        Assert.True(scanner.ValidateKey("Demo"))
        Assert.Equal(SW_Info.VersionEnum.Demo, SW_Info.VersionsFlag)
        Assert.Equal(SW_Info.demoClientLimit, scanner.anzClients)

        ' FirstKeyInsert answers the nineteen-character key with False, but the three-character
        ' key ends in ArgumentOutOfRangeException, so the two lengths take different paths.
        Assert.False(scanner.FirstKeyInsert(WrongKey))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() scanner.FirstKeyInsert("ABC"))
    End Sub

    <Fact>
    Public Sub StoredKeys_AreReadForThisMachine()
        Dim scanner As New Scanner
        Dim own = scanner.GetHardwareFingerprint()

        ' A stored "Demo" key bound to another fingerprint counts for nothing here: the client
        ' check, ValidateKey and the server licence request all refuse it.
        StoreKeys(New Key With {.Fingerprint = "000000000001", .RegKey = "Demo"})
        Assert.False(scanner.ValidateKey_overClient())
        Assert.False(scanner.ValidateKey())
        Assert.False(LicenseInformation.IsPostStreamLicensed_ServerRequest())

        ' With this machine's fingerprint but a wrong key, the entry is found and still refused.
        StoreKeys(New Key With {.Fingerprint = own, .RegKey = WrongKey})
        Assert.False(scanner.ValidateKey_overClient())
        Assert.False(LicenseInformation.IsPostStreamLicensed_ClientRequest())

        ' The matching fingerprint together with "Demo" passes all four checks, and
        ' LicenseInformation reports the same fingerprint as Scanner.
        StoreKeys(New Key With {.Fingerprint = own, .RegKey = "Demo"})
        Assert.True(scanner.ValidateKey_overClient())
        Assert.True(scanner.ValidateKey())
        Assert.True(LicenseInformation.IsPostStreamLicensed_ClientRequest())
        Assert.True(LicenseInformation.IsPostStreamLicensed_ServerRequest())
        Assert.Equal(own, LicenseInformation.GetHardwareFingerprint())
    End Sub

    <Fact>
    Public Sub GetVersion_DemoUnlessAKeyOfNineteenCharacters()
        Dim scanner As New Scanner
        ' "kurz" is four characters and bound to another fingerprint; the server-side Get_Version
        ' leaves Professional unchanged, while the client-side call falls back to Demo.
        StoreKeys(New Key With {.Fingerprint = "000000000001", .RegKey = "kurz"})
        scanner.Get_Version()
        Assert.Equal(SW_Info.VersionEnum.Professional, SW_Info.VersionsFlag)
        scanner.Get_Version(isFromClient:=True)
        Assert.Equal(SW_Info.VersionEnum.Demo, SW_Info.VersionsFlag)

        ' Reset first, so the next assert shows that the stored "Demo" key for this machine is
        ' what sets Demo.
        SW_Info.VersionsFlag = SW_Info.VersionEnum.Professional
        StoreKeys(New Key With {.Fingerprint = scanner.GetHardwareFingerprint(), .RegKey = "Demo"})
        scanner.Get_Version()
        Assert.Equal(SW_Info.VersionEnum.Demo, SW_Info.VersionsFlag)
    End Sub

    <Fact>
    Public Sub KeyStore_SaveAddListAndDelete()
        ' With no store file, the key list is empty and deleting an absent key returns False.
        StoreKeys()
        Dim scanner As New Scanner
        Assert.Empty(scanner.GetRegisterKeysKeys())
        Assert.False(scanner.DelRegisterKey("Demo"))

        ' SaveKey writes its entry with an empty fingerprint; AddRegisterKey stamps this machine's
        ' fingerprint and appends even a duplicate, keeping insertion order.
        scanner.SaveKey("erster")
        Assert.Equal("", ReadRegKey().k.Single().Fingerprint)
        Dim own = scanner.GetHardwareFingerprint()
        Assert.True(scanner.AddRegisterKey("zweiter"))
        Assert.True(scanner.AddRegisterKey("erster"))
        Assert.Equal({"erster", "zweiter", "erster"}, scanner.GetRegisterKeysKeys())
        Assert.Equal(own, ReadRegKey().k(1).Fingerprint)

        ' Every entry with that key is removed, as both "erster" entries disappear.
        Assert.True(scanner.DelRegisterKey("erster"))
        Assert.Equal({"zweiter"}, scanner.GetRegisterKeysKeys())

        ' After GetHardwareFingerprint has run, SaveKey replaces the whole list with one entry
        ' carrying this machine's fingerprint, unlike the empty one from the first save.
        scanner.SaveKey("neu")
        Assert.Equal({"neu"}, scanner.GetRegisterKeysKeys())
        Assert.Equal(own, ReadRegKey().k.Single().Fingerprint)
    End Sub

End Class
