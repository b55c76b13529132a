''' <summary>
''' Groups separate cipher and hash helpers as nested classes that share no state with each other.
''' String helpers turn text into bytes, transform the bytes and carry ciphertext as Base64, while
''' buffer helpers take and return byte arrays. The first region copies data into unmanaged memory
''' and passes it to DgDllImporter. The other helpers rely on the framework's AES, DES, TripleDES
''' and MD5 providers or on the HelpersBrileVia and NinjaTools classes. Decrypting needs the same
''' key material used to encrypt: the salt argument where a method takes one, otherwise the class's
''' fixed key and IV fields.
''' </summary>
Public Class Crypt

#Region "Delphi Tools Library (032)"
    Public Class DgTools____OBSOLETE
        ''' <summary>
        ''' Returns False and leaves BufOut untouched unless BufIn is non-empty and exactly as long
        ''' as BufOut, so the caller must size BufOut first. A Nothing buffer throws at the Length
        ''' call.
        ''' </summary>
        Public Shared Function DgEncryptBuffer(BufIn As Byte(), BufOut As Byte(), Salt As String) As Boolean

            Dim SizeIn As Integer = BufIn.Length()
            Dim SizeOut As Integer = BufOut.Length()

            Dim Result As Boolean = False

            If (SizeIn > 0) And (SizeIn = SizeOut) Then
                ' Allocate the unmanaged memory
                Dim IntPtrIn As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(SizeIn)
                Dim IntPtrOut As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(SizeIn)
                ' The salt goes to the native side as a null-terminated ANSI copy, so characters
                ' outside the ANSI code page do not survive unchanged.
                Dim IntPtrSalt As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(Salt)
                ' Copy the byte array to the unmanaged memory
                Runtime.InteropServices.Marshal.Copy(BufIn, 0, IntPtrIn, BufIn.Length)

                Result = DgDllImporter.DgDllEncryptBuffer(IntPtrIn, IntPtrOut, SizeIn, IntPtrSalt)

                ' Copy the unmanaged memory to the byte array
                Runtime.InteropServices.Marshal.Copy(IntPtrOut, BufOut, 0, SizeIn)

                ' Free the unmanaged memory.
                Runtime.InteropServices.Marshal.FreeHGlobal(IntPtrIn)
                Runtime.InteropServices.Marshal.FreeHGlobal(IntPtrOut)
                Runtime.InteropServices.Marshal.FreeHGlobal(IntPtrSalt)
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Mirrors DgEncryptBuffer step for step and keeps its size rule. Only the native entry
        ''' point differs.
        ''' </summary>
        Public Shared Function DgDecryptBuffer(BufIn As Byte(), BufOut As Byte(), Salt As String) As Boolean
            Dim SizeIn As Integer = BufIn.Length()
            Dim SizeOut As Integer = BufOut.Length()

            Dim Result As Boolean = False

            If (SizeIn > 0) And (SizeIn = SizeOut) Then
                ' Allocate the unmanaged memory
                Dim IntPtrIn As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(SizeIn)
                Dim IntPtrOut As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(SizeIn)
                Dim IntPtrSalt As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(Salt)
                ' Copy the byte array to the unmanaged memory
                Runtime.InteropServices.Marshal.Copy(BufIn, 0, IntPtrIn, BufIn.Length)

                Result = DgDllImporter.DgDllDecryptBuffer(IntPtrIn, IntPtrOut, SizeIn, IntPtrSalt)

                ' Copy the unmanaged memory to the byte array
                Runtime.InteropServices.Marshal.Copy(IntPtrOut, BufOut, 0, SizeIn)

                ' Free the unmanaged memory.
                Runtime.InteropServices.Marshal.FreeHGlobal(IntPtrIn)
                Runtime.InteropServices.Marshal.FreeHGlobal(IntPtrOut)
                Runtime.InteropServices.Marshal.FreeHGlobal(IntPtrSalt)
            End If

            Return Result
        End Function

        Public Shared Function EncryptString(inString As String, salt As String) As String
            Dim OutString As String = ""
            ' VB string comparison treats Nothing as equal to "", so both Nothing and empty input
            ' skip encryption and return "".
            If inString > "" Then
                Dim bufIn As Byte() = InOut.StringToByteArray(inString, System.Text.Encoding.UTF8)
                ' The output buffer matches the UTF-8 byte count because DgEncryptBuffer rejects
                ' unequal sizes. For example, 5 input bytes give 5 output bytes, which become 8
                ' Base64 characters.
                Dim bufOut(bufIn.Length() - 1) As Byte

                If DgEncryptBuffer(bufIn, bufOut, salt) Then
                    OutString = System.Convert.ToBase64String(bufOut)
                End If
            End If
            Return OutString
        End Function

        ''' <summary>
        ''' Returns "" for empty input, for a native failure, and for any exception, so callers
        ''' cannot tell a failed decrypt from an empty result.
        ''' </summary>
        Public Shared Function DecryptString(inString As String, salt As String) As String
            Dim OutString As String = ""
            If inString > "" Then
                Try
                    ' Text that is not valid Base64 throws here, and the empty Catch turns that
                    ' into a "" return.
                    Dim bufIn As Byte() = System.Convert.FromBase64String(inString)
                    Dim bufOut(bufIn.Length() - 1) As Byte

                    If DgDecryptBuffer(bufIn, bufOut, salt) Then
                        OutString = InOut.ByteArrayToString(bufOut, System.Text.Encoding.UTF8)
                    End If
                Catch ex As Exception

                End Try
            End If
            Return OutString
        End Function

    End Class

