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
        If UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 OrElse
           UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1 Then
            strSongFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSongFileNameS1
            strSongBakFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSongFileNameS1Bak
            '=====================================================================================
            strSingerFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSingerFileName
            strSingerBakFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSingerFileNameS1Bak
            ' File.Move throws if the destination exists, so the old backup is deleted before the
            ' live file is moved onto its name.
            If IO.File.Exists(strSongBakFileName) Then IO.File.Delete(strSongBakFileName)
            If IO.File.Exists(strSongFileName) Then IO.File.Move(strSongFileName, strSongBakFileName)
            If IO.File.Exists(strSingerBakFileName) Then IO.File.Delete(strSingerBakFileName)
            If IO.File.Exists(strSingerFileName) Then IO.File.Move(strSingerFileName, strSingerBakFileName)

            strSongFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSongFileNameS0
            strSongBakFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSongFileNameS0Bak
            strSingerBakFileName = AddPath(AddPath(SelectHD) & UdbFilePath) & UdbSingerFileNameS0Bak
            ' Stale four-menu backups are removed before the four-menu files are saved.
            If IO.File.Exists(strSongBakFileName) Then IO.File.Delete(strSongBakFileName)
            If IO.File.Exists(strSingerBakFileName) Then IO.File.Delete(strSingerBakFileName)
            ' The format is switched before saving so the new files are written in the four-menu
            ' layout.
            UdbFormat = ClassUdbSongType.UdbFormatType.SongS0
            SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
            strMesg = Lang("The transformation completes")
            MessageBox.Show(strMesg & vbCrLf & "8 Menu To 4 Menu", strMesg, MessageBoxButtons.OK, MessageBoxIcon.Information)
            LoadUdb()
        End If
    End Sub

    Public Enum FindModeType As Integer
        FindNo = 0
        FindText = 1
        FindDontHaveChar = 2
    End Enum

End Class
