' Encrypts and decrypts text with AES, taking both key and IV from PBKDF2 (Rfc2898DeriveBytes)
' over the module constant reversed by RString and a fixed salt. CryptText and DecryptText repeat
' the same derivation, so each undoes the other. Ciphertext is passed around as Base64.
' DecryptText returns a masking string instead of throwing when its input cannot be decoded or
' decrypted.
Option Explicit On

Imports System.Text
Imports System.Security.Cryptography
Imports System.IO


Module MOD_Crypt
    'dieses Passwort ist für den Zugriff auf die User daten
    Const Password As String = "<PASSWORD>"


    Public Function CryptText(ByVal PlainText As String) As String

        Dim rawBytes As Byte()
        Dim cryptedString As String

        Dim pba As String
        Dim aes As AesManaged
        Dim salt As Byte()
        Dim pbkdf2 As Rfc2898DeriveBytes
        Dim ms As MemoryStream
        Dim cs As CryptoStream

        pba = RString(Password)
        aes = New AesManaged()
        salt = Encoding.UTF8.GetBytes("<SALT_PLACEHOLDER>")
        pbkdf2 = New Rfc2898DeriveBytes(pba, salt)

        ' The key is drawn before the IV from the same PBKDF2 byte stream, so DecryptText must
        ' draw in the same order and with the same lengths to get identical bytes (AesManaged
        ' defaults to a 32-byte key and a 16-byte IV).
        aes.Key = pbkdf2.GetBytes(aes.Key.Length)
        aes.IV = pbkdf2.GetBytes(aes.IV.Length)
        ms = New MemoryStream()

        cs = New CryptoStream(ms, aes.CreateEncryptor, CryptoStreamMode.Write)

        rawBytes = Encoding.UTF8.GetBytes(PlainText)

        cs.Write(rawBytes, 0, rawBytes.Length)
        ' Close flushes the final padded block into ms, so ms.ToArray must come after it or the
        ' last block would be missing.
        cs.Close()

        cryptedString = Convert.ToBase64String(ms.ToArray())

        Return cryptedString

    End Function

    Public Function DecryptText(ByVal CryptedText As String) As String
        Dim pba As String
        Dim aes As AesManaged
        Dim salt As Byte()
        Dim pbkdf2 As Rfc2898DeriveBytes
        Dim ms As MemoryStream
        Dim cs As CryptoStream

        Dim base64Text As Byte()
        Dim decryptedText As String

        pba = RString(Password)
        aes = New AesManaged()
        salt = Encoding.UTF8.GetBytes("<SALT_PLACEHOLDER>")
        pbkdf2 = New Rfc2898DeriveBytes(pba, salt)

        aes.Key = pbkdf2.GetBytes(aes.Key.Length)
        aes.IV = pbkdf2.GetBytes(aes.IV.Length)
        ms = New MemoryStream()

        cs = New CryptoStream(ms, aes.CreateDecryptor, CryptoStreamMode.Write)

        ' Invalid Base64 and padding or key mismatches all end up in the Catch.
        Try
            base64Text = Convert.FromBase64String(CryptedText)
            cs.Write(base64Text, 0, base64Text.Length)
            cs.Close()

            decryptedText = Encoding.UTF8.GetString(ms.ToArray())
        Catch
            ' Callers get "*****" on any failure and cannot tell it apart from a plaintext that
            ' really was "*****".
            decryptedText = "*****"
        End Try

        Return decryptedText

    End Function

    ''' <summary>
    ''' Returns StrIn reversed: for "abc", iLen is 3 and DA = 1, 2, 3 takes Chars(2), Chars(1),
    ''' Chars(0), giving "cba". An empty string gives an empty string.
    ''' </summary>
    Private Function RString(ByVal StrIn As String) As String
        Dim NStrIn As String
        Dim iLen As Integer
        Dim DA As Integer

        NStrIn = ""
        iLen = StrIn.Length

        For DA = 1 To iLen
            NStrIn = NStrIn & StrIn.Chars(iLen - DA)
        Next

        Return NStrIn
    End Function

End Module
