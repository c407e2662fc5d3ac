' Answers licence queries through one shared Scanner that lives as long as the module. A server
' request first validates an empty key and, only if that fails, tries the stored registration
' keys.
Namespace Licensing
Public Module LicenseInformation
    Private _licenseManager As New Scanner

    Public Function IsPostStreamLicensed_ClientRequest() As Boolean
        Return _licenseManager.ValidateKey_overClient()
    End Function

    Public Function IsPostStreamLicensed_ServerRequest() As Boolean
        Dim islizensed As Boolean = _licenseManager.ValidateKey("")

        If Not islizensed Then
            islizensed = CheckAllKeysAndGetResult()
        End If

        Return islizensed
    End Function

    Public Function GetHardwareFingerprint() As String
        Return _licenseManager.GetHardwareFingerprint()
    End Function

    ''' <summary>
    ''' Any stops at the first key that validates; an empty oListRegKeys gives False.
    ''' </summary>
    Private Function CheckAllKeysAndGetResult() As Boolean
        If _licenseManager.oListRegKeys.Any(Function(key As Models.RegisterKeys) _licenseManager.ValidateKey(key.RegisterKey)) Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
End Namespace
