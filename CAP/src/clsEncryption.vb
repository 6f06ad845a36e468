Imports System.Security.Cryptography

''' <summary>
''' Symmetric encryption for EncryptionHandler: AES with a 256-bit key and an IV both derived from
''' the key bytes, so the same key always decrypts what it encrypted.
''' </summary>
Public Class clsEncryption
    Public Function EncryptData(ByVal bData() As Byte, ByVal bKey() As Byte) As Byte()
        Using aes As Aes = CreateAes(bKey), enc As ICryptoTransform = aes.CreateEncryptor()
            Return enc.TransformFinalBlock(bData, 0, bData.Length)
        End Using
    End Function

    ''' <summary>
    ''' A wrong key fails the padding check (CryptographicException) or gives other bytes.
    ''' </summary>
    Public Function DecryptData(ByVal bData() As Byte, ByVal bKey() As Byte) As Byte()
        Using aes As Aes = CreateAes(bKey), dec As ICryptoTransform = aes.CreateDecryptor()
            Return dec.TransformFinalBlock(bData, 0, bData.Length)
        End Using
    End Function

    Private Shared Function CreateAes(ByVal bKey() As Byte) As Aes
        Dim aes As Aes = Aes.Create()
        Using sha As SHA256 = SHA256.Create(), md5 As MD5 = MD5.Create()
            aes.Key = sha.ComputeHash(bKey)
            aes.IV = md5.ComputeHash(bKey)
        End Using
        Return aes
    End Function
End Class
