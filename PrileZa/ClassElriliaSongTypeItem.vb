' Describes one song file type: an ID byte, a display name taken from the
' ClassElriliaSongFileType.EnumSongTypeID member with that ID, and the file extensions that belong
' to it. The constructor trims the extensions and makes them upper case, which lets
' CheckIsExtension match input of any case. CheckIsExtension and CheckHaveFile each reset IsHave
' and Count before recording a hit, so these fields reflect only the most recent check.
Imports VB = Microsoft.VisualBasic

Public Class ClassElriliaSongTypeItem
    Public IsHave As Boolean = False
    Public Count As Integer = 0
    Public TagInt As Integer = -1
    Public Tag As String = ""
    Public FileExtension As String() = {}
    Public ReadOnly ID As Byte = 0
    Public ReadOnly Name As String = ""
    ''' <summary>
    ''' Copies the check results and tags, and passes the extension array back through the
    ''' constructor, which normalizes it again.
    ''' </summary>
    Public Function Clone() As ClassElriliaSongTypeItem
        Dim TmpC As ClassElriliaSongTypeItem = New ClassElriliaSongTypeItem(ID, FileExtension)
        TmpC.IsHave = IsHave
        TmpC.Count = Count
        TmpC.TagInt = TagInt
        TmpC.Tag = Tag
        Return TmpC
    End Function
    Public Sub New()
    End Sub
    Public Sub New(ByVal TmpTypeID As Integer, ByVal ParamArray TmpFileExtension As String())
        '----------
        ID = CByte(TmpTypeID)
        FileExtension = TmpFileExtension
        '----------
        Dim I As Integer
        Dim TmpMaxID As Integer
        If IsNothing(FileExtension) = False Then
            TmpMaxID = FileExtension.Length - 1
            For I = 0 To TmpMaxID
                FileExtension(I) = FileExtension(I).Trim.ToUpper
            Next I
        End If
        '----------
        Name = CType(ID, ClassElriliaSongFileType.EnumSongTypeID).ToString
    End Sub
    Public Function CheckIsExtension(ByVal TmpExtension As String) As Boolean
        '檢查指定的副檔名，是否屬於本類別的檔案
        CheckIsExtension = False
        IsHave = False
        Count = 0
        If TmpExtension <> "" Then
            TmpExtension = TmpExtension.Trim.ToUpper
            ' A leading dot is dropped, so ".abc " and "abc" both become "ABC" before the lookup.
            If TmpExtension.Substring(0, 1) = "." Then TmpExtension = TmpExtension.Substring(1, TmpExtension.Length - 1)
            If Array.IndexOf(FileExtension, TmpExtension) >= 0 Then
                CheckIsExtension = True
                IsHave = True
                Count = 1
            End If
        End If
    End Function
    ''' <summary>
    ''' Joins the non-blank extensions with commas and can put a dot before each one, so {"A","B"}
    ''' with TmpIsHaveDrop gives ".A,.B". It also trims the stored entries in place.
    ''' </summary>
    Public Function FileExtensionStr(Optional ByVal TmpIsHaveDrop As Boolean = False) As String
        Dim I As Integer
        Dim TmpMaxID As Integer
        Dim TmpDrop As String
        FileExtensionStr = ""
        If FileExtension.Length > 0 Then
            TmpDrop = ""
            If TmpIsHaveDrop = True Then TmpDrop = "."
            '----------
            TmpMaxID = FileExtension.Length - 1
            For I = 0 To TmpMaxID
                FileExtension(I) = FileExtension(I).Trim
                If FileExtension(I) <> "" Then
                    If FileExtensionStr <> "" Then FileExtensionStr &= ","
                    FileExtensionStr &= TmpDrop & FileExtension(I)
                End If
            Next I
        End If
    End Function

    Public Function CheckHaveFile(ByVal TmpNumberPath As String) As String
        '--------------------
        '檢查是是否存在數字光碟的各種檔案
        '--------------------
        CheckHaveFile = ""
        Count = 0
        IsHave = False
        If IsNothing(FileExtension) = False AndAlso TmpNumberPath <> "" Then
            Dim TmpTryFileName As String
            If FileExtension.Length > 0 Then
                ' Extensions are tried in array order and the first existing file wins, so Count
                ' never exceeds 1 and that full path is returned.
                For Each TmpEx As String In FileExtension
                    TmpTryFileName = TmpNumberPath & "." & TmpEx
                    If IO.File.Exists(TmpTryFileName) = True Then
                        CheckHaveFile = TmpTryFileName
                        Count += 1
                        IsHave = True
                        Exit Function
                    End If
                Next
            End If
        End If
    End Function
End Class
