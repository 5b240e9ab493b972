Option Explicit On

''' <summary>
''' Both methods pass the value straight to ValnoRa.EncryptDecrypt and add no handling of
''' their own, so any exception it throws reaches the caller.
''' </summary>
Public Class EncryptDecrypt

    ''' <summary>
    ''' Encrypts the given password
    ''' </summary>
    ''' <param name="pwd">Password that will be encrypted</param>
    Public Shared Function Encrypt(pwd As String) As String

        Dim encrypted As String = ""
        encrypted = ValnoRa.EncryptDecrypt.Encrypt(pwd)
        Return encrypted

    End Function

    ''' <summary>
    ''' Decrypts a given value
    ''' </summary>
    ''' <param name="strEncrypted">Encrypted value that will be decrypted</param>
    Public Shared Function Decrypt(strEncrypted As String) As String

        Dim decrypted As String = ""
        decrypted = ValnoRa.EncryptDecrypt.Decrypt(strEncrypted)
        Return decrypted

    End Function

End Class
