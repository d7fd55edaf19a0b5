' Writes and reads whole text files in an explicit encoding, converting between strings and bytes
' in its code page through ModuleStrTools, except that UTF-16 reads decode directly. Both methods
' return "" on success and the exception message on failure instead of throwing.
Imports System.IO
Imports System.Text

Public Class ClassFileTools
#Region "读写文本到文件，自动转换编码"
    ''' <summary>
    ''' 以指定编码方式保存文本到指定文件
    ''' </summary>
    ''' <param name="Path">文件路径</param>
    ''' <param name="TmpStr">待保存字符串</param>
    ''' <param name="Append">是否追加模式，=True=是追加模式，文件不存在时创建新文件,=False=是覆盖方式，文件存在将改写文件，文件不存在时创建新文件</param>
    ''' <param name="Encoder">保存编码方式</param>
    ''' <returns>返回值如果＝""时成功，否则失败</returns>
    Public Function WriteAllText(ByVal Path As String, ByVal TmpStr As String, ByVal Append As Boolean, ByVal Encoder As Encoding) As String
        Try
            Dim TmpByte() As Byte = ModuleStrTools.myWideCharToMultiByte(TmpStr, Encoder.CodePage)

            Dim SFs As System.IO.FileStream
            Dim TmpFileMode As FileMode = FileMode.Create

            ' Appends only when the file already exists; otherwise FileMode.Create makes a new
            ' file or truncates an existing one.
            If Append AndAlso File.Exists(Path) Then TmpFileMode = FileMode.Append
            SFs = New System.IO.FileStream(Path, TmpFileMode, FileAccess.Write)
            SFs.Write(TmpByte, 0, TmpByte.Length)
            SFs.Close()
            WriteAllText = ""
        Catch ex As Exception
            WriteAllText = ex.Message
        End Try

    End Function
    ''' <summary>
    ''' 读取指定编码文件内容,
    ''' </summary>
    ''' <param name="Path">文件路径</param>
    ''' <param name="TmpStr">返回以Unicode编码的字符串</param>
    ''' <param name="Encoder">指定当前文件数据原有编码格式</param>
    ''' <returns>返回值如果=""时成功，否则取错误文本</returns>
    Public Function ReadAllText(ByVal Path As String, ByRef TmpStr As String, ByVal Encoder As Encoding) As String
        Dim TmpByte() As Byte
        Try

            Dim SFs As System.IO.FileStream

            SFs = New System.IO.FileStream(Path, FileMode.Open, FileAccess.Read)
            ' The whole file is read into one buffer; an empty file gives an empty array, since
            ' ReDim to -1 yields no elements.
            ReDim TmpByte(SFs.Length - 1)
            SFs.Read(TmpByte, 0, TmpByte.Length)
            SFs.Close()

            ' Only the code page is compared, so any UTF-16 little-endian Encoding instance takes
            ' the direct decoding path.
            If Encoder.CodePage = Encoding.Unicode.CodePage Then
                TmpStr = Encoding.Unicode.GetString(TmpByte)
            Else
                TmpStr = ModuleStrTools.myMultiByteToWideChar(TmpByte, Encoder.CodePage)
            End If

            ReadAllText = ""
        Catch ex As Exception
            ' On failure TmpStr is left as the caller passed it, so callers must check the
            ' returned text before using it.
            ReadAllText = ex.Message
        End Try
    End Function
#End Region
End Class