#End Region

    Public Class AES
        ' Key placeholder (128-bit)
        Private Shared KEY_128() As Byte = {&H10, &H20, &H30, &H40, &H50, &H60, &H70, &H80, &H90, &HA0, &HB0, &HC0, &HD0, &HE0, &HF0, &H0}
        ''' <summary>
        ''' The 16-byte key and this 16-byte IV are fixed for every call, so equal inputs always
        ''' give equal ciphertext.
        ''' </summary>
        Private Shared IV_128() As Byte = {&H0, &H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, &HA, &HB, &HC, &HD, &HE, &HF}
        ''' <summary>
        ''' This is an instance method, unlike the other helpers, so callers need an AES object. An
        ''' empty string returns "" without touching the cipher.
        ''' </summary>
        Public Function Ecrypt____TODO(inStr As String) As String
            If inStr = "" Then Return ""

            Dim cryptoProvAES As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
            Dim inBuff As Byte() = System.Text.Encoding.UTF8.GetBytes(inStr)
            ' Aes.Create defaults to CBC with PKCS7 padding, so output grows to the next 16-byte
            ' multiple. For example, 5 UTF-8 bytes become 16 bytes (24 Base64 characters), and
            ' exactly 16 bytes become 32 because a full padding block is added.
            Return Convert.ToBase64String(cryptoProvAES.CreateEncryptor(KEY_128, IV_128).TransformFinalBlock(inBuff, 0, inBuff.Length))
        End Function
    End Class

    Public Class DES

        '/////////////////////////////////////////////////////////////////////////////////////////////
        '/////////////////////////////////////////////////////////////////////////////////////////////
        '///  NO MORE USING THIS CODE.....SEE BELOW IMPROVED CODE
        '/////////////////////////////////////////////////////////////////////////////////////////////
        '/////////////////////////////////////////////////////////////////////////////////////////////
        ' Key placeholder (64-bit)
        Private Shared KEY_64() As Byte = {&H10, &H20, &H30, &H40, &H50, &H60, &H70, &H80}
        ''' <summary>
        ''' DES takes this 8-byte IV together with the 8-byte key above, and both are shared by
        ''' DES_Encrypt and DES_Decrypt.
        ''' </summary>
        Private Shared IV_64() As Byte = {&H0, &H1, &H2, &H3, &H4, &H5, &H6, &H7}
        Public Shared Function DES_Encrypt(value As String) As String
            Dim outValue As String = ""

            If value <> "" Then
                Dim cryptoProvDES As New System.Security.Cryptography.DESCryptoServiceProvider
                Dim ms As New IO.MemoryStream
                Dim cs As New System.Security.Cryptography.CryptoStream(ms, cryptoProvDES.CreateEncryptor(KEY_64, IV_64), System.Security.Cryptography.CryptoStreamMode.Write)
                ' StreamWriter writes the string as UTF-8 without a byte-order mark, and
                ' DES_Decrypt's StreamReader reads it back the same way.
                Dim sw As New IO.StreamWriter(cs)
                sw.Write(value)
                sw.Flush()
                ' sw.Flush pushes the characters into the CryptoStream. FlushFinalBlock then pads
                ' and writes the last block; without it the tail of the ciphertext would be
                ' missing. For example, "hello" gives 8 bytes and "12345678" gives 16.
                cs.FlushFinalBlock()
                ms.Flush()

                ' GetBuffer can return a larger backing array than the written data, so only the
                ' first ms.Length bytes are encoded.
                outValue = Convert.ToBase64String(ms.GetBuffer(), 0, CInt(ms.Length))
            End If

            Return outValue
        End Function

        Public Shared Function DES_Decrypt(value As String) As String
            Dim outValue As String = ""

            If value <> "" Then
                Dim cryptoProvDES As New System.Security.Cryptography.DESCryptoServiceProvider
                ' No Try block here, so malformed Base64 or bad padding surfaces to the caller as
                ' an exception.
                Dim buffer As Byte() = Convert.FromBase64String(value)
                Dim ms As New IO.MemoryStream(buffer)

                Dim cs As New System.Security.Cryptography.CryptoStream(ms, cryptoProvDES.CreateDecryptor(KEY_64, IV_64), System.Security.Cryptography.CryptoStreamMode.Read)
                Dim sr As New IO.StreamReader(cs)

                outValue = sr.ReadToEnd()
            End If

            Return outValue
        End Function
    End Class

    Public Class TripleDES
        ''' <summary>
        ''' The key is the 16-byte MD5 of the salt's UTF-8 bytes, which TripleDES takes as a two-key
        ''' key. The same salt therefore always yields the same key, and DecryptBuffer must get that
        ''' salt.
        ''' </summary>
        Public Shared Function EncryptBuffer(ByVal inBuff() As Byte, salt As String) As Byte()
            Dim HashMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim KeyByte As Byte()

            KeyByte = HashMD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            HashMD5.Clear()
            Dim TDes As New System.Security.Cryptography.TripleDESCryptoServiceProvider
            TDes.Key = KeyByte
            ' ECB mode uses no IV, so each 8-byte block is enciphered on its own. PKCS7 pads, for
            ' example, 10 input bytes to 16 and 8 bytes to 16.
            TDes.Mode = Security.Cryptography.CipherMode.ECB
            TDes.Padding = Security.Cryptography.PaddingMode.PKCS7

            Dim TransForm As System.Security.Cryptography.ICryptoTransform
            TransForm = TDes.CreateEncryptor()
            Dim outBuff() As Byte
            outBuff = TransForm.TransformFinalBlock(inBuff, 0, inBuff.Length)
            TDes.Clear()

            Return outBuff
        End Function

        ''' <summary>
        ''' Reverses EncryptBuffer with the same key derivation. A wrong salt normally fails the
        ''' PKCS7 padding check and throws from TransformFinalBlock.
        ''' </summary>
        Public Shared Function DecryptBuffer(ByVal inBuff() As Byte, salt As String) As Byte()
            Dim HashMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim KeyByte As Byte()

            'Mengunakan hash MD5 Untuk Mendapatkan Scure Key (Hashing)
            KeyByte = HashMD5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            HashMD5.Clear()

            Dim TDes As New System.Security.Cryptography.TripleDESCryptoServiceProvider
            TDes.Key = KeyByte
            TDes.Mode = Security.Cryptography.CipherMode.ECB
            TDes.Padding = Security.Cryptography.PaddingMode.PKCS7

            Dim TransForm As System.Security.Cryptography.ICryptoTransform
            TransForm = TDes.CreateDecryptor()
            Dim outBuff() As Byte

            outBuff = TransForm.TransformFinalBlock(inBuff, 0, inBuff.Length)
            TDes.Clear()

            Return outBuff
        End Function
    End Class


    Public Class MD5
        ''' <summary>
        ''' Hashes the string's ASCII bytes into 32 hex characters. Any character outside ASCII is
        ''' encoded as '?', so such strings can collide.
        ''' </summary>
        Public Shared Function MD5Hash(inString As String, Optional format As MD5Format = MD5Format.NotSet) As String
            ' VB treats Nothing as equal to "", so both return "" instead of a hash.
            If inString = "" Then Return ""

            Dim data() As Byte
            data = System.Text.Encoding.ASCII.GetBytes(inString)
            Dim Md5Provider As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim result() As Byte = Md5Provider.ComputeHash(data)

            Dim sbuilder As New System.Text.StringBuilder

            For Each c As Byte In result
                ' The "x2" format already gives lowercase, zero-padded hex. For example, byte 10
                ' becomes "0a", so MD5Format.Lower changes nothing and only Upper alters the
                ' result.
                sbuilder.Append(c.ToString("x2"))
            Next

            Dim outString As String = sbuilder.ToString()
            If format = MD5Format.Lower Then
                outString = outString.ToLower()
            ElseIf format = MD5Format.Upper Then
                outString = outString.ToUpper()
            End If

            Return outString
        End Function

        ''' <summary>
        ''' Same as MD5Hash but without the empty check. An empty string is hashed normally, and
        ''' Nothing reaches Encoding.GetBytes, which throws.
        ''' </summary>
        Public Shared Function MD5HashBack(inString As String, Optional format As MD5Format = MD5Format.NotSet) As String
            Dim data() As Byte
            data = System.Text.Encoding.ASCII.GetBytes(inString)
            Dim Md5Provider As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim result() As Byte = Md5Provider.ComputeHash(data)

            Dim sbuilder As New System.Text.StringBuilder

            For Each c As Byte In result
                sbuilder.Append(c.ToString("x2"))
            Next

            Dim outString As String = sbuilder.ToString()
            If format = MD5Format.Lower Then
                outString = outString.ToLower()
            ElseIf format = MD5Format.Upper Then
                outString = outString.ToUpper()
            End If

            Return outString
        End Function

        ''' <summary>
        ''' NotSet leaves the lowercase output from "x2" as it is.
        ''' </summary>
        Public Enum MD5Format
            NotSet
            Lower
            Upper
        End Enum
    End Class

    Public Class XOREncrypt
        Shared Sub New()
            ' Chr and Asc use the ANSI code page, which .NET holds only once registered
            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        End Sub

        ' Simple Substitution Cipher
        Public Shared Function XOR_encrypt(inString As String, key As String) As String

            ' The key folds into one byte: each character code is added and reduced mod 256. For
            ' example, "AB" gives (65 + 66) mod 256 = 131, and every input character's code is
            ' XORed with 131.
            Dim code As System.Text.StringBuilder = New System.Text.StringBuilder
            Dim _key As Integer = 0

            ' An empty key leaves _key at 0, so each character is XORed with 0. A Nothing key
            ' throws at key.Length.
            For i As Integer = 0 To key.Length - 1
                _key = (_key + Asc(key.Substring(i, 1))) Mod 256
            Next

            ' Len returns 0 for Nothing or "", so such input yields "". XORing a code twice with
            ' the same byte restores it, which lets a second call with the same key reverse the
            ' first.
            For i As Integer = 1 To Len(inString)
                code.Append(Chr(_key Xor Asc(Mid(inString, i, 1))))
            Next

            Return code.ToString
        End Function
    End Class

    Public Class BlowFish
        ''' <summary>
        ''' Decrypts a byte buffer using BlowFish
        ''' </summary>
        ''' <param name="inBytes">Byte array to decrypt</param>
        ''' <param name="saltKey">Salt key</param>
        ''' <returns>Decrypted byte array or Empty byte array</returns>
        ''' <remarks></remarks>
        Public Shared Function Decrypt(inBytes As Byte(), saltKey As String) As Byte()
            ' Starts as an empty array so that any exception below returns zero bytes. An empty
            ' input also comes back empty, so a zero length is not proof of failure.
            Dim outBytes() As Byte = {}
            Dim bf As HelpersBrileVia.Blowfish = New HelpersBrileVia.Blowfish

            Try
                ' Create the blowfish key
                Dim keybyte() As Byte = bf.cv_BytesFromString(saltKey)

                ' Initialize the blowfish key
                bf.blf_KeyInit(keybyte)

                ' Decrypt the string passed to the function
                bf.blf_DecryptBytes(inBytes)

                ' The returned array is the same object as inBytes, so the caller's input array
                ' and the result are one array.
                outBytes = inBytes

            Catch ex As Exception
            End Try
            ' Return the string to the caller
            Return outBytes
        End Function

        ''' <summary>
        ''' Encrypts a byte buffer using BlowFish
        ''' </summary>
        ''' <param name="inBytes">Byte array to encrypt</param>
        ''' <param name="saltKey">Salt key</param>
        ''' <returns>Encrypted byte array or Empty byte array</returns>
        ''' <remarks></remarks>
        Public Shared Function Encrypt(inBytes As Byte(), saltKey As String) As Byte()
            ' Follows Decrypt in the same order: build the key from the salt, initialise, then
            ' transform. It returns an empty array if any step throws.
            Dim outBytes() As Byte = {}
            Dim bf As HelpersBrileVia.Blowfish = New HelpersBrileVia.Blowfish

            Try
                ' Create the blowfish key
                Dim keybyte() As Byte = bf.cv_BytesFromString(saltKey)

                ' Initialize the blowfish key
                bf.blf_KeyInit(keybyte)

                ' Encrypt the string passed to the function
                bf.blf_EncryptBytes(inBytes)

                ' As in Decrypt, the result is the caller's own inBytes array rather than a copy.
                outBytes = inBytes

            Catch ex As Exception
            End Try
            ' Return the string to the caller
            Return outBytes
        End Function
    End Class


