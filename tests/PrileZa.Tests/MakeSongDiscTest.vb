''' <summary>
''' 製作灌歌資料 (make the song-loading data): the menu item opens FormMakeSongDisc with the files of
''' the songs selected in the main grid, and its OK copies them into the emptied data folder.
''' </summary>
Public Class MakeSongDiscTest

    Private Shared Function NewDir() As String
        Dim TmpDir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Directory.CreateDirectory(TmpDir)
        Return TmpDir
    End Function

    ''' <summary>
    ''' Three songs in the main grid as LoadUdb fills it, each file list ending in CRLF as
    ''' GetFilePathStr gives it; the first two songs, with 1, 2 and 3 KB files, are selected.
    ''' </summary>
    Private Shared Function SelectSongs(ByVal TmpLib As String) As Form1Main
        Dim TmpMain As Form1Main = Program.Main
        Dim Files As String() = {"FF0001.MPG", "FF0001.MP3", "FF0002.MPG", "FF0003.MPG"}
        For I As Integer = 0 To Files.Length - 1
            Files(I) = Path.Combine(TmpLib, Files(I))
            File.WriteAllText(Files(I), New String("x"c, 1024 * (I + 1)))
        Next
        TmpMain.JkDataView1.RemoveAllItem()
        TmpMain.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number) = New String() {"1", "2", "3"}
        TmpMain.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FilePath) = New String() {Files(0) & vbCrLf & Files(1) & vbCrLf, Files(2) & vbCrLf, Files(3) & vbCrLf}
        ' The list keeps a selection once its window exists (the main form itself is never shown).
        Dim TmpHandle As IntPtr = TmpMain.JkDataView1.ListView1.Handle
        TmpMain.JkDataView1.SelectedClear()
        TmpMain.JkDataView1.Selected(0)
        TmpMain.JkDataView1.Selected(1)
        Return TmpMain
    End Function

    ''' <summary>
    ''' The window is modal: OK is clicked once it shows. "Browse Dir" is checked, on a machine
    ''' that has no desktop opener for the folder.
    ''' </summary>
    <Fact>
    Public Sub OkCopiesExactlyTheSelectedSongsFilesIntoTheEmptiedFolder()
        Dim TmpLib As String = NewDir()
        Dim TmpData As String = NewDir()
        Dim Failed As Exception = Nothing
        File.WriteAllText(Path.Combine(TmpData, "OLD.MPG"), "old")
        Dim TmpMain As Form1Main = SelectSongs(TmpLib)
        Dim Fm As FormMakeSongDisc = BaseVar.FmMakeSongDisc
        ' The path kept in the ini, as Form1_Load reads it.
        BaseVar.FmMakeSongDiscDataPath = TmpData
        Fm.CheckBoxMakeOkBrowse.Checked = True
        Dim OnShown As EventHandler = Sub(s, e)
                                          If Fm.Visible Then
                                              Fm.BeginInvoke(New MethodInvoker(Sub()
                                                                                   Try
                                                                                       Fm.ButtonOk.PerformClick()
                                                                                   Catch ex As Exception
                                                                                       Failed = ex
                                                                                   Finally
                                                                                       If Fm.DialogResult = DialogResult.None Then Fm.DialogResult = DialogResult.Abort
                                                                                   End Try
                                                                               End Sub))
                                          End If
                                      End Sub
        AddHandler Fm.VisibleChanged, OnShown
        Try
            TmpMain.ToolStripMenuItemMakeAppendData.PerformClick()
        Finally
            RemoveHandler Fm.VisibleChanged, OnShown
        End Try
        Dim Copied As String() = Array.ConvertAll(Directory.GetFiles(TmpData), Function(F) Path.GetFileName(F))
        Array.Sort(Copied)
        Assert.Null(Failed)
        Assert.Equal(DialogResult.OK, Fm.DialogResult)
        Assert.Equal(TmpData, Fm.TextBoxMakeSongDiscPath.Text)
        ' Closing the window keeps the path in the ini.
        Assert.Equal(TmpData, App.Ini("MakeSongDiscDataPath"))
        Assert.Equal(New String() {"FF0001.MP3", "FF0001.MPG", "FF0002.MPG"}, Copied)
        Assert.Equal("2", Fm.TextBoxSongCount.Text)
        Assert.Equal("3", Fm.TextBoxFileCount.Text)
        Assert.Equal("6.00KB", Fm.TextBoxTotalSize.Text)
        Assert.Equal("3 / 3", Fm.ToolStripStatusLabelProgress.Text)
        Directory.Delete(TmpLib, True)
        Directory.Delete(TmpData, True)
    End Sub

    ''' <summary>
    ''' A path of blanks is trimmed to none, and OK only says so in a message box, which a timer
    ''' closes as the user would; the window stays open.
    ''' </summary>
    <Fact>
    Public Sub AnEmptyDataPathIsRefused()
        Dim Fm As FormMakeSongDisc = BaseVar.FmMakeSongDisc
        Dim Said As String = Nothing
        Dim Closer As New Timer With {.Interval = 100}
        AddHandler Closer.Tick, Sub()
                                    For Each TmpForm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                        If TmpForm.GetType.Name = "MessageBoxForm" Then
                                            Said = TmpForm.Text
                                            TmpForm.Close()
                                        End If
                                    Next
                                End Sub
        Fm.DialogResult = DialogResult.None
        Fm.TextBoxMakeSongDiscPath.Text = "   "
        Closer.Start()
        Program.Run(Fm, "ButtonOk_Click", Nothing, EventArgs.Empty)
        Closer.Dispose()
        Assert.Equal("", BaseVar.FmMakeSongDiscDataPath)
        Assert.Equal(App.Lang("Don't Have MakeSongDiscPath"), Said)
        Assert.Equal(DialogResult.None, Fm.DialogResult)
    End Sub
End Class
