Option Explicit On
Imports System.Security.Principal
Imports ChineseConverter
Imports JkDataView
Imports PrileZa.ModuleBase
Imports PrileZa.ModuleBase.UdbBase

Partial Public Class Form1Main
    Inherits Form

    Private Sub Form1MenuTransform4Menu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Form1MenuTransform4Menu.Click
        Dim strSingerFileName, strSingerBakFileName, strSongFileName, strSongBakFileName, strMesg As String
        ' The conversion runs only from the eight-menu formats; with any other format the click
        ' does nothing.
        If UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 OrElse
           UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1 Then
            strSongFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS1
            strSongBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS1Bak
            '=====================================================================================
            strSingerFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSingerFileName
            strSingerBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSingerFileNameS1Bak
            ' File.Move throws if the destination exists, so the old backup is deleted before the
            ' live file is moved onto its name.
            If IO.File.Exists(strSongBakFileName) Then IO.File.Delete(strSongBakFileName)
            If IO.File.Exists(strSongFileName) Then IO.File.Move(strSongFileName, strSongBakFileName)
            If IO.File.Exists(strSingerBakFileName) Then IO.File.Delete(strSingerBakFileName)
            If IO.File.Exists(strSingerFileName) Then IO.File.Move(strSingerFileName, strSingerBakFileName)

            strSongFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS0
            strSongBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSongFileNameS0Bak
            strSingerBakFileName = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath) & UdbBase.UdbSingerFileNameS0Bak
            ' Stale four-menu backups are removed before the four-menu files are saved.
            If IO.File.Exists(strSongBakFileName) Then IO.File.Delete(strSongBakFileName)
            If IO.File.Exists(strSingerBakFileName) Then IO.File.Delete(strSingerBakFileName)
            ' The format is switched before saving so the new files are written in the four-menu
            ' layout.
            UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS0
            SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
            strMesg = App.Lang("The transformation completes")
            MessageBox.Show(strMesg & vbCrLf & "8 Menu To 4 Menu", strMesg, MessageBoxButtons.OK, MessageBoxIcon.Information)
            LoadUdb()
        End If
    End Sub

    ''' <summary>
    ''' Writes the list and the singers back to the UDB folder of the selected drive in the library's
    ''' format (UdbBase.UdbFormat): SINGER.UDB with SONGDATA.UDB (4-menu, S0) or SONGV1.UDB (8-menu,
    ''' S1); an append library keeps its song block and then its singer block in APPENDSD.UDB or
    ''' APPENDV1.UDB, with the singer block's offset in bytes 4-7. TmpSortType orders the records.
    ''' </summary>
    Public Sub SaveUdb(ByVal TmpSortType As ClassUdbBase.EnumOutPutSortType)
        If SelectHD = "" Then Exit Sub
        Dim TmpPath As String = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath)
        Dim TmpIsS1 As Boolean = (UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 OrElse UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1)
        If UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.None Then Exit Sub
        IO.Directory.CreateDirectory(TmpPath)
        ' The singers go first: writing them sets the addresses the song records point at.
        Dim TmpSingerBytes() As Byte = UdbBase.SingerData.ToUdbBytes(JkDataView1, TmpSortType, TmpIsS1)
        Dim TmpSongBytes() As Byte
        If TmpIsS1 Then
            TmpSongBytes = UdbBase.JkDataViewToS1Bytes(JkDataView1, TmpSortType)
        Else
            TmpSongBytes = UdbBase.JkDataViewToS0Bytes(JkDataView1, TmpSortType)
        End If
        Select Case UdbBase.UdbFormat
            Case ClassUdbSongType.UdbFormatType.SongS0, ClassUdbSongType.UdbFormatType.SongS1
                IO.File.WriteAllBytes(TmpPath & If(TmpIsS1, UdbBase.UdbSongFileNameS1, UdbBase.UdbSongFileNameS0), TmpSongBytes)
                IO.File.WriteAllBytes(TmpPath & UdbBase.UdbSingerFileName, TmpSingerBytes)
            Case Else
                IO.File.WriteAllBytes(TmpPath & If(TmpIsS1, UdbBase.UdbAppendFileNameS1, UdbBase.UdbAppendFileNameS0), TmpSongBytes.Concat(TmpSingerBytes).ToArray)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes the song at source row TmpSourceIndex with all its files (column 22). TmpIsSave writes
    ''' the library afterwards and TmpIsReShow refreshes the list; a caller that goes on changing the
    ''' list passes False for both and saves once at the end.
    ''' </summary>
    Public Sub DeleteSongInAll(ByVal TmpSourceIndex As Integer, ByVal TmpIsSave As Boolean, ByVal TmpIsReShow As Boolean)
        For Each TmpFile As String In Split(CStr(JkDataView1.SourceItem(TmpSourceIndex, 22, True, "")), vbCrLf)
            If TmpFile.Trim <> "" AndAlso IO.File.Exists(TmpFile.Trim) Then IO.File.Delete(TmpFile.Trim)
        Next
        JkDataView1.RemoveAtInAll(TmpSourceIndex, TmpIsReShow)
        If TmpIsSave Then SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
    End Sub

    ''' <summary>
    ''' Deletes only the files of the song at source row TmpSourceIndex whose type bit is in
    ''' TmpTypeId, and takes those types out of the song's type columns (12, 13) and file list (22);
    ''' the song stays. TmpIsSave and TmpIsReShow as in DeleteSongInAll.
    ''' </summary>
    Public Sub DeleteSongTypeInAll(ByVal TmpSourceIndex As Integer, ByVal TmpTypeId As Integer, ByVal TmpIsSave As Boolean, ByVal TmpIsReShow As Boolean)
        Dim TmpKeepFiles As New List(Of String)
        For Each TmpFile As String In Split(CStr(JkDataView1.SourceItem(TmpSourceIndex, 22, True, "")), vbCrLf)
            TmpFile = TmpFile.Trim
            If TmpFile <> "" Then
                If (UdbBase.SongFileType.StrToTypeID(IO.Path.GetExtension(TmpFile)).ID And TmpTypeId) <> 0 Then
                    If IO.File.Exists(TmpFile) Then IO.File.Delete(TmpFile)
                Else
                    TmpKeepFiles.Add(TmpFile)
                End If
            End If
        Next
        Dim TmpFileType As New ClassElriliaSongFileType
        TmpFileType.TypeIdToClassType(CInt(Val(JkDataView1.SourceItem(TmpSourceIndex, 12, True, 0))) And Not TmpTypeId)
        JkDataView1.SourceItem(TmpSourceIndex, 12) = TmpFileType.IsHaveToTypeId
        JkDataView1.SourceItem(TmpSourceIndex, 13) = TmpFileType.IsHaveToIdStr
        JkDataView1.SourceItem(TmpSourceIndex, 22) = String.Join(vbCrLf, TmpKeepFiles)
        If TmpIsReShow Then JkDataView1.ReShowView()
        If TmpIsSave Then SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
    End Sub

    Public Enum FindModeType As Integer
        FindNo = 0
        FindText = 1
        FindDontHaveChar = 2
    End Enum

End Class
