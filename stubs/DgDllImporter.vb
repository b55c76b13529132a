' Stand-in for the import of the Delphi tools library, a Windows DLL that can't be had here.
' It encrypts or decrypts Size bytes at BufIn into BufOut with Blowfish keyed by the ANSI salt (StubCipher),
' and returns False for an empty salt.
Public Class DgDllImporter
    Public Shared Function DgDllEncryptBuffer(BufIn As IntPtr, BufOut As IntPtr, Size As Integer, Salt As IntPtr) As Boolean
        Return Transform(BufIn, BufOut, Size, Salt, True)
    End Function

    Public Shared Function DgDllDecryptBuffer(BufIn As IntPtr, BufOut As IntPtr, Size As Integer, Salt As IntPtr) As Boolean
        Return Transform(BufIn, BufOut, Size, Salt, False)
    End Function

    Private Shared Function Transform(BufIn As IntPtr, BufOut As IntPtr, Size As Integer, Salt As IntPtr, Encrypt As Boolean) As Boolean
        Dim SaltString As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(Salt)
        If SaltString = "" Then Return False

        Dim Data(Size - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(BufIn, Data, 0, Size)
        Runtime.InteropServices.Marshal.Copy(StubCipher.BlowfishCfb(Data, SaltString, Encrypt), 0, BufOut, Size)
        Return True
    End Function
End Class
