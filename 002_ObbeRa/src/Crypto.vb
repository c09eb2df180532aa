Imports System.Security.Cryptography

Module Crypto
    ''' <summary>
    ''' Hashes the ASCII bytes of input with SHA-256 and writes the digest as 64 lowercase hex
    ''' characters. It stores each character's code in dest, not the raw digest byte, and stops when
    ''' either the hex string or dest runs out. For example, a digest starting with "a3" gives
    ''' dest(0)=97 and dest(1)=51.
    ''' </summary>
    Public Sub Gen_Php_Key(input As String, ByRef dest() As Byte)
        Dim sha As New SHA256CryptoServiceProvider
        Dim hash As String = BitConverter.ToString(sha.ComputeHash(Text.Encoding.ASCII.GetBytes(input))).Replace("-", String.Empty).ToLower()
        For i As Integer = 0 To Math.Min(hash.Length - 1, (dest.Length - 1))
            dest(i) = Convert.ToByte(hash(i))
        Next
    End Sub
    ''' <summary>
    ''' The 32-byte key and 16-byte IV are built by Gen_Php_Key, so only the first 32 and first 16
    ''' hex characters of each hash are used.
    ''' </summary>
    Public Function AES_Encrypt(input As String, pass As String, iv As String) As String
        Dim AES As New AesManaged
        Dim Hash_SHA256 As New SHA256CryptoServiceProvider
        Dim encrypted As String = ""
        Try
            Dim AES_Key(31) As Byte
            Dim AES_iv(15) As Byte

            Gen_Php_Key(pass, AES_Key)
            Gen_Php_Key(iv, AES_iv)

            AES.Key = AES_Key
            AES.IV = AES_iv
            AES.Mode = CipherMode.CBC

            Dim DESEncrypter As ICryptoTransform = AES.CreateEncryptor
            Dim Buffer As Byte() = System.Text.Encoding.ASCII.GetBytes(input)
            ' The ciphertext is Base64-encoded, and that text is Base64-encoded again on the next
            ' line. AES_Decrypt removes both layers in reverse order.
            encrypted = Convert.ToBase64String(DESEncrypter.TransformFinalBlock(Buffer, 0, Buffer.Length))
            encrypted = Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(encrypted))
            encrypted = encrypted.TrimEnd("="c)
            Return encrypted

        Catch ex As Exception
            ' Any exception becomes the literal string "FAIL", so callers have to test for that
            ' value.
            Return "FAIL"
        End Try
    End Function

    Public Function AES_Decrypt(input As String, pass As String, iv As String) As String
        Dim AES As New AesManaged
        Dim Hash_SHA256 As New SHA256CryptoServiceProvider
        Try
            Dim AES_Key(31) As Byte
            Dim AES_iv(15) As Byte

            Gen_Php_Key(pass, AES_Key)
            Gen_Php_Key(iv, AES_iv)

            AES.Key = AES_Key
            AES.IV = AES_iv
            AES.Mode = CipherMode.CBC

            Dim DESEncrypter As ICryptoTransform = AES.CreateDecryptor
            Dim Buffer As Byte() = Convert.FromBase64String(input)
            ' The outer Base64 layer decodes to ASCII text, which holds the inner Base64 of the
            ' ciphertext.
            Dim Buffer2 As Byte() = Convert.FromBase64String(System.Text.Encoding.ASCII.GetString(Buffer))
            Return Text.Encoding.ASCII.GetString(DESEncrypter.TransformFinalBlock(Buffer2, 0, Buffer2.Length))
        Catch ex As Exception
            Return "FAIL"
        End Try
    End Function
End Module
