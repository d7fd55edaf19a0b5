' Splits file paths into directory, base name and extension, and caches those parts for one path
' held in FileFullName; setting FileFullName or calling GetFileInfo re-parses it through
' SplitFileName. Lists files in a folder by one or more wildcard patterns, with the string-pattern
' GetFilesPath splitting its input and delegating to the array overload. Sums a folder's file
' sizes, optionally through all subfolders, and guesses a text file's encoding from its first two
' bytes. GetFileBaseName reuses SplitFileName, while GetFilePath, GetFileName and GetFileExtension
' go through FileInfo, so their results can differ in form from the cached parts.
Imports System.IO

Public Class ClassFilePathTools
    Private _FileFullName As String
    ''' <summary>
    ''' Setting this immediately recomputes FilePath, FileName, FileBaseName and FileExtension from
    ''' the new value.
    ''' </summary>
    Public Property FileFullName() As String
        Get
            Return _FileFullName
        End Get
        Set(ByVal value As String)
            _FileFullName = value
            GetFileInfo()
        End Set
    End Property
    Private _FilePath As String
    Public ReadOnly Property FilePath() As String
        Get
            Return _FilePath
        End Get
    End Property
    Private _FileName As String
    Public ReadOnly Property FileName() As String
        Get
            Return _FileName
        End Get
    End Property
    Private _FileBaseName As String
    Public ReadOnly Property FileBaseName() As String
        Get
            Return _FileBaseName
        End Get
    End Property
    Private _FileExtension As String
    Public ReadOnly Property FileExtension() As String
        Get
            Return _FileExtension
        End Get
    End Property
