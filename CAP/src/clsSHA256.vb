''' <summary>
''' Turns a text into the lower-case hex of its SHA-256 hash (UTF-8 bytes), used as an encryption key.
''' </summary>
Public Class clsSHA256
    Public Function SHA256(ByVal sText As String) As String
        Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sText))).Replace("-", "").ToLowerInvariant()
        End Using
    End Function
End Class
