Imports System.IO
Imports System.Security.Cryptography

Public Class CryptTools
    ''' <summary>
    ''' The ASCII bytes of these strings become the AES key and IV, so the key must be 16, 24 or 32
    ''' characters long and the IV exactly 16.
    ''' </summary>
    Private Shared ReadOnly _AESKey As String = "REPLACE_WITH_32_CHAR_AES_KEY____"
    Private Shared ReadOnly _AESIV As String = "REPLACE_16CH_IV_"

#Region "Public Interface"

    Public Shared Function ComputeMD5(value As String) As Byte()
        Dim md5 As New MD5CryptoServiceProvider
        md5.Initialize()
        ' Encoding.Default depends on the platform, so non-ASCII input can hash differently on
        ' other machines.
        Dim retVal As Byte() = md5.ComputeHash(System.Text.Encoding.Default.GetBytes(value))
        md5.Clear()
        Return retVal
    End Function

    Public Shared Function ComputeSha256(value As String) As Byte()
        Dim sha256 As New SHA256CryptoServiceProvider
        sha256.Initialize()
        Dim retVal As Byte() = sha256.ComputeHash(System.Text.Encoding.Default.GetBytes(value))
        sha256.Clear()
        Return retVal
    End Function

    Public Shared Function CryptAES(value As String) As String
        ' Returns Base64 text, but DecryptAES takes raw bytes, so callers must decode with
        ' Convert.FromBase64String first.
        Return Convert.ToBase64String(CryptAESToByte(value))
    End Function

    Public Shared Function CryptAESToByte(value As String) As Byte()
        Dim encryptedBytes As Byte() = Nothing

        Dim mKey As Byte() = System.Text.Encoding.ASCII.GetBytes(_AESKey)
        Dim mIV As Byte() = System.Text.Encoding.ASCII.GetBytes(_AESIV)

        ' Get encryptor
        Using aes As New AesCryptoServiceProvider()
            ' Uses the provider's defaults (CBC mode, PKCS7 padding), and DecryptAES relies on the
            ' same defaults to reverse the output.
            Dim aesEncryptor As ICryptoTransform = aes.CreateEncryptor(mKey, mIV)

            'Encrypt data
            Using msEncrypt As New System.IO.MemoryStream()
                Using csEncrypt As New CryptoStream(msEncrypt, aesEncryptor, CryptoStreamMode.Write)
                    Using swEncrypt As New StreamWriter(csEncrypt)
                        swEncrypt.Write(value)
                    End Using
                    ' Read only after the StreamWriter is disposed, because that flushes and
                    ' closes the CryptoStream, which writes the final padded block; reading
                    ' earlier would lose it.
                    encryptedBytes = msEncrypt.ToArray
                End Using
            End Using
        End Using
        Return encryptedBytes
    End Function

    Public Shared Function DecryptAES(value As Byte()) As String
        Dim retVal As String = Nothing

        Dim mKey As Byte() = System.Text.Encoding.ASCII.GetBytes(_AESKey)
        Dim mIV As Byte() = System.Text.Encoding.ASCII.GetBytes(_AESIV)

        ' Get decrytor
        Using aes As New AesCryptoServiceProvider()
            Dim aesDecryptor As ICryptoTransform = aes.CreateDecryptor(mKey, mIV)

            'Decrypt data
            Using msDecrypt As New MemoryStream(value)
                Using csDecrypt As New CryptoStream(msDecrypt, aesDecryptor, CryptoStreamMode.Read)
                    Using srDecrypt As New StreamReader(csDecrypt)
                        ' The reader detects the text encoding and defaults to UTF-8, matching the
                        ' StreamWriter used in CryptAESToByte. Bytes not produced with this key
                        ' and IV usually fail the padding check with a CryptographicException.
                        retVal = srDecrypt.ReadToEnd
                    End Using
                End Using
            End Using
        End Using
        Return retVal
    End Function

#End Region

End Class
