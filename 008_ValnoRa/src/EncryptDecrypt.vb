' Encrypts and decrypts strings with Rijndael in CBC mode, producing and accepting Base64 text.
' Both methods derive the key the same way, from a passphrase and salt through PasswordDeriveBytes
' with SHA1 and two iterations, and both use the same fixed initialization vector. Encrypt always
' uses its built-in passphrase, while Decrypt takes one from the caller, so text round-trips only
' when the caller passes that same passphrase.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Public Class EncryptDecrypt
    ' [*] Encrypt Function
    '- Requires:
    ' System.Security.Cryptography
    ' System.IO
    ' System.Text
    Public Shared Function Encrypt(plainText As String) As String
        Dim passPhrase As String = "<passphrase>"        ' can be any string
        Dim saltValue As String = "<salt-value>"        ' can be any string
        Dim hashAlgorithm As String = "SHA1"             ' can be "MD5"
        Dim passwordIterations As Integer = 2                  ' can be any number
        Dim initVector As String = "<iv-placeholder>" ' must be 16 bytes
        Dim keySize As Integer = 256                ' can be 192 or 128
        Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(saltValue)
        Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
        ' keySize \ 8 asks for 32 bytes, a 256-bit key; Rijndael's default 128-bit block matches
        ' the 16-byte vector.
        Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)
        Dim symmetricKey As New RijndaelManaged()
        symmetricKey.Mode = CipherMode.CBC
        Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)
        Dim memoryStream As New MemoryStream()
        Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
        ' Writes the final padded block; without it the last partial block is lost and the output
        ' cannot be decrypted.
        cryptoStream.FlushFinalBlock()
        Dim cipherTextBytes As Byte() = memoryStream.ToArray()
        memoryStream.Close()
        cryptoStream.Close()
        ' Base64 keeps the ciphertext printable so it can be stored as text.
        Return Convert.ToBase64String(cipherTextBytes)
    End Function
    ' [*] Decrypt Function
    '- Requires:
    ' System.Security.Cryptography
    ' System.IO
    ' System.Text
    Public Shared Function Decrypt(cipherText As String, passPhrase As String) As String
        Dim retVal As String = ""

        Try
            ' Null or empty input skips all work and returns the empty string.
            If String.IsNullOrEmpty(cipherText) Then
            ElseIf (Not String.IsNullOrEmpty(cipherText)) Then
                Dim saltValue As String = "<salt-value>"        ' can be any string
                Dim hashAlgorithm As String = "SHA1"             ' can be "MD5"
                Dim passwordIterations As Integer = 2                  ' can be any number
                Dim initVector As String = "<iv-placeholder>" ' must be 16 bytes
                Dim keySize As Integer = 256                ' can be 192 or 128
                Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
                Dim saltValueBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(saltValue)
                ' Drops a leading "ENCRYPTED:" marker in any letter case; 10 is the marker's
                ' length.
                If cipherText.ToUpper.StartsWith("ENCRYPTED:") Then
                    cipherText = cipherText.Substring(10)
                End If
                Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)
                Dim Password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
                Dim keyBytes As Byte() = Password.GetBytes(keySize \ 8)
                Dim symmetricKey As New RijndaelManaged()
                symmetricKey.Mode = CipherMode.CBC
                Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
                Dim memoryStream As New MemoryStream(cipherTextBytes)

                Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
                ' Sized to the ciphertext length because CBC padding never makes the plaintext
                ' longer than its ciphertext; decryptedByteCount trims the unused tail.
                Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length - 1) {}
                Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)
                memoryStream.Close()
                cryptoStream.Close()
                retVal = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
            End If
        Catch ex As Exception
            ' Rethrows, so callers see bad Base64 or padding errors as exceptions rather than as
            ' an empty result.
            Throw
        End Try
        Return retVal
    End Function

End Class
