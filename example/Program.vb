' The library's example: runs every job of Crypt on a text and a key from the command line.
Module Program
    Sub Main(args As String())
        ' With fewer than two arguments, indexing args raises IndexOutOfRangeException.
        Dim plainText As String = args(0), key As String = args(1)
        ' These UTF-8 bytes feed TripleDES, the padded BlowFish block and the Ninja buffer.
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(plainText)

        Dim dg As String = Crypt.DgTools____OBSOLETE.EncryptString(plainText, key)
        Console.WriteLine($"DgTools:     {dg} -> {Crypt.DgTools____OBSOLETE.DecryptString(dg, key)}")
        Dim des As String = Crypt.DES.DES_Encrypt(plainText)
        Console.WriteLine($"DES:         {des} -> {Crypt.DES.DES_Decrypt(des)}")
        Dim tdes As Byte() = Crypt.TripleDES.EncryptBuffer(bytes, key)
        Console.WriteLine($"TripleDES:   {Convert.ToBase64String(tdes)} -> {Text.Encoding.UTF8.GetString(Crypt.TripleDES.DecryptBuffer(tdes, key))}")
        Console.WriteLine($"MD5:         {Crypt.MD5.MD5Hash(plainText)}")
        Dim xored As String = Crypt.XOREncrypt.XOR_encrypt(plainText, key)
        ' The XOR result is shown as Base64 of its UTF-8 bytes, and a second XOR_encrypt with the
        ' same key turns it back.
        Console.WriteLine($"XOR:         {Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(xored))} -> {Crypt.XOREncrypt.XOR_encrypt(xored, key)}")
        ' BlowFish works in place on whole 8-byte blocks: the text's bytes padded with zeros
        Dim block(((bytes.Length + 7) \ 8) * 8 - 1) As Byte
        ' An 11-byte text gives a block of (11 + 7) \ 8 * 8 = 16 bytes, the last five of them
        ' zeros; an empty text gives an empty block.
        bytes.CopyTo(block, 0)
        Dim bf As Byte() = Crypt.BlowFish.Encrypt(block, key)
        If bf.Length = 0 Then
            Console.WriteLine("BlowFish:    empty (the key must be 4 to 56 bytes)")
        Else
            ' TrimEnd(Chr(0)) strips the zero padding, and with it any zero characters the text
            ' itself ended with.
            Console.WriteLine($"BlowFish:    {Convert.ToBase64String(bf)} -> {Text.Encoding.UTF8.GetString(Crypt.BlowFish.Decrypt(bf, key)).TrimEnd(Chr(0))}")
        End If
        Dim ninja As String = Crypt.NinjaToolsXWCG.EncryptString(plainText, key)
        Console.WriteLine($"Ninja text:  {ninja} -> {Crypt.NinjaToolsXWCG.DecryptString(ninja, key)}")
        Dim ninjaBuff As Byte() = Crypt.NinjaToolsXWCG.EncryptBuffer(bytes, key)
        Console.WriteLine($"Ninja bytes: {Convert.ToBase64String(ninjaBuff)} -> {Text.Encoding.UTF8.GetString(Crypt.NinjaToolsXWCG.DecryptBuffer(ninjaBuff, key))}")
        ' AES is only encrypted here; no key is passed and nothing is decrypted.
        Console.WriteLine($"AES:         {New Crypt.AES().Ecrypt____TODO(plainText)}")
    End Sub
End Module
