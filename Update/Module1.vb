''' <summary>
''' Updates a program in place from a folder named in a key=value settings file, then starts a
''' program again. Main reads the settings through LoadTextFile, which picks a decoder from the
''' first two bytes that GetTextFileCode inspects, splits them with SplitIniStr, lists the source
''' folder with GetFileName and prints sizes with BytesToStr. The save routines reuse the same byte
''' test so that rewriting an existing file keeps the encoding it already had. IsLf and GetDirName
''' are standalone file queries. No state is shared between routines, and each opens and closes its
''' own files.
''' </summary>
Module Module1
    ''' <summary>
    ''' Reads update3.upd beside this program (Path= the folder of the new version, Run= the program
    ''' to start again), copies every file of that folder into this one, listing each with its size,
    ''' and starts Run. The updater's own file is not copied over itself while it runs.
    ''' </summary>
    Sub Main()
        Dim TmpPath As String = My.Application.Info.DirectoryPath
        Dim TmpIni(,) As String = Nothing
        Dim TmpFiles() As String = Nothing
        Dim TmpNewPath As String = ""
        Dim TmpRun As String = ""
        Dim i As Integer

        ' The loop bound is the last row index that SplitIniStr returns, so every line is visited.
        ' A missing settings file yields empty text and one empty row, so neither value is set.
        ' Keys are trimmed and compared in upper case, and when a key repeats, the later line
        ' wins.
        For i = 0 To SplitIniStr(LoadTextFile(TmpPath, "update3.upd"), "=", TmpIni)
            Select Case TmpIni(i, 0).Trim.ToUpper
                Case "PATH"
                    TmpNewPath = TmpIni(i, 1).Trim
                Case "RUN"
                    TmpRun = TmpIni(i, 1).Trim
            End Select
        Next

        ' GetFileName returns a count, hence the minus one. An empty or missing Path gives 0 or
        ' -1, so nothing is copied and only Run is acted on. GetFiles searches only the top level,
        ' so subfolders of Path are not copied.
        For i = 0 To GetFileName(TmpNewPath, "*", TmpFiles) - 1
            ' The comparison is made in upper case, so the updater's name is skipped whatever its
            ' letter case in the source folder.
            If UCase(TmpFiles(i)) <> "UPDATE3.EXE" Then
                ' The third argument lets Copy overwrite an existing file of the same name in this
                ' folder.
                System.IO.File.Copy(System.IO.Path.Combine(TmpNewPath, TmpFiles(i)), System.IO.Path.Combine(TmpPath, TmpFiles(i)), True)
                ' The size is read from the copy just written. For example, a 1536-byte file
                ' prints as its name, two spaces and "1.50 KB".
                Console.WriteLine(TmpFiles(i) & "  " & BytesToStr(FileLen(System.IO.Path.Combine(TmpPath, TmpFiles(i)))))
            End If
        Next

        ' Path.Combine returns TmpRun unchanged when it is an absolute path, so Run may name a
        ' program outside this folder. An empty Run starts nothing.
        If TmpRun <> "" Then System.Diagnostics.Process.Start(System.IO.Path.Combine(TmpPath, TmpRun))
    End Sub

    '读取文本内容
    Public Function LoadTextFile(ByVal FilePath As String, ByVal FileName As String) As String
        Dim FilePathName, LoadStr As String
        Dim MyReaderIni As System.IO.StreamReader

        '文件路径补全"/"符号
        If Right(FilePath, 1) <> "\" And Right(FilePath, 1) <> "/" Then
            ' A path ending in neither separator gets one, and the backslash is chosen only when
            ' the path already contains one. So "C:\a" becomes "C:\a\" and "data" becomes "data/".
            If FilePath.IndexOf("\") >= 0 Then
                FilePath += "\"
            Else
                FilePath += "/"
            End If
        End If

        FilePathName = FilePath & FileName
        LoadStr = ""

        If System.IO.File.Exists(FilePath & FileName) Then
            ' GetTextFileCode takes the name first and the folder second, the reverse of this
            ' function's order. Files with one of the three marks are read with OpenText, whose
            ' reader detects a byte-order mark. Unmarked files are read with Encoding.Default. A
            ' missing file returns empty text.
            Select Case UCase(GetTextFileCode(FileName, FilePath))
                Case "UNICODE"
                    MyReaderIni = System.IO.File.OpenText(FilePathName)
                    LoadStr = MyReaderIni.ReadToEnd()
                    MyReaderIni.Close()
                Case "UNICODE BIG ENDIAN"
                    MyReaderIni = System.IO.File.OpenText(FilePathName)
                    LoadStr = MyReaderIni.ReadToEnd()
                    MyReaderIni.Close()
                Case "UTF-8"
                    MyReaderIni = System.IO.File.OpenText(FilePathName)
                    LoadStr = MyReaderIni.ReadToEnd()
                    MyReaderIni.Close()
                Case "ANSI"
                    Dim MyReaderIni1 As New System.IO.StreamReader(FilePathName, System.Text.Encoding.Default)
                    LoadStr = MyReaderIni1.ReadToEnd()
                    MyReaderIni1.Close()
            End Select
        End If

        Return LoadStr
    End Function

    Public Function LoadTextFile(ByVal FilePathName As String) As String
        Dim LoadStr As String
        Dim MyReaderIni As System.IO.StreamReader

        LoadStr = ""

        If System.IO.File.Exists(FilePathName) Then
            ' This makes the same choice as the folder-and-name overload, except that UTF-8 is
            ' read with an explicit UTF8 decoder.
            Select Case UCase(GetTextFileCode(FilePathName))
                Case "UNICODE"
                    MyReaderIni = System.IO.File.OpenText(FilePathName)
                    LoadStr = MyReaderIni.ReadToEnd()
                    MyReaderIni.Close()
                Case "UNICODE BIG ENDIAN"
                    MyReaderIni = System.IO.File.OpenText(FilePathName)
                    LoadStr = MyReaderIni.ReadToEnd()
                    MyReaderIni.Close()
                Case "UTF-8"
                    MyReaderIni = New System.IO.StreamReader(FilePathName, System.Text.Encoding.UTF8)
                    LoadStr = MyReaderIni.ReadToEnd()
                    MyReaderIni.Close()
                Case "ANSI"
                    Dim MyReaderIni1 As New System.IO.StreamReader(FilePathName, System.Text.Encoding.Default)
                    LoadStr = MyReaderIni1.ReadToEnd()
                    MyReaderIni1.Close()
            End Select

            Return LoadStr
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Returns 1 without writing when the folder does not exist, and 0 after writing. An existing
    ''' file is rewritten in the encoding its first two bytes show. A new file keeps the starting
    ''' value and is written as UTF-16 little-endian.
    ''' </summary>
    Public Function SaveTextFile(ByVal FilePath As String, ByVal FileName As String, ByVal SaveStr As String) As Byte
        Dim FilePathName As String
        Dim FileEncode As String = "UNICODE"
        Dim MyCoder As System.Text.Encoding = System.Text.Encoding.Unicode
        Dim MyWrite As System.IO.StreamWriter
        Dim strTmp As String


        ' The path is joined after the backslash check below, so FilePath needs no trailing
        ' separator.
        strTmp = ""

        If Right(FilePath, 1) <> "\" Then FilePath &= "\"
        FilePathName = FilePath & FileName

        If Not System.IO.Directory.Exists(FilePath) Then Return 1

        If System.IO.File.Exists(FilePathName) Then
            FileEncode = GetTextFileCode(FilePathName)
            Select Case FileEncode
                Case "UNICODE"
                    MyCoder = System.Text.Encoding.Unicode
                Case "UNICODE BIG ENDIAN"
                    MyCoder = System.Text.Encoding.BigEndianUnicode
                Case "UTF-8"
                    MyCoder = System.Text.Encoding.UTF8
                Case "ANSI"
                    MyCoder = System.Text.Encoding.Default
            End Select
        End If

        ' ANSI files go through the VB file-number API, which writes with the system code page.
        ' Print adds no line ending, so the text is saved exactly as given. The fixed file number
        ' 1 must not already be open elsewhere.
        If FileEncode <> "ANSI" Then
            ' With append set to False, the writer truncates the file. The UTF-16 and UTF-8
            ' encodings write a byte-order mark, which keeps the file recognisable to
            ' GetTextFileCode on the next load.
            MyWrite = New System.IO.StreamWriter(FilePathName, False, MyCoder)
            MyWrite.Write(SaveStr)
            MyWrite.Close()
        Else
            FileOpen(1, FilePathName, OpenMode.Output)
            Print(1, SaveStr)
            FileClose(1)
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Works like the folder-and-name overload, but the folder is taken from the full path, and
    ''' only its existence is checked before writing.
    ''' </summary>
    Public Function SaveTextFile(ByVal FilePathName As String, ByVal SaveStr As String) As Byte
        Dim FileEncode As String = "Unicode"
        Dim FilePath As String = System.IO.Path.GetDirectoryName(FilePathName)
        Dim MyCoder As System.Text.Encoding = System.Text.Encoding.Unicode
        Dim MyWrite As System.IO.StreamWriter
        Dim strTmp As String
        strTmp = ""

        If Right(FilePath, 1) <> "\" Then FilePath = FilePath & "\"

        If Not System.IO.Directory.Exists(FilePath) Then Return 1

        If System.IO.File.Exists(FilePathName) Then
            FileEncode = GetTextFileCode(FilePathName)
            Select Case FileEncode
                Case "UNICODE"
                    MyCoder = System.Text.Encoding.Unicode
                Case "UNICODE BIG ENDIAN"
                    MyCoder = System.Text.Encoding.BigEndianUnicode
                Case "UTF-8"
                    MyCoder = System.Text.Encoding.UTF8
                Case "ANSI"
                    MyCoder = System.Text.Encoding.Default
            End Select
        End If

        If FileEncode <> "ANSI" Then
            MyWrite = New System.IO.StreamWriter(FilePathName, False, MyCoder)
            MyWrite.Write(SaveStr)
            MyWrite.Close()
        Else
            FileOpen(1, FilePathName, OpenMode.Output)
            Print(1, SaveStr)
            FileClose(1)
        End If

        Return 0
    End Function
    '文件是否是unix格式(最后以0A结尾)
    Public Function IsLf(ByVal FileNamePath As String) As Boolean
        '获取最后两字符的ASCII码
        Dim bstr() As Byte
        Dim fs As System.IO.FileStream
        Dim br As System.IO.BinaryReader
        Dim LastPtr As Integer

        If System.IO.File.Exists(FileNamePath) Then
            fs = New System.IO.FileStream(FileNamePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            br = New System.IO.BinaryReader(fs)
            LastPtr = CInt(fs.Length)

            ReDim bstr(1)
            ' A file shorter than two bytes is read from its start.
            br.BaseStream.Position = Math.Max(0, LastPtr - 2)
            bstr = br.ReadBytes(2)
            br.Close()
            fs.Close()

            ' Either of the last two bytes may be the line feed. So a file ending in CR LF or in
            ' LF returns True, and so does one ending in a line feed followed by one more byte. An
            ' empty or missing file returns False.
            If Array.IndexOf(bstr, CByte(10)) > -1 Then
                Return True
            End If
        End If

        Return False
    End Function
    '获取TXT文本文件编码类型
    Private Function GetTextFileCode(ByVal FileName As String, ByVal FilePath As String) As String
        Dim bstr() As Byte
        Dim fs As System.IO.FileStream
        Dim br As System.IO.BinaryReader
        Dim LastPtr As Integer

        ' The result stays empty only for a missing file. Any file that exists starts as ANSI.
        GetTextFileCode = ""

        If System.IO.File.Exists(FilePath & FileName) Then
            fs = New System.IO.FileStream(FilePath & FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            br = New System.IO.BinaryReader(fs)
            LastPtr = CInt(fs.Length)

            '返回ANSCI编码
            ReDim bstr(1)
            bstr = br.ReadBytes(2)
            br.Close()
            fs.Close()
            GetTextFileCode = "ANSI"
            ' ReadBytes returns fewer bytes for short files, so an empty or one-byte file has
            ' UBound below 1 and stays ANSI. The pairs tested are the byte-order marks of UTF-16
            ' little-endian and big-endian, and the first two bytes of the UTF-8 mark.
            If UBound(bstr) > 0 Then
                If bstr(0) = 255 And bstr(1) = 254 Then
                    GetTextFileCode = "UNICODE"
                ElseIf bstr(0) = 254 And bstr(1) = 255 Then
                    GetTextFileCode = "UNICODE BIG ENDIAN"
                ElseIf bstr(0) = 239 And bstr(1) = 187 Then
                    GetTextFileCode = "UTF-8"
                End If
            End If
        End If
    End Function

    Private Function GetTextFileCode(ByVal FilePathName As String) As String
        Dim bstr() As Byte
        Dim fs As System.IO.FileStream
        Dim br As System.IO.BinaryReader
        Dim LastPtr As Integer

        ' Applies the same test as the two-argument form, but takes one full path.
        GetTextFileCode = ""

        If System.IO.File.Exists(FilePathName) Then
            fs = New System.IO.FileStream(FilePathName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            br = New System.IO.BinaryReader(fs)
            LastPtr = CInt(fs.Length)

            '返回ANSCI编码
            ReDim bstr(1)
            bstr = br.ReadBytes(2)
            br.Close()
            fs.Close()
            GetTextFileCode = "ANSI"
            If UBound(bstr) > 0 Then
                If bstr(0) = 255 And bstr(1) = 254 Then
                    GetTextFileCode = "UNICODE"
                ElseIf bstr(0) = 254 And bstr(1) = 255 Then
                    GetTextFileCode = "UNICODE BIG ENDIAN"
                ElseIf bstr(0) = 239 And bstr(1) = 187 Then
                    GetTextFileCode = "UTF-8"
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Slot 0 of TempDir is left empty and folder names fill slots 1 onward, so subfolders a and b
    ''' yield {"", "a", "b"}. Callers take the count from UBound. A missing DirPath leaves TempDir
    ''' as the caller passed it. NameType is a search pattern such as "*".
    ''' </summary>
    Public Sub GetDirName(ByVal DirPath As String, ByVal NameType As String, ByRef TempDir() As String)
        Dim d As System.IO.DirectoryInfo
        Dim DirInfoArr() As System.IO.DirectoryInfo
        Dim DirInfo As System.IO.DirectoryInfo
        Dim i As Integer

        If System.IO.Directory.Exists(DirPath) Then
            d = New System.IO.DirectoryInfo(DirPath)
            DirInfoArr = d.GetDirectories(NameType)
            i = 0
            ReDim TempDir(0)

            For Each DirInfo In DirInfoArr
                i += 1
                ReDim Preserve TempDir(i)
                TempDir(i) = DirInfo.Name
            Next
        End If
    End Sub

    ''' <summary>
    ''' Unlike GetDirName, names start at slot 0 and the return value is the number found, so three
    ''' files fill slots 0 to 2 and return 3. An empty folder returns 0 and a missing one returns
    ''' -1, and both leave a single empty slot.
    ''' </summary>
    Public Function GetFileName(ByVal DirPath As String, ByVal NameType As String, ByRef TempFileName() As String) As Integer
        Dim d As System.IO.DirectoryInfo
        Dim FileInfoArrary() As System.IO.FileInfo
        Dim FileInfo As System.IO.FileInfo
        Dim k As Integer

        GetFileName = 0
        ReDim TempFileName(0)

        If System.IO.Directory.Exists(DirPath) Then
            d = New System.IO.DirectoryInfo(DirPath)
            FileInfoArrary = d.GetFiles(NameType)
            k = 0
            For Each FileInfo In FileInfoArrary
                GetFileName = k + 1
                ReDim Preserve TempFileName(k)
                TempFileName(k) = FileInfo.Name
                k += 1
            Next
        Else
            GetFileName = -1
        End If
    End Function

    Public Function SplitIniStr(ByVal TempStr As String, ByVal SplitStr As String, ByRef SplitOkStr(,) As String) As Integer
        Dim TempArrayOne() As String
        Dim TempArrayTwo() As String
        Dim i, j As Integer

        '分割"="左右值
        TempArrayOne = Split(TempStr, vbCrLf)
        j = UBound(TempArrayOne)
        ReDim SplitOkStr(j, 1)

        For i = 0 To j
            TempArrayTwo = Split(TempArrayOne(i), SplitStr)
            ' A line keeps only the text before the first separator and the text up to the second,
            ' so "a=b=c" gives key "a" and value "b". Lines with no separator become an empty
            ' pair, which matches none of Main's keys.
            If UBound(TempArrayTwo) > 0 Then
                SplitOkStr(i, 0) = TempArrayTwo(0)
                SplitOkStr(i, 1) = TempArrayTwo(1)
            Else
                SplitOkStr(i, 0) = ""
                SplitOkStr(i, 1) = ""
            End If
        Next

        ' Returns the last row index, one less than the line count. For example, "Path=D:\new" CR
        ' LF "Run=app.exe" returns 1, and empty text returns 0.
        Return UBound(SplitOkStr)
    End Function

    Public Function BytesToStr(ByVal TmpVal As Long) As String
        Dim I_K, i_M, i_G, I_T As Long
        BytesToStr = ""
        I_K = 1024
        i_M = I_K * 1024
        i_G = i_M * 1024
        I_T = i_G * 1024

        ' Each range ends one below the next unit, so 1023 gives "1023 Bytes", 1024 gives "1.00
        ' KB" and 1536 gives "1.50 KB". Negative input matches no case and returns an empty
        ' string.
        Select Case TmpVal
            Case 0 To I_K - 1
                BytesToStr = TmpVal.ToString & " Bytes"
            Case I_K To i_M - 1
                BytesToStr = Format(TmpVal / I_K, "0.00 KB")
            Case i_M To i_G - 1
                BytesToStr = Format(TmpVal / i_M, "0.00 MB")
            Case i_G To I_T - 1
                BytesToStr = Format(TmpVal / i_G, "0.00 GB")
            Case Is >= I_T
                BytesToStr = Format(TmpVal / I_T, "0.00 TB")
        End Select
    End Function
End Module