#Region "Ninja..TOOLS"

    ''' <summary>
    ''' Every call creates a new NinjaComTools and forwards to it, so nothing is kept between calls.
    ''' </summary>
    Public Class NinjaToolsXWCG
        Public Shared Function EncryptString(PlainStr As String, SaltKey As String) As String
            Dim comTools As New NinjaTools.NinjaComTools
            Return comTools.EncryptString(PlainStr, SaltKey)
        End Function

        Public Shared Function DecryptString(EncryptedStr As String, SaltKey As String) As String
            Dim comTools As New NinjaTools.NinjaComTools
            Return comTools.DecryptString(EncryptedStr, SaltKey)
        End Function

        Public Shared Function EncryptBuffer(ByVal inBuff() As Byte, salt As String) As Byte()
            Dim comTools As New NinjaTools.NinjaComTools
            ' The output buffer is exactly as long as the input. A Nothing input throws here
            ' before NinjaComTools is reached.
            Dim outBuff(inBuff.Length - 1) As Byte
            Dim result As Boolean = comTools.EncryptBuffer(inBuff, outBuff, salt, NinjaTools.BufferCryptType.bctBlowFish)
            ' A False result from NinjaComTools becomes an empty array, so callers test Length
            ' rather than catch an exception.
            Return If(result, outBuff, New Byte() {})
        End Function

        Public Shared Function DecryptBuffer(ByVal inBuff() As Byte, salt As String) As Byte()
            Dim comTools As New NinjaTools.NinjaComTools
            Dim outBuff(inBuff.Length - 1) As Byte
            Dim result As Boolean = comTools.DecryptBuffer(inBuff, outBuff, salt, NinjaTools.BufferCryptType.bctBlowFish)
            Return If(result, outBuff, New Byte() {})
        End Function
    End Class

#End Region

End Class
