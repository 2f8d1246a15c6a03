Imports System.Security.Cryptography
Imports garleDor.Security

Public Class SecurityTests

    <Fact>
    Public Sub EncryptedTextComesBackOnlyWithItsPassword()
        ' EncryptText takes the plain text and a password.
        Dim secret As String = AESEncryption.EncryptText("buy 100 SPY", "pa55")
        Assert.NotEqual("buy 100 SPY", secret)
        Assert.Equal("buy 100 SPY", AESEncryption.DecryptText(secret, "pa55"))
        ' ThrowsAny also accepts types derived from CryptographicException, so a wrong password
        ' must throw rather than return text.
        Assert.ThrowsAny(Of CryptographicException)(Function() AESEncryption.DecryptText(secret, "wrong"))
    End Sub

End Class
