Imports Xunit

Public Class EncryptionTests
    <Fact>
    Public Sub EncryptStringRoundTripsAndAWrongKeyDoesNot()
        Dim sealed As String = CAP.EncryptionHandler.EncryptString("4111111111111111", "key-one")
        Assert.NotEqual("4111111111111111", sealed)
        ' The sealed form is uppercase hexadecimal.
        Assert.Matches("^[0-9A-F]+$", sealed)
        Assert.Equal("4111111111111111", CAP.EncryptionHandler.DecryptString(sealed, "key-one"))
        ' A wrong key may throw CryptographicException, which leaves Nothing, or it may return
        ' other text; either way the result must differ from the plain text.
        Dim wrong As String = Nothing
        Try
            wrong = CAP.EncryptionHandler.DecryptString(sealed, "key-two")
        Catch ex As System.Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("4111111111111111", wrong)
    End Sub

    <Fact>
    Public Sub SHA256GivesTheHexOfTheHash()
        ' The expected value is the lowercase hex of the 32-byte digest of "abc".
        Assert.Equal("ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad", New CAP.clsSHA256().SHA256("abc"))
    End Sub
End Class
