' Round-trips text through Encryption with and without a password, and checks that a wrong
' password is reported as BadPasswordException.
Imports Sydadex.Sql

Public Class EncryptionTests

    <Fact>
    Public Sub EncryptThenDecrypt_GivesBackTheText()
        Dim encrypted = Encryption.Encrypt("Server=db;Password=s3cret", "clave")
        ' The output must differ from the input before decrypting restores it.
        Assert.NotEqual("Server=db;Password=s3cret", encrypted)
        Assert.Equal("Server=db;Password=s3cret", Encryption.Decrypt(encrypted, "clave"))
        ' Without a password the built-in key is used.
        Assert.Equal("hola", Encryption.Decrypt(Encryption.Encrypt("hola", Nothing), Nothing))
    End Sub

    <Fact>
    Public Sub Decrypt_WithAnotherPassword_ThrowsBadPassword()
        Dim encrypted = Encryption.Encrypt("Server=db;Password=s3cret", "clave")
        Assert.Throws(Of BadPasswordException)(Function() Encryption.Decrypt(encrypted, "otra"))
    End Sub

End Class
