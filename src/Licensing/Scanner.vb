' Checks a 19-character registration key against this machine's network hardware and reports
' whether it unlocks the Professional edition and how many clients it allows. A validation call
' first decodes the key's first 15 characters into easyScanKeyArray, reads the MAC address into
' fingerprint and fingerprintArray, and decodes the fixed code into fixkeyArray. Key01 to Key15
' then mix key and fingerprint values into fixkeyArrayUser, and EqualKey compares that with
' fixkeyArray. Characters 15 to 18 carry the client count and its check digits, which
' CheckClientLimit verifies using checkOffset from EasyScanKeyDecoder. Stored keys are read and
' written as JSON through ReadRegKey and WriteJsonRegKey.
Imports System.Net.NetworkInformation
Imports PostStream_Core_API.Models
Imports PostStream_Core_API.JsonFunctions.Models
Imports PostStream_Core_API.JsonFunctions.[Module]

Namespace Licensing
Public Class Scanner

#Region "Variables"

    ''' <summary>
    ''' Last 12 characters of the chosen network address, set by GetHardwareFingerprint and read by
    ''' FingerprintDecoder, SaveKey and AddRegisterKey; it stays empty until GetHardwareFingerprint
    ''' has run.
    ''' </summary>
    Private fingerprint As String = ""
    Private fingerprint2 As String = ""
    ''' <summary>
    ''' One value per fingerprint character (12 entries), filled by FingerprintDecoder.
    ''' </summary>
    Private fingerprintArray(11) As Integer

    ''' <summary>
    ''' Reference code that FixKeyDecoder turns into fixkeyArray; its length must match the 15
    ''' entries of fixkeyArray.
    ''' </summary>
    Private fixkeyCode As String = "SAMPLEKEYCODEAA"
    Private fixkeyArray(14) As Integer

    ''' <summary>
    ''' Values computed by Key01 to Key15 from the entered key and the fingerprint, compared with
    ''' fixkeyArray by EqualKey.
    ''' </summary>
    Private fixkeyArrayUser(14) As Integer

    ''' <summary>
    ''' Decoded values of the first 15 key characters only; the last four characters are read
    ''' directly from easyScanKey by CheckClientLimit.
    ''' </summary>
    Private easyScanKeyArray(14) As Integer
    Private easyScanKey(18) As Char

    ''' <summary>
    ''' Decoded value of key character 6, added into the client-count check sum.
    ''' </summary>
    Private checkOffset As Integer

    ''' <summary>
    ''' Allowed client count; starts at 6 and is overwritten by CheckClientLimit or by the demo
    ''' limit during validation.
    ''' </summary>
    Public anzClients As Integer = 6
    Public oListRegKeys As New List(Of RegisterKeys)
    ''' <summary>
    ''' Position in the stored key list that FirstKeyInsert moves forward after each failed attempt;
    ''' -1 means no key has been accepted yet.
    ''' </summary>
    Private iRegKey As Integer = -1
    Private Property DBConStr_Settings As String = GlobalModule.GetDBConStr("Settings")

#End Region

#Region "Funktions"

    ''' <summary>
    ''' Picks the first network interface whose physical address is not empty, formats it as "name:
    ''' address" and keeps the last 12 characters, so the interface name is cut off. With no such
    ''' interface, indexing the empty list throws. The result is also stored in the fingerprint
    ''' field, which FingerprintDecoder needs.
    ''' </summary>
    Public Function GetHardwareFingerprint() As String
        Dim lfingerprint As New List(Of String)

        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            Dim sn As String = nic.GetPhysicalAddress().ToString()
            If (sn <> String.Empty) Then
                lfingerprint.Add(String.Format("{0}: {1}", nic.Name, sn))
            End If
        Next
        Dim test As String = lfingerprint.ToArray()(0).ToString.Trim

        ' For an address string such as "Ethernet: 001122AABBCC", this takes "001122AABBCC".
        fingerprint = test.Substring(test.Length - 12, 12)
        Return fingerprint
    End Function

    ''' <summary>
    ''' Tests a key that has just been entered without saving it. testKey must have at least 19
    ''' characters, or ElementAt throws. Unlike ValidateKey, this method does not change
    ''' SW_Info.VersionsFlag.
    ''' </summary>
    Public Function FirstKeyInsert(testKey As String) As Boolean
        Dim isValid As Boolean = False

        isValid = False

        For index = 0 To 18
            easyScanKey(index) = testKey.ElementAt(index)
        Next index

        EasyScanKeyDecoder()

        ' The local value is not used afterwards; the call matters because it also fills the
        ' fingerprint field before FingerprintDecoder runs.
        Dim fingerprint = GetHardwareFingerprint()

        ' Order matters: FingerprintDecoder reads the field set above, and the Key functions need
        ' all three decoded arrays.
        FingerprintDecoder()
        FixKeyDecoder()

        fixkeyArrayUser(0) = Key01()
        fixkeyArrayUser(1) = Key02()
        fixkeyArrayUser(2) = Key03()
        fixkeyArrayUser(3) = Key04()
        fixkeyArrayUser(4) = Key05()
        fixkeyArrayUser(5) = Key06()
        fixkeyArrayUser(6) = Key07()
        fixkeyArrayUser(7) = Key08()
        fixkeyArrayUser(8) = Key09()
        fixkeyArrayUser(9) = Key10()
        fixkeyArrayUser(10) = Key11()
        fixkeyArrayUser(11) = Key12()
        fixkeyArrayUser(12) = Key13()
        fixkeyArrayUser(13) = Key14()
        fixkeyArrayUser(14) = Key15()

        ' A matching key is accepted only if its client-count check in the last four characters
        ' also passes.
        If (EqualKey()) = True Then
            'result valid key
            isValid = CheckClientLimit()

            iRegKey = 0 ' valid key to iRegKey 0= first key in the list 

        Else
            'Invalid key
            isValid = False

            ' Moves iRegKey on after a failed key. For example, with 2 stored keys and iRegKey at
            ' -1, both conditions hold and iRegKey becomes 0.
            If (oListRegKeys.Count > 0 And oListRegKeys.Count >= iRegKey) Then iRegKey += 1

        End If

        Return isValid

    End Function

    ''' <summary>
    ''' Reads characters 15 and 16 as two decimal digits to form the client count, and characters 17
    ''' and 18 as a two-digit check number. The check must equal the absolute value of checkOffset
    ''' plus both count digits. Example: "b","c" gives anzClients 12; with checkOffset -5 the sum is
    ''' -5+1+2 = -2, so 2, and "a","c" gives check 02 = 2, which passes. anzClients is set even when
    ''' the check fails.
    ''' </summary>
    Private Function CheckClientLimit() As Boolean
        Dim returnVal As Boolean
        Dim anzClients1 As Integer = BuchstabeToZahl(easyScanKey(15))
        Dim anzClients2 As Integer = BuchstabeToZahl(easyScanKey(16))
        ' Joins the digits as text, so 1 and 2 become 12, not 3.
        anzClients = Convert.ToInt32(anzClients1.ToString & anzClients2.ToString)

        Dim AnzClientsCheck1 As Integer = BuchstabeToZahl(easyScanKey(17))
        Dim AnzClientsCheck2 As Integer = BuchstabeToZahl(easyScanKey(18))
        Dim nAnzClientsCheck As Integer = Convert.ToInt32(AnzClientsCheck1.ToString & AnzClientsCheck2.ToString)

        Dim nAnzClientsVerified = checkOffset + anzClients1 + anzClients2

        If nAnzClientsVerified < 0 Then nAnzClientsVerified = nAnzClientsVerified * -1

        If nAnzClientsVerified = nAnzClientsCheck Then
            returnVal = True
        Else
            returnVal = False
        End If
        Return returnVal
    End Function

    ''' <summary>
    ''' converts a letter into a number
    ''' </summary>
    ''' <param name="Value">Contains a letter from a-j</param>
    ''' <returns>a corresponding number from 0-9</returns>
    Private Function BuchstabeToZahl(Value As String) As Integer
        Dim result As Integer = 0

        If (Value) = "a" Then result = 0
        If (Value) = "b" Then result = 1
        If (Value) = "c" Then result = 2
        If (Value) = "d" Then result = 3
        If (Value) = "e" Then result = 4
        If (Value) = "f" Then result = 5
        If (Value) = "g" Then result = 6
        If (Value) = "h" Then result = 7
        If (Value) = "i" Then result = 8
        If (Value) = "j" Then result = 9

        Return result
    End Function

    ''' <summary>
    ''' Validates either the given key or, when sKey is empty, the stored key whose fingerprint
    ''' matches this machine. A 19-character key must pass both EqualKey and CheckClientLimit;
    ''' "Demo" sets the Demo edition with the demo client limit; any other value returns False.
    ''' </summary>
    Public Function ValidateKey(Optional sKey As String = "") As Boolean
        Dim isValid As Boolean = False

        ' The local value is used to match stored entries, and the call also sets the fingerprint
        ' field.
        Dim fingerprint = GetHardwareFingerprint()

        If sKey = "" Then
            ' This local list hides the class field of the same name; only the stored JSON entries
            ' are searched here.
            Dim oListRegKeys As RegKeys = ReadRegKey()
            If oListRegKeys IsNot Nothing Then
                If oListRegKeys.Exists Then
                    ' The first entry with a matching fingerprint wins. If none matches, regKey is
                    ' not assigned in this method and keeps whatever value it already held.
                    For Each oRegKey As Key In oListRegKeys.k
                        If oRegKey.Fingerprint = fingerprint Then
                            regKey = oRegKey.RegKey
                            Exit For
                        End If
                    Next
                End If
            End If

        Else
            regKey = sKey
        End If

        ' In Visual Basic an empty string compares equal to Nothing, so this test also skips an
        ' empty key.
        If regKey <> Nothing Then
            If regKey <> "" And regKey.Length = 19 Then
                'EasyScanKey-Logic-One Cycle

                For index = 0 To 18
                    easyScanKey(index) = regKey.ElementAt(index)
                Next index
                'Key Decoder

                EasyScanKeyDecoder()
                ' Called again so the fingerprint field is current right before decoding; the
                ' result is not used directly.
                GetHardwareFingerprint()
                FingerprintDecoder()
                FixKeyDecoder()

                fixkeyArrayUser(0) = Key01()
                fixkeyArrayUser(1) = Key02()
                fixkeyArrayUser(2) = Key03()
                fixkeyArrayUser(3) = Key04()
                fixkeyArrayUser(4) = Key05()
                fixkeyArrayUser(5) = Key06()
                fixkeyArrayUser(6) = Key07()
                fixkeyArrayUser(7) = Key08()
                fixkeyArrayUser(8) = Key09()
                fixkeyArrayUser(9) = Key10()
                fixkeyArrayUser(10) = Key11()
                fixkeyArrayUser(11) = Key12()
                fixkeyArrayUser(12) = Key13()
                fixkeyArrayUser(13) = Key14()
                fixkeyArrayUser(14) = Key15()

                If (EqualKey()) = True Then
                    'result valid key
                    SW_Info.VersionsFlag = SW_Info.VersionEnum.Professional
                    isValid = CheckClientLimit()
                Else
                    'Invalid key
                    isValid = False
                End If

            ElseIf regKey = "Demo" Then

                SW_Info.VersionsFlag = SW_Info.VersionEnum.Demo

                anzClients = SW_Info.demoClientLimit

                isValid = True

            End If

        End If
        Return isValid
    End Function


    ''' <summary>
    ''' Same checks as ValidateKey, but the key always comes from the stored list entry that matches
    ''' this machine's fingerprint. The fingerprint field is filled by the call at the start, so
    ''' FingerprintDecoder can follow EasyScanKeyDecoder directly.
    ''' </summary>
    Public Function ValidateKey_overClient() As Boolean
        Dim isValid As Boolean = False

        Dim fingerprint = GetHardwareFingerprint()

        Dim oListRegKeys As RegKeys = ReadRegKey()
        If oListRegKeys IsNot Nothing Then
            If oListRegKeys.Exists Then
                For Each oRegKey As Key In oListRegKeys.k
                    If oRegKey.Fingerprint = fingerprint Then
                        regKey = oRegKey.RegKey
                        Exit For
                    End If
                Next
            End If
        End If

        isValid = False
        ' An empty or unset regKey leaves isValid False.
        If regKey <> Nothing Then
            If regKey <> "" And regKey.Length = 19 Then
                'EasyScanKey-Logic-One Cycle

                For index = 0 To 18
                    easyScanKey(index) = regKey.ElementAt(index)
                Next index

                EasyScanKeyDecoder()
                FingerprintDecoder()
                FixKeyDecoder()

                fixkeyArrayUser(0) = Key01()
                fixkeyArrayUser(1) = Key02()
                fixkeyArrayUser(2) = Key03()
                fixkeyArrayUser(3) = Key04()
                fixkeyArrayUser(4) = Key05()
                fixkeyArrayUser(5) = Key06()
                fixkeyArrayUser(6) = Key07()
                fixkeyArrayUser(7) = Key08()
                fixkeyArrayUser(8) = Key09()
                fixkeyArrayUser(9) = Key10()
                fixkeyArrayUser(10) = Key11()
                fixkeyArrayUser(11) = Key12()
                fixkeyArrayUser(12) = Key13()
                fixkeyArrayUser(13) = Key14()
                fixkeyArrayUser(14) = Key15()

                If (EqualKey()) = True Then
                    SW_Info.VersionsFlag = SW_Info.VersionEnum.Professional
                    isValid = CheckClientLimit()
                Else
                    isValid = False
                End If

            ElseIf regKey = "Demo" Then

                anzClients = SW_Info.demoClientLimit

                SW_Info.VersionsFlag = SW_Info.VersionEnum.Demo

                isValid = True

            Else
                isValid = False
            End If

        End If

        Return isValid
    End Function

    ''' <summary>
    ''' Sets SW_Info.VersionsFlag from the format of the stored key only, without running the key
    ''' algorithm. With isFromClient True, the first stored entry is used whatever its fingerprint.
    ''' Any 19-character key gives Professional, and every other non-empty value gives Demo.
    ''' </summary>
    Public Sub Get_Version(Optional isFromClient As Boolean = False)
        Dim fingerprint = GetHardwareFingerprint()

        Dim oListRegKeys As RegKeys = ReadRegKey()
        If oListRegKeys IsNot Nothing Then
            If oListRegKeys.Exists Then
                For Each oRegKey As Key In oListRegKeys.k

                    If isFromClient = False Then
                        If oRegKey.Fingerprint = fingerprint Then
                            regKey = oRegKey.RegKey
                            Exit For
                        End If
                    Else
                        regKey = oRegKey.RegKey
                        Exit For
                    End If

                Next
            End If
        End If

        ' If regKey is empty, the flag is left unchanged.
        If regKey <> Nothing Then
            If regKey <> "" And regKey.Length = 19 Then
                SW_Info.VersionsFlag = SW_Info.VersionEnum.Professional
            ElseIf regKey = "Demo" Then
                SW_Info.VersionsFlag = SW_Info.VersionEnum.Demo
            Else
                SW_Info.VersionsFlag = SW_Info.VersionEnum.Demo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both arrays are declared with 15 entries, so the outcome depends on the element-by-element
    ''' comparison and stops at the first difference.
    ''' </summary>
    Public Function EqualKey() As Boolean

        If fixkeyArrayUser.Length() = fixkeyArray.Length() Then
            For index = 0 To fixkeyArray.Length() - 1
                If fixkeyArrayUser(index) <> fixkeyArray(index) Then Return False
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a RegKeys holding this one entry, with the current fingerprint field, and passes it
    ''' to WriteJsonRegKey. The fingerprint is whatever the last GetHardwareFingerprint call stored,
    ''' or empty if it was never called.
    ''' </summary>
    Public Sub SaveKey(PasswordTextBox As String)
        Dim rks As New RegKeys
        rks.k = New List(Of Key)
        rks.k.Add(New Key() With {.Fingerprint = fingerprint, .RegKey = PasswordTextBox})
        WriteJsonRegKey(rks)
    End Sub


