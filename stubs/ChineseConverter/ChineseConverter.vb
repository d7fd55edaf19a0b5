' Stand-in for Microsoft's ChineseConverter (Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter),
' which no registry serves. Convert hands the work to Debian's OpenCC library (package libopencc1.1,
' configurations t2s.json / s2t.json) by P/Invoke, passing UTF-8 text.
Namespace Global.Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter

    Public Enum ChineseConversionDirection
        TraditionalToSimplified
        SimplifiedToTraditional
    End Enum

    Public NotInheritable Class ChineseConverter

        Private Declare Ansi Function opencc_open Lib "libopencc.so.1.1" (ByVal configFileName As String) As IntPtr
        Private Declare Function opencc_convert_utf8 Lib "libopencc.so.1.1" (ByVal opencc As IntPtr, ByVal input As Byte(), ByVal length As UIntPtr) As IntPtr
        Private Declare Sub opencc_convert_utf8_free Lib "libopencc.so.1.1" (ByVal str As IntPtr)

        ''' <summary>OpenCC converters, opened once and kept for the life of the process (the callers convert every song and singer name).</summary>
        Private Shared ReadOnly TmpT2s As IntPtr = opencc_open("t2s.json")
        Private Shared ReadOnly TmpS2t As IntPtr = opencc_open("s2t.json")

        ''' <summary>Converts text between traditional and simplified Chinese with OpenCC.</summary>
        Public Shared Function Convert(ByVal text As String, ByVal direction As ChineseConversionDirection) As String
            Dim TmpHandle As IntPtr = If(direction = ChineseConversionDirection.TraditionalToSimplified, TmpT2s, TmpS2t)
            If TmpHandle = New IntPtr(-1) Then Throw New InvalidOperationException("OpenCC configuration not found")
            Dim TmpIn() As Byte = System.Text.Encoding.UTF8.GetBytes(text)
            Dim TmpOut As IntPtr = opencc_convert_utf8(TmpHandle, TmpIn, New UIntPtr(CUInt(TmpIn.Length)))
            Dim TmpLen As Integer = 0
            Do While System.Runtime.InteropServices.Marshal.ReadByte(TmpOut, TmpLen) <> 0
                TmpLen += 1
            Loop
            Dim TmpBytes(TmpLen - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(TmpOut, TmpBytes, 0, TmpLen)
            opencc_convert_utf8_free(TmpOut)
            Return System.Text.Encoding.UTF8.GetString(TmpBytes)
        End Function

    End Class

End Namespace
