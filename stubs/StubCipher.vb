' Part of the stand-ins in stubs/: Blowfish keyed by the SHA-256 of the salt's UTF-8 bytes (so any salt
' makes a key of a length Blowfish takes), in 8-bit CFB mode so that the output keeps the input's size,
' handed on to BouncyCastle.
Friend Module StubCipher
    Friend Function BlowfishCfb(data As Byte(), salt As String, encrypt As Boolean) As Byte()
        Dim Key As Byte() = System.Security.Cryptography.SHA256.HashData(System.Text.Encoding.UTF8.GetBytes(salt))
        Dim Cipher As New Org.BouncyCastle.Crypto.BufferedBlockCipher(
            New Org.BouncyCastle.Crypto.Modes.CfbBlockCipher(New Org.BouncyCastle.Crypto.Engines.BlowfishEngine, 8))
        Cipher.Init(encrypt, New Org.BouncyCastle.Crypto.Parameters.ParametersWithIV(
            New Org.BouncyCastle.Crypto.Parameters.KeyParameter(Key), New Byte(7) {}))
        Return Cipher.DoFinal(data)
    End Function
End Module