#Region "Key-Algorithm"

    ''' <summary>
    ''' Each Key function adds one decoded key value to fixed fingerprint values and, in some cases,
    ''' a constant. Changing any of these changes which keys match the fixed code for a given
    ''' machine.
    ''' </summary>
    Public Function Key01() As Integer
        Return easyScanKeyArray(0) + fingerprintArray(0)
    End Function

    Public Function Key02() As Integer
        Return easyScanKeyArray(1) + fingerprintArray(1) + fingerprintArray(0)
    End Function

    ''' <summary>
    ''' Counts fingerprint position 2 twice.
    ''' </summary>
    Public Function Key03() As Integer
        Return easyScanKeyArray(2) + fingerprintArray(2) + fingerprintArray(2)
    End Function

    Public Function Key04() As Integer
        Return easyScanKeyArray(3) + fingerprintArray(3)
    End Function

    Public Function Key05() As Integer
        Return easyScanKeyArray(4) + fingerprintArray(4) + fingerprintArray(7)
    End Function

    Public Function Key06() As Integer
        Return easyScanKeyArray(5) + fingerprintArray(5)
    End Function

    Public Function Key07() As Integer
        Return easyScanKeyArray(6) + fingerprintArray(6)
    End Function

    Public Function Key08() As Integer
        Return easyScanKeyArray(7) + fingerprintArray(7) + fingerprintArray(1)
    End Function

    Public Function Key09() As Integer
        Return easyScanKeyArray(8) + fingerprintArray(8) + fingerprintArray(8)
    End Function

    Public Function Key10() As Integer
        Return easyScanKeyArray(9) + fingerprintArray(9)
    End Function

    Public Function Key11() As Integer
        Return easyScanKeyArray(10) + fingerprintArray(10) + fingerprintArray(11)
    End Function

    ''' <summary>
    ''' Adds the constant 3 to the fingerprint part.
    ''' </summary>
    Public Function Key12() As Integer
        Return easyScanKeyArray(11) + fingerprintArray(11) + 3
    End Function

    Public Function Key13() As Integer
        Return easyScanKeyArray(12) + 0 + fingerprintArray(9)
    End Function

    ''' <summary>
    ''' Uses no fingerprint value, so this position depends only on key character 13.
    ''' </summary>
    Public Function Key14() As Integer
        Return easyScanKeyArray(13) + 4
    End Function

    ''' <summary>
    ''' Reuses fingerprint positions 0 and 1, which Key01 and Key02 also use.
    ''' </summary>
    Public Function Key15() As Integer
        Return easyScanKeyArray(14) + fingerprintArray(0) + fingerprintArray(1)
    End Function

#End Region

    ''' <summary>
    ''' Turns each of the 12 fingerprint characters into a number. Uppercase hex digits map to their
    ''' values, except that "6" gives 9 and "9" gives 6. Any other character leaves the previous
    ''' entry unchanged. The fingerprint field must hold at least 12 characters, or indexing throws.
    ''' </summary>
    Public Sub FingerprintDecoder()
        For index = 0 To 11
            Dim fingerprintChar As Char = fingerprint(index)

            If fingerprintChar = "0" Then fingerprintArray(index) = 0
            If fingerprintChar = "1" Then fingerprintArray(index) = 1
            If fingerprintChar = "2" Then fingerprintArray(index) = 2
            If fingerprintChar = "3" Then fingerprintArray(index) = 3
            If fingerprintChar = "4" Then fingerprintArray(index) = 4
            If fingerprintChar = "5" Then fingerprintArray(index) = 5
            If fingerprintChar = "6" Then fingerprintArray(index) = 9
            If fingerprintChar = "7" Then fingerprintArray(index) = 7
            If fingerprintChar = "8" Then fingerprintArray(index) = 8
            If fingerprintChar = "9" Then fingerprintArray(index) = 6
            If fingerprintChar = "A" Then fingerprintArray(index) = 10
            If fingerprintChar = "B" Then fingerprintArray(index) = 11
            If fingerprintChar = "C" Then fingerprintArray(index) = 12
            If fingerprintChar = "D" Then fingerprintArray(index) = 13
            If fingerprintChar = "E" Then fingerprintArray(index) = 14
            If fingerprintChar = "F" Then fingerprintArray(index) = 15
        Next index
    End Sub

    ''' <summary>
    ''' Maps "A" through "Z" to 0 through 25 and "0" through "9" to 26 through 35 for each character
    ''' of fixkeyCode. The result does not depend on the user or the machine.
    ''' </summary>
    Public Sub FixKeyDecoder()

        'FixKey Decoder
        For index = 0 To fixkeyCode.Length - 1
            Dim fixkeyChar As Char = fixkeyCode.ElementAt(index)
            If fixkeyChar = "A" Then fixkeyArray(index) = 0
            If fixkeyChar = "B" Then fixkeyArray(index) = 1
            If fixkeyChar = "C" Then fixkeyArray(index) = 2
            If fixkeyChar = "D" Then fixkeyArray(index) = 3
            If fixkeyChar = "E" Then fixkeyArray(index) = 4
            If fixkeyChar = "F" Then fixkeyArray(index) = 5
            If fixkeyChar = "G" Then fixkeyArray(index) = 6
            If fixkeyChar = "H" Then fixkeyArray(index) = 7
            If fixkeyChar = "I" Then fixkeyArray(index) = 8
            If fixkeyChar = "J" Then fixkeyArray(index) = 9
            If fixkeyChar = "K" Then fixkeyArray(index) = 10
            If fixkeyChar = "L" Then fixkeyArray(index) = 11
            If fixkeyChar = "M" Then fixkeyArray(index) = 12
            If fixkeyChar = "N" Then fixkeyArray(index) = 13
            If fixkeyChar = "O" Then fixkeyArray(index) = 14
            If fixkeyChar = "P" Then fixkeyArray(index) = 15
            If fixkeyChar = "Q" Then fixkeyArray(index) = 16
            If fixkeyChar = "R" Then fixkeyArray(index) = 17
            If fixkeyChar = "S" Then fixkeyArray(index) = 18
            If fixkeyChar = "T" Then fixkeyArray(index) = 19
            If fixkeyChar = "U" Then fixkeyArray(index) = 20
            If fixkeyChar = "V" Then fixkeyArray(index) = 21
            If fixkeyChar = "W" Then fixkeyArray(index) = 22
            If fixkeyChar = "X" Then fixkeyArray(index) = 23
            If fixkeyChar = "Y" Then fixkeyArray(index) = 24
            If fixkeyChar = "Z" Then fixkeyArray(index) = 25
            If fixkeyChar = "0" Then fixkeyArray(index) = 26
            If fixkeyChar = "1" Then fixkeyArray(index) = 27
            If fixkeyChar = "2" Then fixkeyArray(index) = 28
            If fixkeyChar = "3" Then fixkeyArray(index) = 29
            If fixkeyChar = "4" Then fixkeyArray(index) = 30
            If fixkeyChar = "5" Then fixkeyArray(index) = 31
            If fixkeyChar = "6" Then fixkeyArray(index) = 32
            If fixkeyChar = "7" Then fixkeyArray(index) = 33
            If fixkeyChar = "8" Then fixkeyArray(index) = 34
            If fixkeyChar = "9" Then fixkeyArray(index) = 35
        Next index
    End Sub

    ''' <summary>
    ''' Decodes only as many characters as easyScanKeyArray holds (15). Lowercase letters give -30
    ''' to -5, digits -4 to 5, uppercase letters 6 to 31, and the four German letters 32 to 35. An
    ''' unlisted character leaves the previous value in place.
    ''' </summary>
    Public Sub EasyScanKeyDecoder()
        For index = 0 To easyScanKeyArray.Length() - 1
            Dim easyScanKeyChar As Char = easyScanKey(index)
            If easyScanKeyChar = "a" Then easyScanKeyArray(index) = -30
            If easyScanKeyChar = "b" Then easyScanKeyArray(index) = -29
            If easyScanKeyChar = "c" Then easyScanKeyArray(index) = -28
            If easyScanKeyChar = "d" Then easyScanKeyArray(index) = -27
            If easyScanKeyChar = "e" Then easyScanKeyArray(index) = -26
            If easyScanKeyChar = "f" Then easyScanKeyArray(index) = -25
            If easyScanKeyChar = "g" Then easyScanKeyArray(index) = -24
            If easyScanKeyChar = "h" Then easyScanKeyArray(index) = -23
            If easyScanKeyChar = "i" Then easyScanKeyArray(index) = -22
            If easyScanKeyChar = "j" Then easyScanKeyArray(index) = -21
            If easyScanKeyChar = "k" Then easyScanKeyArray(index) = -20
            If easyScanKeyChar = "l" Then easyScanKeyArray(index) = -19
            If easyScanKeyChar = "m" Then easyScanKeyArray(index) = -18
            If easyScanKeyChar = "n" Then easyScanKeyArray(index) = -17
            If easyScanKeyChar = "o" Then easyScanKeyArray(index) = -16
            If easyScanKeyChar = "p" Then easyScanKeyArray(index) = -15
            If easyScanKeyChar = "q" Then easyScanKeyArray(index) = -14
            If easyScanKeyChar = "r" Then easyScanKeyArray(index) = -13
            If easyScanKeyChar = "s" Then easyScanKeyArray(index) = -12
            If easyScanKeyChar = "t" Then easyScanKeyArray(index) = -11
            If easyScanKeyChar = "u" Then easyScanKeyArray(index) = -10
            If easyScanKeyChar = "v" Then easyScanKeyArray(index) = -9
            If easyScanKeyChar = "w" Then easyScanKeyArray(index) = -8
            If easyScanKeyChar = "x" Then easyScanKeyArray(index) = -7
            If easyScanKeyChar = "y" Then easyScanKeyArray(index) = -6
            If easyScanKeyChar = "z" Then easyScanKeyArray(index) = -5
            If easyScanKeyChar = "0" Then easyScanKeyArray(index) = -4
            If easyScanKeyChar = "1" Then easyScanKeyArray(index) = -3
            If easyScanKeyChar = "2" Then easyScanKeyArray(index) = -2
            If easyScanKeyChar = "3" Then easyScanKeyArray(index) = -1
            If easyScanKeyChar = "4" Then easyScanKeyArray(index) = 0
            If easyScanKeyChar = "5" Then easyScanKeyArray(index) = 1
            If easyScanKeyChar = "6" Then easyScanKeyArray(index) = 2
            If easyScanKeyChar = "7" Then easyScanKeyArray(index) = 3
            If easyScanKeyChar = "8" Then easyScanKeyArray(index) = 4
            If easyScanKeyChar = "9" Then easyScanKeyArray(index) = 5
            If easyScanKeyChar = "A" Then easyScanKeyArray(index) = 6
            If easyScanKeyChar = "B" Then easyScanKeyArray(index) = 7
            If easyScanKeyChar = "C" Then easyScanKeyArray(index) = 8
            If easyScanKeyChar = "D" Then easyScanKeyArray(index) = 9
            If easyScanKeyChar = "E" Then easyScanKeyArray(index) = 10
            If easyScanKeyChar = "F" Then easyScanKeyArray(index) = 11
            If easyScanKeyChar = "G" Then easyScanKeyArray(index) = 12
            If easyScanKeyChar = "H" Then easyScanKeyArray(index) = 13
            If easyScanKeyChar = "I" Then easyScanKeyArray(index) = 14
            If easyScanKeyChar = "J" Then easyScanKeyArray(index) = 15
            If easyScanKeyChar = "K" Then easyScanKeyArray(index) = 16
            If easyScanKeyChar = "L" Then easyScanKeyArray(index) = 17
            If easyScanKeyChar = "M" Then easyScanKeyArray(index) = 18
            If easyScanKeyChar = "N" Then easyScanKeyArray(index) = 19
            If easyScanKeyChar = "O" Then easyScanKeyArray(index) = 20
            If easyScanKeyChar = "P" Then easyScanKeyArray(index) = 21
            If easyScanKeyChar = "Q" Then easyScanKeyArray(index) = 22
            If easyScanKeyChar = "R" Then easyScanKeyArray(index) = 23
            If easyScanKeyChar = "S" Then easyScanKeyArray(index) = 24
            If easyScanKeyChar = "T" Then easyScanKeyArray(index) = 25
            If easyScanKeyChar = "U" Then easyScanKeyArray(index) = 26
            If easyScanKeyChar = "V" Then easyScanKeyArray(index) = 27
            If easyScanKeyChar = "W" Then easyScanKeyArray(index) = 28
            If easyScanKeyChar = "X" Then easyScanKeyArray(index) = 29
            If easyScanKeyChar = "Y" Then easyScanKeyArray(index) = 30
            If easyScanKeyChar = "Z" Then easyScanKeyArray(index) = 31

            If easyScanKeyChar = "ä" Then easyScanKeyArray(index) = 32
            If easyScanKeyChar = "ö" Then easyScanKeyArray(index) = 33
            If easyScanKeyChar = "ü" Then easyScanKeyArray(index) = 34
            If easyScanKeyChar = "ß" Then easyScanKeyArray(index) = 35


            ' Character 6 does two jobs: it is part of Key07 and it is the offset used by
            ' CheckClientLimit.
            If index = 6 Then checkOffset = easyScanKeyArray(index)
        Next index
    End Sub

    ''' <summary>
    ''' Returns the key text of every stored entry, in stored order, regardless of fingerprint.
    ''' </summary>
    Public Function GetRegisterKeysKeys() As List(Of String)
        Dim listKey As New List(Of String)
        Dim oListRegKeys As RegKeys = ReadRegKey()
        If oListRegKeys.Exists Then
            For Each oRegKey As Key In oListRegKeys.k
                listKey.Add(oRegKey.RegKey)
            Next
        End If

        Return listKey
    End Function

    ''' <summary>
    ''' Adds the key with the current fingerprint field to the stored list and returns whether
    ''' writing succeeded. Any exception while reading, adding or writing gives False.
    ''' </summary>
    Public Function AddRegisterKey(rk As String) As Boolean
        Dim result As Boolean = False

        Try
            Dim oListRegKeys As RegKeys = ReadRegKey()
            oListRegKeys.k.Add(New Key() With {.Fingerprint = fingerprint, .RegKey = rk})
            result = WriteJsonRegKey(oListRegKeys)
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Rewrites the stored list without every entry whose key equals rk exactly (case-sensitive,
    ''' with no trimming). If the stored list does not exist, nothing is written and False is
    ''' returned.
    ''' </summary>
    Public Function DelRegisterKey(rk As String) As Boolean
        Dim oListRegKeys As RegKeys = ReadRegKey()
        Dim oListRegKeysNew As New RegKeys
        Dim result As Boolean = False
        Try
            If oListRegKeys.Exists Then
                For Each oRegKey As Key In oListRegKeys.k
                    If Not oRegKey.RegKey.Equals(rk) Then
                        oListRegKeysNew.k.Add(oRegKey)
                    End If
                Next
                result = WriteJsonRegKey(oListRegKeysNew)
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

#End Region

End Class
End Namespace
