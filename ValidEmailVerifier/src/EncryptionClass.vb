Imports System.Security
Public NotInheritable Class EncryptionClass
    ''' <summary>
    ''' These shared instances are reconfigured on every call, so concurrent callers share one key
    ''' and one mode.
    ''' </summary>
    Private Shared DES As New System.Security.Cryptography.TripleDESCryptoServiceProvider
    Private Shared MD5 As New Security.Cryptography.MD5CryptoServiceProvider
    Public Shared Function MD5Hash(ByVal value As String) As Byte()
        Return MD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(value))
    End Function
    Public Shared Function Encrypt(ByVal toEncrypt As String, ByVal key As String) As String
        ' The key string is hashed with MD5 to 16 bytes, a length TripleDES accepts as a key.
        DES.Key = MD5Hash(key)
        DES.Mode = Security.Cryptography.CipherMode.ECB
        ' ASCII encoding turns any non-ASCII character into a question mark before encryption.
        Dim Buffer As Byte() = System.Text.Encoding.ASCII.GetBytes(toEncrypt)
        Return Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
    End Function

    Public Shared Function Decrypt(ByVal encrypted As String, ByVal key As String) As String
        Try
            DES.Key = MD5Hash(key)
            DES.Mode = Security.Cryptography.CipherMode.ECB
            Dim Buffer As Byte() = Convert.FromBase64String(encrypted)
            Return System.Text.Encoding.ASCII.GetString(DES.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
        Catch ex As Exception
            Return "False"
        End Try
    End Function

End Class
