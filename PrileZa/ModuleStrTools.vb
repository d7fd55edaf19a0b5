''' <summary>
''' Text to and from the bytes of a code page (WideCharToMultiByte / MultiByteToWideChar).
''' </summary>
Public Module ModuleStrTools
    Public Function myWideCharToMultiByte(ByVal TmpStr As String, ByVal TmpCodePage As Integer) As Byte()
        Return Text.Encoding.GetEncoding(TmpCodePage).GetBytes(TmpStr)
    End Function

    Public Function myMultiByteToWideChar(ByVal TmpBytes As Byte(), ByVal TmpCodePage As Integer) As String
        Return Text.Encoding.GetEncoding(TmpCodePage).GetString(TmpBytes)
    End Function
End Module
