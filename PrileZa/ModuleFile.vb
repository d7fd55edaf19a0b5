''' <summary>
''' File-name functions the program calls without an object; ClassFilePathTools does the work.
''' </summary>
Public Module ModuleFile
    Private FilePathTools As New ClassFilePathTools

    ''' <summary>
    ''' The extension with its dot: "D:\a\song.avi" gives ".avi".
    ''' </summary>
    Public Function GetFileExtension(ByVal TmpFileName As String) As String
        Return FilePathTools.GetFileExtension(TmpFileName)
    End Function

    ''' <summary>
    ''' {folder with separator, base name, extension with dot}.
    ''' </summary>
    Public Function SplitFileName(ByVal TmpFileName As String) As String()
        Return FilePathTools.SplitFileName(TmpFileName)
    End Function

    ''' <summary>
    ''' Full paths of the files in TmpDirPath that match TmpFileType, from index 0; returns their
    ''' count, or -1 when the folder is missing.
    ''' </summary>
    Public Function GetFileName(ByVal TmpDirPath As String, ByVal TmpFileType As String, ByRef TmpFileName() As String, ByVal TmpIOSearchOption As IO.SearchOption) As Integer
        Return FilePathTools.GetFilesPath(TmpDirPath, TmpFileType, TmpFileName, TmpIOSearchOption)
    End Function
End Module
