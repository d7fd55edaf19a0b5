''' <summary>
''' Opening a drive's library and browsing it (the main window).
''' </summary>
Public Class LibraryTest

    ''' <summary>
    ''' Two songs share the singer 鄧麗君, so the three songs give two singers at the end. The third
    ''' song uses language 3, with the default index 2 and file type 8.
    ''' </summary>
    Private Shared ReadOnly Songs() As Song = {New Song("1001", "月亮代表我的心", "鄧麗君"), New Song("1002", "甜蜜蜜", "鄧麗君"), New Song("20003", "K歌之王", "陳奕迅", 3)}

    ''' <summary>
    ''' The theory runs once per format, with the file name that format writes under UDB/.
    ''' </summary>
    <Theory>
    <InlineData(ClassUdbSongType.UdbFormatType.SongS1, "SONGV1.UDB")>
    <InlineData(ClassUdbSongType.UdbFormatType.SongS0, "SONGDATA.UDB")>
    Public Sub ALibrarySavedToADriveLoadsBackWhenTheDriveIsChosen(ByVal TmpFormat As ClassUdbSongType.UdbFormatType, ByVal TmpFile As String)
        Dim TmpDrive As String = MakeDrive()
        FillGrid(Songs)
        Save(TmpDrive, TmpFormat)
        Assert.True(File.Exists(TmpDrive & "UDB/" & TmpFile))
        ' The grid is emptied before Open, so any rows found afterwards must come from the file
        ' just written and not from FillGrid.
        Program.Main.JkDataView1.RemoveAllItem()
        Open()
        ' Save already set UdbFormat, so this passes only if loading leaves it at the format of
        ' the file that was written.
        Assert.Equal(TmpFormat, UdbBase.UdbFormat)
        Assert.Equal(3, Program.Main.JkDataView1.RowAllCount)
        Assert.Equal("1001,1002,20003", Shown(1))
        Assert.Equal("月亮代表我的心,甜蜜蜜,K歌之王", Shown(7))
        Assert.Equal("鄧麗君,鄧麗君,陳奕迅", Shown(9))
        Assert.Equal(2, UdbBase.SingerData.Count)
        ' The window title gives the menu count, which is 8 for SongS1 and 4 for SongS0.
        Assert.Contains(If(TmpFormat = ClassUdbSongType.UdbFormatType.SongS1, "8", "4") & " Menu", Program.Main.Text)
    End Sub

    ''' <summary>
    ''' A Latin letter (high byte zero) before 一 (low byte zero) holds a 00 00 pair that is no
    ''' end of the name.
    ''' </summary>
    <Fact>
    Public Sub NamesWithALetterBeforeACharacterOfLowByteZeroLoadBackWhole()
        ' Both the name and the singer put a Latin letter right before 一.
        OpenLibrary({New Song("1001", "Say一聲", "Mr一")})
        Assert.Equal("Say一聲", Shown(7))
        Assert.Equal("Mr一", Shown(9))
    End Sub

    ''' <summary>
    ''' Answers the format window as a user would, with the 8-menu format.
    ''' </summary>
    Private Shared Sub AnswerFormat(ByVal sender As Object, ByVal e As EventArgs)
        ' VisibleChanged also fires when the window hides, so the early return keeps OK from being
        ' clicked on a closing window.
        If Not BaseVar.FmSelectHdFormat.Visible Then Exit Sub
        BaseVar.FmSelectHdFormat.RadioButtonMenu8.Checked = True
        BaseVar.FmSelectHdFormat.ButtonOK.PerformClick()
    End Sub

    <Fact>
    Public Sub ADriveWithBothFormatsKeepsTheChosenOneAndBacksUpTheOther()
        Dim TmpDrive As String = MakeDrive()
        FillGrid(Songs)
        ' Three songs are written as SongS0 and then one song as SongS1 on the same drive. The row
        ' count of 1 then shows which file was loaded.
        Save(TmpDrive, ClassUdbSongType.UdbFormatType.SongS0)
        FillGrid({Songs(0)})
        Save(TmpDrive, ClassUdbSongType.UdbFormatType.SongS1)
        ' Open shows the format window for this drive. The handler picks 8 menus, which is SongS1.
        AddHandler BaseVar.FmSelectHdFormat.VisibleChanged, AddressOf AnswerFormat
        Open()
        ' The handler is removed at once, so a later test that shows the format window is not
        ' answered by it.
        RemoveHandler BaseVar.FmSelectHdFormat.VisibleChanged, AddressOf AnswerFormat
        Assert.Equal(ClassUdbSongType.UdbFormatType.SongS1, UdbBase.UdbFormat)
        Assert.Equal(1, Program.Main.JkDataView1.RowAllCount)
        ' The SongS0 file is renamed with the Bak.4Menu. prefix, not kept beside the chosen one.
        Assert.True(File.Exists(TmpDrive & "UDB/Bak.4Menu.SONGDATA.UDB"))
        Assert.False(File.Exists(TmpDrive & "UDB/SONGDATA.UDB"))
    End Sub

    <Fact>
    Public Sub ADriveWithoutSongFilesOpensEmptyInTheChosenFormat()
        ' A new drive has no song files, so Open asks for the format, and the handler answers with
        ' SongS1.
        MakeDrive()
        AddHandler BaseVar.FmSelectHdFormat.VisibleChanged, AddressOf AnswerFormat
        Open()
        RemoveHandler BaseVar.FmSelectHdFormat.VisibleChanged, AddressOf AnswerFormat
        Assert.Equal(ClassUdbSongType.UdbFormatType.SongS1, UdbBase.UdbFormat)
        Assert.Equal(0, Program.Main.JkDataView1.RowAllCount)
    End Sub

    <Fact>
    Public Sub RefreshListsTheMachinesDrivesAgain()
        MakeDrive()
        Program.Main.Form1ButtonHdReNew.PerformClick()
        ' After the click, the list must match App.Drive in its first text and its count.
        Assert.Equal(App.Drive.DriveText(0), Program.Main.Form1ListBoxHd.Items(0))
        Assert.Equal(App.Drive.DriveCount, Program.Main.Form1ListBoxHd.Items.Count)
    End Sub

    <Fact>
    Public Sub SettingsAreKeptWhenTheWindowCloses()
        Dim TmpMain As Form1Main = Program.Main
        ' Names are written upper-case here and looked up lower-case at the end.
        File.WriteAllText(App.Relation & "SingerTable.txt", "B = M" & vbCrLf & "A = F", Text.Encoding.Unicode)
        SingerType.LoadSingerTable(App.Relation & "SingerTable.txt")
        TmpMain.ToolStripMenuItemDefPinyinCn.PerformClick()
        TmpMain.CheckBoxIsHdHaveNetwork.Checked = True
        ' The Setup menu's sort and language items, as the start builds them.
        Dim TmpSortName As String = TmpMain.JkDataView1.GetSortNames(2)
        Program.Run(TmpMain, "Form1MenuSetupSortMode_Click", New ToolStripMenuItem(TmpSortName) With {.Name = TmpSortName}, EventArgs.Empty)
        Program.Run(TmpMain, "Form1MenuSetupLang_Click", New ToolStripMenuItem("EN-English"), EventArgs.Empty)
        Assert.Equal(TmpMain.JkDataView1.GetSortValues(2), CInt(TmpMain.JkDataView1.SortValue))
        ' A Windows folder, read from the ini as the start reads it.
        App.Ini("MakeSongDiscDataPath") = "D:\new songs"
        ModuleBase.BaseVar.FmMakeSongDiscDataPath = App.Ini("MakeSongDiscDataPath")
        ' The closing handler is called directly, so the main window stays open for later tests.
        Program.Run(TmpMain, "Form1Main_FormClosing", TmpMain, New FormClosingEventArgs(CloseReason.UserClosing, False))
        ' Undoing the two settings after the close shows that the ini holds the values saved at
        ' the close.
        TmpMain.ToolStripMenuItemDefPinyinTw.PerformClick()
        TmpMain.CheckBoxIsHdHaveNetwork.Checked = False
        ' A new ClassIni reads the file on disk, not the program's copy.
        Dim TmpIni As New ClassIni(App.Ini.IniFile)
        Assert.Equal("CN", TmpIni("DefaultPinyin"))
        Assert.Equal("True", TmpIni("IsHdHaveNetwork"))
        Assert.Equal(TmpSortName, TmpIni("SortTypeStr"))
        Assert.Equal("EN-English", TmpIni("Language"))
        Assert.Equal(ModuleBase.BaseVar.FmMakeSongDiscDataPath, TmpIni("MakeSongDiscDataPath"))
        ' A new ClassSingerTypeText reads the table again as the close left it.
        Dim TmpSingers As New ClassSingerTypeText
        Assert.Equal("F", TmpSingers.GetSingerGender("a"))
        Assert.Equal("M", TmpSingers.GetSingerGender("b"))
    End Sub

    <Fact>
    Public Sub ClosingSavesSingerNamesThatHaveNoGenderLineYet()
        Dim TmpMain As Form1Main = Program.Main
        Dim TmpTable As String = App.Relation & "SingerTable.txt"
        ' The table's bytes are kept so the Finally block can restore it for other tests.
        Dim TmpKept() As Byte = File.ReadAllBytes(TmpTable)
        Try
            File.Delete(TmpTable)
            File.WriteAllText(App.Relation & "SingerName.txt", "A" & vbCrLf & "B", Text.Encoding.Unicode)
            File.WriteAllText(App.Relation & "SingerGender.txt", "F", Text.Encoding.Unicode)
            SingerType = New ClassSingerTypeText
            Program.Run(TmpMain, "Form1Main_FormClosing", TmpMain, New FormClosingEventArgs(CloseReason.UserClosing, False))
            ' Two names but only one gender line, so the close writes X for the second name.
            Assert.Equal("F" & vbCrLf & "X", File.ReadAllText(App.Relation & "SingerGender.txt"))
        Finally
            File.Delete(App.Relation & "SingerName.txt")
            File.Delete(App.Relation & "SingerGender.txt")
            File.WriteAllBytes(TmpTable, TmpKept)
            ' The singer data is rebuilt from the restored table, so later tests see the usual
            ' singers.
            SingerType = New ClassSingerTypeText
        End Try
    End Sub
End Class
