' Checks the string encryption helpers by round trip and by their fixed fallback results. A keyed
' encrypt and decrypt restores the text, while short or masked input and a wrong key return set
' strings.
Imports PosExtensions

''' <summary>
''' The string encryption that stored passwords and card data go through.
''' </summary>
Public Class EncryptionTests

    <Fact>
    Public Sub EncryptThenDecryptGivesTheTextBack()
        Dim cipher = StringEncryptionHelpers.Encrypt("sql-password 1", "SqlServerPassword")
        Assert.NotEqual("sql-password 1", cipher)
        Assert.Equal("sql-password 1", StringEncryptionHelpers.Decrypt(cipher, "SqlServerPassword"))
    End Sub

    <Fact>
    Public Sub ShortOrMaskedTextDecryptsToTheMask()
        Assert.Equal("*****", StringEncryptionHelpers.Decrypt("abc", "key"))
        Assert.Equal("*****", StringEncryptionHelpers.Decrypt("*****", "key"))
    End Sub

    <Fact>
    Public Sub WrongKeyGivesTheDecryptionError()
        Dim cipher = StringEncryptionHelpers.Encrypt("sql-password 1", "right key")
        ' A bad key is reported through the return value, not by an exception reaching the test.
        Assert.Equal("Decryption Error", StringEncryptionHelpers.Decrypt(cipher, "wrong key"))
    End Sub

End Class
