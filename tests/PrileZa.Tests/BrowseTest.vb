''' <summary>
''' The main window's browsing jobs on a library the test makes.
''' </summary>
Public Class BrowseTest

    ''' <summary>
    ''' 1002 and 1003 share a name, and their singers differ only by a space; 20003 is made with a
    ''' fourth argument.
    ''' </summary>
    Private Shared ReadOnly Songs() As Song = {New Song("1001", "月亮代表我的心", "鄧麗君"), New Song("1002", "甜蜜蜜", "鄧麗君"), New Song("1003", "甜蜜蜜", "鄧 麗君"), New Song("20003", "K歌之王", "陳奕迅", 3)}

    <Fact>
    Public Sub FilterSubFilterAndShowAll()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        TmpMain.ListBoxFilter.SelectedIndex = TmpMain.FilterIndexs.IndexOf(ClassColumnIndex.ColumnIndexType.Name)
        ' The comma-separated terms, spaces and all, match names holding either term, so three
        ' songs come back.
        TmpMain.TextBoxFilter.Text = "甜, K"
        TmpMain.ButtonFilter.PerformClick()
        Assert.Equal("1002,1003,20003", Shown(1))
        TmpMain.ListBoxFilter.SelectedIndex = TmpMain.FilterIndexs.IndexOf(ClassColumnIndex.ColumnIndexType.Singer)
        TmpMain.TextBoxFilter.Text = "鄧麗君"
        ' The sub-filter narrows the current result. Only 1002 has the singer written without a
        ' space, and the count label agrees.
        TmpMain.ButtonFilterSub.PerformClick()
        Assert.Equal("1002", Shown(1))
        Assert.Equal("1", TmpMain.Form1SongShowCountValue.Text)
        TmpMain.ButtonUnFilter.PerformClick()
        ' Unfilter shows all four rows again.
        Assert.Equal(4, TmpMain.JkDataView1.RowCount)
    End Sub

    <Fact>
    Public Sub MemoryGivesTheRememberedListBack()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        TmpMain.ListBoxFilter.SelectedIndex = TmpMain.FilterIndexs.IndexOf(ClassColumnIndex.ColumnIndexType.Number)
        ' With "100*", 1001 to 1003 match but 20003 does not.
        TmpMain.TextBoxFilter.Text = "100*"
        TmpMain.ButtonFilter.PerformClick()
        TmpMain.ButtonMemory.PerformClick()
        TmpMain.ButtonUnFilter.PerformClick()
        ' The list saved by Memory before the unfilter comes back with RMemory.
        TmpMain.ButtonRMemory.PerformClick()
        Assert.Equal("1001,1002,1003", Shown(1))
    End Sub

    <Fact>
    Public Sub FindMarksTheNextMatchingSong()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        ' A character the machine can't show (not in Relation\EnabledChar.Txt) in a song name.
        TmpMain.JkDataView1.Item(1, ClassColumnIndex.ColumnIndexType.Name) = "甜蜜蜜" & ChrW(&H2603)
        ' The menu handler is run by name. It selects only row 1, whose name has the added
        ' character, and shows that song's number.
        Program.Run(TmpMain, "Form1MenuFindDontHaveChar_Click", Nothing, EventArgs.Empty)
        Assert.Equal(New Integer() {1}, TmpMain.JkDataView1.SelectIndices)
        Assert.Contains("1002", TmpMain.ActInfo.Text)
        ' Find next (F3) goes on from the found song with the last search text. The find menu is
        ' hidden, so its handlers run as its shortcut keys run them.
        GetType(Form1Main).GetField("FindStr", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(TmpMain, "甜")
        GetType(Form1Main).GetField("FindMode", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(TmpMain, Form1Main.FindModeType.FindText)
        Program.Run(TmpMain, "Form1MenuFindNext_Click", Nothing, EventArgs.Empty)
        ' The search goes on past row 1, and the next name holding the search text is row 2.
        Assert.Equal(New Integer() {2}, TmpMain.JkDataView1.SelectIndices)
    End Sub

    <Fact>
    Public Sub SelectAllInvertAndNone()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        TmpMain.Form1MenuEditSelectAll.PerformClick()
        Assert.Equal(4, TmpMain.JkDataView1.SelectedCount)
        TmpMain.Form1MenuEditNoSelect.PerformClick()
        ' Only row 0 is selected, so inverting leaves rows 1 to 3.
        TmpMain.JkDataView1.Selected(0)
        TmpMain.Form1MenuEditXorSelectAll.PerformClick()
        Assert.Equal(New Integer() {1, 2, 3}, TmpMain.JkDataView1.SelectIndices)
    End Sub

    <Fact>
    Public Sub SameNameShowsTheSongsAlike()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        TmpMain.CheckBoxSingerSpaceIsAlike.Checked = True
        TmpMain.ButtonAlikeSongName.PerformClick()
        ' With spaces ignored, only 1002 and 1003 are alike. With spaces counted, none are.
        Assert.Equal("1002,1003", Shown(1))
        TmpMain.ButtonUnFilter.PerformClick()
        TmpMain.CheckBoxSingerSpaceIsAlike.Checked = False
        TmpMain.ButtonAlikeSongName.PerformClick()
        Assert.Equal("", Shown(1))
    End Sub

    <Fact>
    Public Sub ChoosingASongShowsItAndPreviewsItsMpeg()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        Dim TmpFile As String = TmpDrive & "Songs/FF/10/FF1002.MPG"
        Directory.CreateDirectory(Path.GetDirectoryName(TmpFile))
        ' The four bytes are an MPEG pack start code, so the file is there to be previewed.
        File.WriteAllBytes(TmpFile, New Byte() {0, 0, 1, &HBA})
        SelectRows(1)
        Assert.Equal("甜蜜蜜", TmpMain.TextBoxSongName.Text)
        Assert.Equal("鄧麗君", TmpMain.TextBoxSinger1.Text)
        ' Both paths are turned to slashes and made full, so the player's URL and the expected
        ' path compare whatever separators each holds.
        Assert.Equal(Path.GetFullPath(TmpFile), Path.GetFullPath(TmpMain.AxWindowsMediaPlayer1.URL.Replace("\", "/")))
        TmpMain.ToolStripStatusLabelFilePath.PerformClick()
        ' Clicking the status label puts its path on the clipboard.
        Assert.Equal(TmpMain.ToolStripStatusLabelFilePath.Text, Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub NewSongDatesAndRankingLoadIntoTheListAndSave()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        File.WriteAllText(TmpDrive & "UDB/NEWSONGS.TXT", "1002=1412" & vbCrLf & "9999=1301")
        ' Lines are number=yyMM for new songs and number(rank) for hit songs; 9999 is not in the
        ' library.
        File.WriteAllText(TmpDrive & "UDB/HITSONGS.TXT", "20003(1)" & vbCrLf & "1001(2)")
        TmpMain.ToolStripMenuItemAddDate.PerformClick()
        TmpMain.ToolStripMenuItemTop.PerformClick()
        ' Only 1002 gets a date. The unknown 9999 is skipped.
        Assert.Equal("0,1412,0,0", Shown(ClassColumnIndex.ColumnIndexType.NewDate))
        Save(TmpDrive, ClassUdbSongType.UdbFormatType.SongS1)
        Open()
        ' After an SongS1 save and a reopen, both the ranks (20003 is 1, 1001 is 2) and the date
        ' are kept.
        Assert.Equal("2,0,0,1", Shown(ClassColumnIndex.ColumnIndexType.Hot))
        Assert.Equal("0,1412,0,0", Shown(ClassColumnIndex.ColumnIndexType.NewDate))
    End Sub
End Class
