Imports System.Text
Imports System.Security
Imports System.Security.Cryptography

Module MD5
    ''' <summary>
    ''' Hashes the UTF-8 bytes of the input with MD5 and returns the 16-byte digest as 32 lowercase
    ''' hex characters.
    ''' </summary>
    Public Function MD5Encrypt(ByVal str As String) As String
        Dim MD5 As String = String.Empty
        Dim tdes As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim UnicodeText() As Byte = Encoding.UTF8.GetBytes(str)
        Dim result() As Byte = tdes.ComputeHash(UnicodeText)
        tdes.Clear()
        For i As Integer = 0 To result.Length - 1
            ' PadLeft keeps every byte two digits wide: byte 10 formats as "a" and becomes "0a",
            ' so the digits of adjacent bytes never run together.
            MD5 += result(i).ToString("x").PadLeft(2, "0"c)
        Next
        Return MD5
    End Function


    Public Function psEncrypt(ByVal sInputVal As String, ByVal sKey As String) As String
        Dim byClrText As Byte()
        Dim byCipher As Byte()
        Dim tDESCryptoSP As New TripleDESCryptoServiceProvider
        Dim MD5CryptoSP As New MD5CryptoServiceProvider
        Dim msCipher As New System.IO.MemoryStream
        Try
            byClrText = Encoding.ASCII.GetBytes(sInputVal)

            ' The MD5 digest of the ASCII key is 16 bytes, a length TripleDES accepts, so key
            ' strings of any length map to a key of valid size.
            tDESCryptoSP.Key = MD5CryptoSP.ComputeHash(Encoding.ASCII.GetBytes(sKey))
            ' The random IV goes first, so the cipher text can be decrypted with the key alone.
            msCipher.Write(tDESCryptoSP.IV, 0, tDESCryptoSP.IV.Length)
            ' With the provider's default CBC mode and PKCS7 padding, the cipher text is padded to
            ' the next multiple of 8 bytes: 5 input bytes give 8, and 8 give 16.
            byCipher = tDESCryptoSP.CreateEncryptor().TransformFinalBlock(byClrText, 0, byClrText.Length)
            msCipher.Write(byCipher, 0, byCipher.Length)
            sInputVal = Convert.ToBase64String(msCipher.ToArray())
            Return sInputVal
        Catch exCrypto As CryptographicException
            Throw exCrypto
        Catch exFormat As FormatException
            Throw exFormat
        Catch exp As Exception
            Throw exp
        Finally
            tDESCryptoSP.Clear()
            MD5CryptoSP.Clear()
            tDESCryptoSP = Nothing
            MD5CryptoSP = Nothing
        End Try
    End Function
End Module