#Region "文件相关方法"
    Private Sub FileDataClean()
        _FileBaseName = ""
        _FileExtension = ""
        _FileName = ""
        _FilePath = ""
    End Sub

    ''' <summary>
    ''' Clears the cached parts first, so a blank argument with no stored name leaves them all
    ''' empty. A blank argument falls back to the stored full name, and a non-blank one replaces it.
    ''' Example: "D:\k\song.mp3" gives path "D:\k\", base "song", extension ".mp3" and name
    ''' "song.mp3".
    ''' </summary>
    Public Sub GetFileInfo(Optional ByVal TmpFileFullPath As String = "")
        Dim TmpData() As String
        FileDataClean()

        TmpFileFullPath = TmpFileFullPath.Trim

        If TmpFileFullPath = "" Then TmpFileFullPath = _FileFullName

        If TmpFileFullPath <> "" Then
            _FileFullName = TmpFileFullPath
            TmpData = SplitFileName(TmpFileFullPath)
            _FilePath = TmpData(0)
            _FileBaseName = TmpData(1)
            _FileExtension = TmpData(2)
            _FileName = _FileBaseName & _FileExtension
        End If
    End Sub

    Public Sub GetFileInfo(ByVal TmpFileInfo As FileInfo)

    End Sub

    ''' <summary>
    ''' 获取指定文件名集合,完整路径
    ''' </summary>
    ''' <param name="TmpDirPath">搜索目录</param>
    ''' <param name="TmpFileType">文件类型集合</param>
    ''' <param name="TmpFileName">输出文件列表</param>
    ''' <returns>返回搜索到的文件个数</returns>
    ''' <remarks>支持文件通配符 * ?</remarks>
    Public Function GetFilesPath(ByVal TmpDirPath As String, ByVal TmpFileType() As String, ByRef TmpFileName() As String, Optional ByVal TmpIOSearchOption As System.IO.SearchOption = SearchOption.TopDirectoryOnly) As Integer
        Dim I, J, TmpSearchLen, TmpFilesLen As Integer
        ' Returns the number of paths written into TmpFileName, or -1 when the folder does not
        ' exist; TmpFileName is reset to an empty array first in both cases.
        GetFilesPath = 0
        Dim TmpDirInfo As System.IO.DirectoryInfo
        Dim TmpFiles() As FileInfo
        ReDim TmpFileName(-1)

        If IsNothing(TmpIOSearchOption) Then TmpIOSearchOption = SearchOption.TopDirectoryOnly

        If IO.Directory.Exists(TmpDirPath) Then
            TmpDirInfo = New DirectoryInfo(TmpDirPath)
            TmpSearchLen = TmpFileType.Length

            If TmpSearchLen > 0 Then
                TmpSearchLen = TmpSearchLen - 1
                For J = 0 To TmpSearchLen
                    ' These writes land in the caller's array, because the array reference is
                    ' shared even when passed ByVal. A blank pattern becomes "*.*" and matches
                    ' every file.
                    TmpFileType(J) = TmpFileType(J).Trim
                    If TmpFileType(J) = "" Then TmpFileType(J) = "*.*"
                    TmpFiles = TmpDirInfo.GetFiles(TmpFileType(J), TmpIOSearchOption)
                    If TmpFiles.Length > 0 Then
                        TmpFilesLen = TmpFiles.Length - 1
                        ' Grows the output by this pattern's hit count while keeping earlier hits:
                        ' with 3 paths stored and 2 new files, TmpFilesLen is 1 and the array is
                        ' resized to indices 0..4. A file matched by two patterns is listed twice.
                        ReDim Preserve TmpFileName((GetFilesPath + TmpFilesLen))
                        For I = 0 To TmpFilesLen
                            TmpFileName(GetFilesPath) = TmpFiles(I).FullName
                            GetFilesPath += 1
                        Next
                    End If
                Next
            End If

        Else
            GetFilesPath = -1
        End If
    End Function
    ''' <summary>
    ''' 获取指定文件名集合,完整路径
    ''' </summary>
    ''' <param name="TmpDirPath">搜索目录</param>
    ''' <param name="TmpFileTypeStr">文件类型字段，多个用';’分隔,支持任意符号分开</param>
    ''' <param name="TmpFileName">输出文件列表</param>
    ''' <returns>返回搜索到的文件个数</returns>
    ''' <remarks>支持文件通配符 * ?</remarks>
    Public Function GetFilesPath(ByVal TmpDirPath As String, ByVal TmpFileTypeStr As String, ByRef TmpFileName() As String, Optional ByVal TmpIOSearchOption As System.IO.SearchOption = SearchOption.TopDirectoryOnly) As Integer
        Dim TmpData() As String
        GetFilesPath = 0
        ReDim TmpFileName(-1)

        ' Only ';' and ',' separate patterns: "*.mp3;*.md0" gives two searches, and an empty
        ' string gives one blank pattern, which the array overload turns into "*.*".
        TmpData = TmpFileTypeStr.Trim.Split(";"c, ","c)

        GetFilesPath = GetFilesPath(TmpDirPath, TmpData, TmpFileName, TmpIOSearchOption)

    End Function

    ''' <summary>
    ''' Returns {directory with its trailing separator, base name, extension with its dot}, each ""
    ''' when absent; both '\' and '/' count as separators.
    ''' </summary>
    Public Function SplitFileName(ByVal TmpFileName As String) As String()
        Dim TmpRet(2) As String
        Dim TmpI As Integer
        Dim TmpPath() As Char
        TmpRet(0) = ""
        TmpRet(1) = ""
        TmpRet(2) = ""
        If TmpFileName <> "" Then
            TmpPath = New Char() {"\"c, "/"c}
            TmpI = TmpFileName.LastIndexOfAny(TmpPath)

            If TmpI >= 0 Then
                TmpRet(0) = TmpFileName.Substring(0, TmpI + 1)
                If TmpI < TmpFileName.Length - 1 Then
                    TmpFileName = TmpFileName.Substring(TmpI + 1)
                Else
                    TmpFileName = ""
                End If
            End If
            ' Traced cases: "a\song.mp3" gives {"a\", "song", ".mp3"}; ".ini" (dot at 0) gives
            ' {"", "", ".ini"}; "name." gives {"", "name", "."}; "readme" gives {"", "readme",
            ' ""}; "dir\" gives {"dir\", "", ""}.
            TmpI = TmpFileName.LastIndexOf(".")
            If TmpI > 0 And TmpI < TmpFileName.Length - 1 Then TmpRet(1) = TmpFileName.Substring(0, TmpI) : TmpRet(2) = TmpFileName.Substring(TmpI)
            If TmpI > 0 And TmpI = TmpFileName.Length - 1 Then TmpRet(1) = TmpFileName.Substring(0, TmpI) : TmpRet(2) = "."
            If TmpI = 0 Then TmpRet(1) = "" : TmpRet(2) = TmpFileName
            If TmpI < 0 Then TmpRet(1) = TmpFileName : TmpRet(2) = ""
        End If
        SplitFileName = TmpRet
    End Function

    ''' <summary>
    ''' FileInfo resolves a relative name against the current directory, so the result is an
    ''' absolute folder path without the trailing separator that SplitFileName keeps.
    ''' </summary>
    Public Function GetFilePath(ByVal TmpFileName As String) As String
        Dim TmpFile As FileInfo
        If TmpFileName <> "" Then
            TmpFile = New FileInfo(TmpFileName)
            GetFilePath = TmpFile.DirectoryName
        Else
            GetFilePath = ""
        End If

    End Function

    Public Function GetFileName(ByVal TmpFileName As String) As String
        Dim TmpFile As FileInfo
        If TmpFileName <> "" Then
            TmpFile = New FileInfo(TmpFileName)
            GetFileName = TmpFile.Name
        Else
            GetFileName = ""
        End If
    End Function

    Public Function GetFileBaseName(ByVal TmpFileName As String) As String
        Dim TmpData() As String
        If TmpFileName <> "" Then
            TmpData = SplitFileName(TmpFileName)
            GetFileBaseName = TmpData(1)
        Else
            GetFileBaseName = ""
        End If
    End Function

    Public Function GetFileExtension(ByVal TmpFileName As String) As String
        Dim TmpFile As FileInfo
        If TmpFileName <> "" Then
            TmpFile = New FileInfo(TmpFileName)
            ' FileInfo.Extension includes the leading dot, e.g. ".mp3".
            GetFileExtension = TmpFile.Extension
        Else
            GetFileExtension = ""
        End If

    End Function

    ''' <summary>
    ''' Cuts at the last '.' in the whole trimmed string, folder names included: "C:\a\b.txt" gives
    ''' "C:\a\b". A string with no dot is returned whole, and one whose last dot is at index 0 gives
    ''' "".
    ''' </summary>
    Public Function GetEraseExtensionPath(ByVal TmpFileFullPath As String)
        Dim TmpIdx As Integer
        TmpFileFullPath = TmpFileFullPath.Trim
        TmpIdx = TmpFileFullPath.LastIndexOf(".")
        If TmpIdx < 0 Then
            GetEraseExtensionPath = TmpFileFullPath
        Else
            If TmpIdx = 0 Then
                GetEraseExtensionPath = ""
            Else
                GetEraseExtensionPath = TmpFileFullPath.Substring(0, TmpIdx)
            End If

        End If

    End Function
    ''' <summary>
    ''' Returns Unicode when the file is missing; otherwise it returns the system default encoding
    ''' unless the first two bytes are a byte-order mark. FF FE gives Unicode (UTF-16
    ''' little-endian), FE FF gives big-endian Unicode, and EF BB gives UTF-8. Files of two bytes or
    ''' fewer are not inspected.
    ''' </summary>
    Public Function GetTextFileCode(ByVal FilePathName As String) As System.Text.Encoding
        Dim Fs As FileStream
        Dim Br As BinaryReader, TmpByte() As Byte, FileLen As Integer

        GetTextFileCode = System.Text.Encoding.Unicode
        If File.Exists(FilePathName) Then

            Fs = New FileStream(FilePathName, FileMode.Open, FileAccess.Read)
            Br = New BinaryReader(Fs)

            FileLen = Fs.Length
            GetTextFileCode = System.Text.Encoding.Default

            If FileLen > 2 Then
                ReDim TmpByte(1)
                TmpByte = Br.ReadBytes(2)
                If TmpByte(0) = 255 And TmpByte(1) = 254 Then
                    GetTextFileCode = System.Text.Encoding.Unicode
                ElseIf TmpByte(0) = 254 And TmpByte(1) = 255 Then
                    GetTextFileCode = System.Text.Encoding.BigEndianUnicode
                ElseIf TmpByte(0) = 239 And TmpByte(1) = 187 Then
                    GetTextFileCode = System.Text.Encoding.UTF8
                End If
            End If

            Br.Close()
            Fs.Close()
        End If
    End Function
    ''' <summary>
    ''' Same detection as the one-argument overload. The path is FilePath &amp; FileName with no
    ''' separator added, so FilePath must end with one.
    ''' </summary>
    Public Function GetTextFileCode(ByVal FileName As String, ByVal FilePath As String) As System.Text.Encoding
        Dim Fs As FileStream
        Dim Br As BinaryReader, TmpByte() As Byte, FileLen As Integer

        GetTextFileCode = System.Text.Encoding.Unicode
        If File.Exists(FilePath & FileName) Then

            Fs = New FileStream(FilePath & FileName, FileMode.Open, FileAccess.Read)
            Br = New BinaryReader(Fs)

            FileLen = Fs.Length
            GetTextFileCode = System.Text.Encoding.Default

            If FileLen > 2 Then
                ReDim TmpByte(1)
                TmpByte = Br.ReadBytes(2)
                If TmpByte(0) = 255 And TmpByte(1) = 254 Then
                    GetTextFileCode = System.Text.Encoding.Unicode
                ElseIf TmpByte(0) = 254 And TmpByte(1) = 255 Then
                    GetTextFileCode = System.Text.Encoding.BigEndianUnicode
                ElseIf TmpByte(0) = 239 And TmpByte(1) = 187 Then
                    GetTextFileCode = System.Text.Encoding.UTF8
                End If
            End If

            Br.Close()
            Fs.Close()
        End If
    End Function
#End Region

    ''' <summary>
    ''' Sums file lengths in TmpPath and, when TmpComprise is True, in every subfolder by recursion;
    ''' an empty path returns 0. A path that does not exist makes GetDirectories or GetFiles throw
    ''' rather than return 0.
    ''' </summary>
    Public Function GetFolderSize(ByVal TmpPath As String, Optional ByVal TmpComprise As Boolean = True) As Long
        Dim TmpFolderInfo As DirectoryInfo
        Dim TmpFilesInfo() As FileInfo
        Dim TmpSizeLen As Integer
        Dim TmpFoldersInfo() As DirectoryInfo
        Dim TmpDirectoryPath As String

        GetFolderSize = 0

        TmpPath = TmpPath.Trim

        If TmpPath <> "" Then
            TmpDirectoryPath = TmpPath
            TmpFolderInfo = New DirectoryInfo(TmpDirectoryPath)
            TmpSizeLen = 0

            If TmpComprise Then
                TmpFoldersInfo = TmpFolderInfo.GetDirectories("*.*", SearchOption.TopDirectoryOnly)

                If TmpFoldersInfo.Length > 0 Then
                    For TmpSizeLen = 0 To TmpFoldersInfo.Length - 1
                        GetFolderSize += GetFolderSize(TmpFoldersInfo(TmpSizeLen).FullName, True)
                    Next
                End If
            End If

            ' Only top-level files are counted here; deeper files come from the recursive calls
            ' above, so no file is counted twice.
            TmpFilesInfo = TmpFolderInfo.GetFiles("*.*", SearchOption.TopDirectoryOnly)

            If TmpFilesInfo.Length > 0 Then
                For TmpSizeLen = 0 To TmpFilesInfo.Length - 1
                    GetFolderSize += TmpFilesInfo(TmpSizeLen).Length
                Next
            End If
        End If


    End Function
End Class
