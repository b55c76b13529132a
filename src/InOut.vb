' Conversions between text and bytes, in the encoding given.
Public Class InOut
    Public Shared Function StringToByteArray(inString As String, encoding As System.Text.Encoding) As Byte()
        Return encoding.GetBytes(inString)
    End Function

    Public Shared Function ByteArrayToString(inBytes As Byte(), encoding As System.Text.Encoding) As String
        Return encoding.GetString(inBytes)
    End Function
End Class
