Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace Global.Jalmetro.Encryption

    ''' <summary>
    ''' Triple DES (CBC, PKCS7) on text. The key is the MD5 hash of the key string and the IV the
    ''' first 8 bytes of the MD5 hash of the IV string; the cipher text is Base64.
    ''' </summary>
    Public Class TripleDESEncrypt

        Public Shared Function EncryptString(ByVal Text As String, ByVal Key As String, ByVal IV As String) As String
            Using des As TripleDES = Create(Key, IV)
                Dim plain As Byte() = Encoding.UTF8.GetBytes(Text)
                Return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length))
            End Using
        End Function

        Public Shared Function DecryptString(ByVal Text As String, ByVal Key As String, ByVal IV As String) As String
            Using des As TripleDES = Create(Key, IV)
                Dim cipher As Byte() = Convert.FromBase64String(Text)
                Return Encoding.UTF8.GetString(des.CreateDecryptor().TransformFinalBlock(cipher, 0, cipher.Length))
            End Using
        End Function

        Private Shared Function Create(ByVal Key As String, ByVal IV As String) As TripleDES
            Dim des As TripleDES = TripleDES.Create()
            des.Key = HashOf(Key)
            des.IV = HashOf(IV).Take(8).ToArray()
            Return des
        End Function

    End Class

    ''' <summary>
    ''' AES-256 (CBC, PKCS7) on bytes. The key is the SHA-256 hash of the key string and the IV the
    ''' MD5 hash of the IV string.
    ''' </summary>
    Public Class AesEncrypt

        Public Shared Function Encrypt(ByVal Data As Byte(), ByVal Key As String, ByVal IV As String) As Byte()
            Using aes As Aes = Create(Key, IV)
                Return aes.CreateEncryptor().TransformFinalBlock(Data, 0, Data.Length)
            End Using
        End Function

        ''' <summary>
        ''' Returns a buffer as long as the cipher text: the plain bytes, then zeros.
        ''' </summary>
        Public Shared Function Decrypt(ByVal Data As Byte(), ByVal Key As String, ByVal IV As String) As Byte()
            Using aes As Aes = Create(Key, IV)
                Dim plain As Byte() = aes.CreateDecryptor().TransformFinalBlock(Data, 0, Data.Length)
                Array.Resize(plain, Math.Max(plain.Length, Data.Length))
                Return plain
            End Using
        End Function

        Private Shared Function Create(ByVal Key As String, ByVal IV As String) As Aes
            Dim aes As Aes = Aes.Create()
            Using sha As SHA256 = SHA256.Create()
                aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(Key))
            End Using
            aes.IV = HashOf(IV)
            Return aes
        End Function

    End Class

    Friend Module KeyHash
        Friend Function HashOf(ByVal Text As String) As Byte()
            Using md5 As MD5 = MD5.Create()
                Return md5.ComputeHash(Encoding.UTF8.GetBytes(Text))
            End Using
        End Function
    End Module

End Namespace
