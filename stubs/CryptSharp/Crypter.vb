' Stand-in for CryptSharp (not served here): only the members that LoginRepository calls,
' handing on to BCrypt.Net-Next.

''' <summary>
''' Checks a password against a stored bcrypt hash.
''' </summary>
Public NotInheritable Class Crypter

    ''' <summary>
    ''' True when the password matches the hash. A value that is no bcrypt hash throws.
    ''' </summary>
    Public Shared Function CheckPassword(password As String, cryptedPassword As String) As Boolean
        Return BCrypt.Net.BCrypt.Verify(password, cryptedPassword)
    End Function

End Class

''' <summary>
''' Makes bcrypt hashes of passwords.
''' </summary>
Public Class BlowfishCrypter

    ''' <summary>
    ''' Returns a bcrypt hash of the password with a new salt.
    ''' </summary>
    Public Function Crypt(password As String) As String
        Return BCrypt.Net.BCrypt.HashPassword(password)
    End Function

End Class
