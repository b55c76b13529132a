' Blowfish for Crypt.BlowFish: the buffer is encrypted or decrypted in place, 8-byte block by block,
' by BouncyCastle's Blowfish engine. A partial block, or a key outside 4 to 56 bytes, raises before the buffer is changed.
Public Class Blowfish
    Private Key As Byte()

    Public Function cv_BytesFromString(inString As String) As Byte()
        Return System.Text.Encoding.UTF8.GetBytes(inString)
    End Function

    Public Sub blf_KeyInit(keyBytes As Byte())
        Key = keyBytes
    End Sub

    Public Sub blf_EncryptBytes(bytes As Byte())
        Transform(bytes, True)
    End Sub

    Public Sub blf_DecryptBytes(bytes As Byte())
        Transform(bytes, False)
    End Sub

    Private Sub Transform(bytes As Byte(), encrypt As Boolean)
        Dim Engine As New Org.BouncyCastle.Crypto.Engines.BlowfishEngine
        Engine.Init(encrypt, New Org.BouncyCastle.Crypto.Parameters.KeyParameter(Key))
        If bytes.Length Mod 8 <> 0 Then Throw New ArgumentException("Blowfish takes whole 8-byte blocks", NameOf(bytes))
        For i As Integer = 0 To bytes.Length - 1 Step 8
            Engine.ProcessBlock(bytes, i, bytes, i)
        Next
    End Sub
End Class
