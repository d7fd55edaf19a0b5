''' <summary>
''' The main window's editing jobs, each written back to the drive and read again.
''' </summary>
Public Class EditTest

    ''' <summary>
    ''' 1002 and 20003 are made with extra arguments; the language test below expects 20003's column
    ''' 3 to be 3.
    ''' </summary>
    Private Shared ReadOnly Songs() As Song = {New Song("1001", "月亮代表我的心", "鄧麗君"), New Song("1002", "甜蜜蜜", "鄧麗君", 1, 2, 16), New Song("20003", "K歌之王", "陳奕迅", 3)}

    Private Shared Function SongFile(ByVal TmpDrive As String, ByVal TmpNumber As String, ByVal TmpExtension As String) As String
        ' NumberToPath's folder, with slashes, gets the number padded with F to six characters:
        ' "1002" gives ".../FF1002" plus the extension. Numbers must have at most six characters.
        ' The file's content is the number.
        Dim TmpFile As String = UdbBase.NumberToPath(TmpNumber, TmpDrive).Replace("\", "/") & StrDup(6 - TmpNumber.Length, "F") & TmpNumber & TmpExtension
        Directory.CreateDirectory(Path.GetDirectoryName(TmpFile))
        File.WriteAllText(TmpFile, TmpNumber)
        Return TmpFile
    End Function

    <Fact>
    Public Sub AnAppendLibraryKeepsItsSongsAndSingers()
        Dim TmpDrive As String = MakeDrive()
        FillGrid(Songs)
        Save(TmpDrive, ClassUdbSongType.UdbFormatType.AppEndS1)
        ' An append disc is read as the add-songs window reads one.
        Dim TmpSongs As New ClassSongDataType
        Dim TmpSingers As New ClassUdbSingerDataType
        ' LoadUdb returns the format it found, and the songs come back in saved order with their
        ' singers.
        Assert.Equal(ClassUdbSongType.UdbFormatType.AppEndS1, New ClassLoadUDBSongList().LoadUdb(TmpSongs, TmpSingers, False, TmpDrive & "UDB", True, True))
        Assert.Equal(New String() {"月亮代表我的心", "甜蜜蜜", "K歌之王"}, TmpSongs.SongName)
        Assert.Equal(New String() {"鄧麗君", "鄧麗君", "陳奕迅"}, TmpSongs.SongSinger)
    End Sub

    <Fact>
    Public Sub EditingASongsNumberMovesItsFilesAndSaves()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpOld As String = SongFile(TmpDrive, "1002", ".MP3")
        Dim TmpMain As Form1Main = Program.Main
        SelectRows(1)
        TmpMain.TextBoxNumber.Text = "3002"
        TmpMain.TextBoxSongName.Text = "甜蜜蜜2"
        TmpMain.FormButtonEditChange.PerformClick()
        Assert.False(File.Exists(TmpOld))
        ' The number change renamed the MP3 into the new number's folder and name.
        Assert.True(File.Exists(TmpDrive & "Songs/FF/30/FF3002.MP3"))
        Open()
        Assert.Equal("1001,3002,20003", Shown(1))
        Assert.Equal("月亮代表我的心,甜蜜蜜2,K歌之王", Shown(7))
        ' Right after a number change, a delete finds the song's files where they now are.
        SelectRows(1)
        TmpMain.TextBoxNumber.Text = "4002"
        TmpMain.FormButtonEditChange.PerformClick()
        TmpMain.Form1ButtonDelete.PerformClick()
        ' No file starting with FF is left anywhere under the drive.
        Assert.Empty(Directory.GetFiles(TmpDrive, "FF*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub EditingASongKeepsItsLanguageWhenTheLanguageFileIsNotInIdOrder()
        Dim TmpMain As Form1Main = Program.Main
        Dim TmpFile As String = App.LangPath & App.Lang("Lang ID FileName")
        Dim TmpKept() As Byte = File.ReadAllBytes(TmpFile)
        Try
            ' The language file is rewritten in UTF-16 with ids in the order 1, 3, 2, and
            ' ChangeLang reloads it.
            File.WriteAllText(TmpFile, "1=1=國語" & vbCrLf & "1=3=客語" & vbCrLf & "1=2=台語", Text.Encoding.Unicode)
            Program.Run(TmpMain, "ChangeLang", "EN-English")
            OpenLibrary(Songs)
            SelectRows(2)
            ' Song 20003 is saved with nothing changed, so its language must stay 3 and not take
            ' the id of list place 3.
            TmpMain.FormButtonEditChange.PerformClick()
            Open()
            Assert.Equal("1,1,3", Shown(3))
        Finally
            File.WriteAllBytes(TmpFile, TmpKept)
            ' The file's first bytes are put back and reloaded, so later tests see the usual
            ' languages.
            Program.Run(TmpMain, "ChangeLang", "EN-English")
        End Try
    End Sub

    <Fact>
    Public Sub TheEditChecksRefuseAnEmptyNameAndATakenNumber()
        OpenLibrary(Songs)
        ' CheckChange joins all its messages into one string, here both the taken number and the
        ' missing name. The row's own number is not counted as taken, so it returns "" below.
        Dim TmpSaid As String = Program.Run(Program.Main, "CheckChange", 1, "1001", "")
        Assert.Contains(App.Lang("InputNumberIsHave"), TmpSaid)
        Assert.Contains(App.Lang("NoInputSongName"), TmpSaid)
        Assert.Contains(App.Lang("NoInputNumber"), Program.Run(Program.Main, "CheckChange", 1, "", "x"))
        Assert.Equal("", Program.Run(Program.Main, "CheckChange", 1, "1002", "x"))
    End Sub

    <Fact>
    Public Sub EditingSeveralSongsNumbersThemInTurn()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        SelectRows(0, 2)
        TmpMain.TextBoxNumber.Text = "5001"
        TmpMain.FormButtonEditChange.PerformClick()
        Open()
        ' The selected rows 0 and 2 take 5001 and 5002 in turn, and row 1 is left as it was.
        Assert.Equal("5001,1002,5002", Shown(1))
    End Sub

    <Fact>
    Public Sub TheSingerBoxFindsAKnownSingerOrStartsANewOne()
        OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        SelectRows(2)
        TmpMain.TextBoxSinger1.Text = "鄧麗君"
        ' A known singer fills the ID box with its place in SingerData. An unknown one clears the
        ' ID and fills the pinyin box.
        Assert.Equal(CStr(UdbBase.SingerData.IndexOf("鄧麗君")), TmpMain.TextBoxSinger1ID.Text)
        TmpMain.TextBoxSinger1.Text = "張學友"
        Assert.Equal("", TmpMain.TextBoxSinger1ID.Text)
        Assert.Equal(MyPinYin.GetPinyinTwQuick("張學友"), TmpMain.TextBoxSinger1PinYin.Text)
        TmpMain.FormButtonEditChange.PerformClick()
        Open()
        Assert.Equal("鄧麗君,鄧麗君,張學友", Shown(9))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSongsAndTheirFiles()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpFile As String = SongFile(TmpDrive, "1001", ".MPG")
        ' The file path column is set so that the delete finds the file.
        Program.Main.JkDataView1.Item(0, ClassColumnIndex.ColumnIndexType.FilePath) = TmpFile
        SelectRows(0, 2)
        Program.Main.Form1ButtonDelete.PerformClick()
        Assert.False(File.Exists(TmpFile))
        Open()
        Assert.Equal("1002", Shown(1))
    End Sub

    <Fact>
    Public Sub JoinMovesTheOtherSongsFilesIntoTheChosenOne()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        TmpMain.JkDataView1.Item(1, ClassColumnIndex.ColumnIndexType.FilePath) = SongFile(TmpDrive, "1002", ".MP3")
        SelectRows(0, 1)
        ' The join click runs inside Program.Answering.
        Program.Answering(Sub() TmpMain.ButtonSongJoin.PerformClick())
        Assert.True(File.Exists(TmpDrive & "Songs/FF/10/FF1001.MP3"))
        Open()
        Assert.Equal("1001,20003", Shown(1))
        ' The kept song's file types become 8 Or 16 = 24, its own bit and that of the moved MP3.
        Assert.Equal(CStr(8 Or 16), CStr(TmpMain.JkDataView1.Item(0, ClassColumnIndex.ColumnIndexType.FileTypeId)))
    End Sub

    <Fact>
    Public Sub SortedSaveWritesTheSongsInPinyinOrder()
        OpenLibrary(Songs)
        Program.Main.ButtonSortUdb.PerformClick()
        Open()
        ' The sorted save writes the songs in this order, and a reopen keeps it.
        Assert.Equal("K歌之王,甜蜜蜜,月亮代表我的心", Shown(7))
    End Sub

    <Fact>
    Public Sub ConvertingBetweenTheMenuFormatsKeepsTheSongs()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        Program.Answering(Sub() TmpMain.Form1MenuTransform4Menu.PerformClick())
        Assert.Equal(ClassUdbSongType.UdbFormatType.SongS0, UdbBase.UdbFormat)
        ' Going to the four-menu format leaves a backup of the eight-menu list in the UDB folder.
        Assert.True(File.Exists(TmpDrive & "UDB/Bak.8Menu.SONGV1.UDB"))
        Program.Answering(Sub() TmpMain.Form1MenuTransform8Menu.PerformClick())
        Assert.Equal(ClassUdbSongType.UdbFormatType.SongS1, UdbBase.UdbFormat)
        ' Converting back gives SongS1 with all three songs.
        Assert.Equal("1001,1002,20003", Shown(1))
    End Sub

    <Fact>
    Public Sub ExportWritesTheSelectedSongsAsUnicodeLines()
        Dim TmpDrive As String = OpenLibrary(Songs)
        Dim TmpMain As Form1Main = Program.Main
        SelectRows(1)
        ' With an empty file name, the export is written as OutPut.TXT on the drive.
        TmpMain.SaveFileDialog1.FileName = ""
        Program.Answering(Sub() TmpMain.MenuItemOutPutTxt.PerformClick())
        Dim TmpLines() As String = Split(File.ReadAllText(TmpDrive & "OutPut.TXT", Text.Encoding.Unicode), vbCrLf)
        ' Split gives three pieces: a first line, the one selected song, and what follows the last
        ' line break.
        Assert.Equal(3, TmpLines.Length)
        ' Fields are quoted and comma-separated, and the language is written as its text, not its
        ' id.
        Assert.StartsWith("""1002"",""甜蜜蜜"",""" & LangNdx.AllDataLangId2Str(1), TmpLines(1))
        Assert.Contains(""",""MP3"",", TmpLines(1))
    End Sub
End Class
