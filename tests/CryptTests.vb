''' <summary>
''' Checks each Crypt job through xUnit facts, mostly by encrypting and then decrypting back with
''' the same salt or key. Text cases use non-ASCII words, so multi-byte UTF-8 has to survive the
''' round trip. Failure results are checked too: DgTools gives False or an empty string, BlowFish
''' gives an empty array for a partial block, and MD5Hash gives an empty string for empty input. AES
''' is only checked for giving the same result for the same text and for whole 16-byte blocks.
''' </summary>
Public Class CryptTests
    ''' <summary>
    ''' Sixteen bytes make two whole 8-byte blocks, so BlowFish accepts them; several facts share
    ''' this array, so it must stay unchanged.
    ''' </summary>
    Private Shared ReadOnly Sample As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16}

    <Fact>
    Public Sub DgToolsStringComesBackWithTheSameSalt()
        Dim encrypted As String = Crypt.DgTools____OBSOLETE.EncryptString("Grüße", "salt")
        Assert.NotEqual("Grüße", encrypted)
        Assert.Equal("Grüße", Crypt.DgTools____OBSOLETE.DecryptString(encrypted, "salt"))
    End Sub

    <Fact>
    Public Sub DgToolsRefusesUnequalBuffersAndTextThatIsNotBase64()
        ' An input of 4 bytes with an output of 5 must give False.
        Assert.False(Crypt.DgTools____OBSOLETE.DgEncryptBuffer(New Byte(3) {}, New Byte(4) {}, "salt"))
        Assert.Equal("", Crypt.DgTools____OBSOLETE.DecryptString("not base64!", "salt"))
    End Sub

    <Fact>
    Public Sub DESComesBack()
        Dim encrypted As String = Crypt.DES.DES_Encrypt("Hello wörld")
        Assert.NotEqual("Hello wörld", encrypted)
        Assert.Equal("Hello wörld", Crypt.DES.DES_Decrypt(encrypted))
    End Sub

    <Fact>
    Public Sub TripleDESComesBackOnlyWithTheSameSalt()
        Dim encrypted As Byte() = Crypt.TripleDES.EncryptBuffer(Sample, "salt")
        Assert.Equal(Sample, Crypt.TripleDES.DecryptBuffer(encrypted, "salt"))
        ' A wrong salt may either throw CryptographicException or give other bytes; the empty
        ' Catch lets the fact pass in both cases.
        Try
            Assert.NotEqual(Sample, Crypt.TripleDES.DecryptBuffer(encrypted, "other"))
        Catch ex As Security.Cryptography.CryptographicException
        End Try
    End Sub

    <Fact>
    Public Sub MD5GivesTheKnownDigest()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", Crypt.MD5.MD5Hash("abc"))
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", Crypt.MD5.MD5Hash("abc", Crypt.MD5.MD5Format.Upper))
        ' MD5Hash returns an empty string for empty text, while MD5HashBack still hashes it.
        Assert.Equal("", Crypt.MD5.MD5Hash(""))
        Assert.Equal("d41d8cd98f00b204e9800998ecf8427e", Crypt.MD5.MD5HashBack(""))
    End Sub

    <Fact>
    Public Sub XORComesBackWithALongKey()
        Dim encrypted As String = Crypt.XOREncrypt.XOR_encrypt("Grüße", "secret")
        Assert.NotEqual("Grüße", encrypted)
        Assert.Equal("Grüße", Crypt.XOREncrypt.XOR_encrypt(encrypted, "secret"))
    End Sub

    <Fact>
    Public Sub BlowFishComesBack()
        ' Sample is cloned because Encrypt may change the buffer in place.
        Dim encrypted As Byte() = Crypt.BlowFish.Encrypt(CType(Sample.Clone(), Byte()), "secretkey")
        Assert.NotEqual(Sample, encrypted)
        Assert.Equal(Sample, Crypt.BlowFish.Decrypt(encrypted, "secretkey"))
    End Sub

    <Fact>
    Public Sub BlowFishGivesAnEmptyArrayAndLeavesTheBufferForAPartialBlock()
        ' Twelve bytes are one and a half blocks.
        Dim buffer As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}
        Assert.Empty(Crypt.BlowFish.Encrypt(buffer, "secretkey"))
        Assert.Equal(New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12}, buffer)
    End Sub

    <Fact>
    Public Sub NinjaToolsStringComesBack()
        Dim encrypted As String = Crypt.NinjaToolsXWCG.EncryptString("Grüße", "salt")
        Assert.NotEqual("Grüße", encrypted)
        Assert.Equal("Grüße", Crypt.NinjaToolsXWCG.DecryptString(encrypted, "salt"))
    End Sub

    <Fact>
    Public Sub NinjaToolsBufferOfAnyLengthComesBack()
        ' Eleven bytes is not a multiple of 8, since the Ninja buffer jobs need no whole blocks.
        Dim buffer As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11}
        Assert.Equal(buffer, Crypt.NinjaToolsXWCG.DecryptBuffer(Crypt.NinjaToolsXWCG.EncryptBuffer(buffer, "salt"), "salt"))
    End Sub

    <Fact>
    Public Sub AESGivesWholeBlocksAndTheSameResultForTheSameText()
        Dim aes As New Crypt.AES
        Dim first As String = aes.Ecrypt____TODO("Hello")
        Assert.NotEqual(first, aes.Ecrypt____TODO("Hello wörld"))
        ' The same text on the same instance must give the same ciphertext.
        Assert.Equal(first, aes.Ecrypt____TODO("Hello"))
        Assert.Equal(0, Convert.FromBase64String(first).Length Mod 16)
        Assert.Equal(0, Convert.FromBase64String(aes.Ecrypt____TODO("Hello wörld")).Length Mod 16)
    End Sub
End Class
