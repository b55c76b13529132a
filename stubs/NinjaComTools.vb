' Stand-in for the NinjaTools COM library (there is no COM here): Blowfish keyed by the salt (StubCipher),
' buffers kept at their size, strings from their UTF-8 bytes to Base64 text.
Namespace NinjaTools
    Public Enum BufferCryptType
        bctBlowFish
    End Enum

    Public Class NinjaComTools
        Public Function EncryptString(PlainStr As String, SaltKey As String) As String
            Return Convert.ToBase64String(StubCipher.BlowfishCfb(Text.Encoding.UTF8.GetBytes(PlainStr), SaltKey, True))
        End Function

        Public Function DecryptString(EncryptedStr As String, SaltKey As String) As String
            Return Text.Encoding.UTF8.GetString(StubCipher.BlowfishCfb(Convert.FromBase64String(EncryptedStr), SaltKey, False))
        End Function

        Public Function EncryptBuffer(inBuff As Byte(), outBuff As Byte(), salt As String, type As BufferCryptType) As Boolean
            StubCipher.BlowfishCfb(inBuff, salt, True).CopyTo(outBuff, 0)
            Return True
        End Function

        Public Function DecryptBuffer(inBuff As Byte(), outBuff As Byte(), salt As String, type As BufferCryptType) As Boolean
            StubCipher.BlowfishCfb(inBuff, salt, False).CopyTo(outBuff, 0)
            Return True
        End Function
    End Class
End Namespace
