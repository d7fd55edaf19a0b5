Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' The add-songs window: its sources, the file-name parsing, the conversions and the import into a
''' library.
''' </summary>
Public Class AddSongTest

    Private Shared Function AddSongFm() As Form3AddSong
        ' Reads the main window's non-public AddSongFm field by reflection. The tests can then
        ' wait for the same window object that the menu shows, and can hand it to Program.Run to
        ' call its private handlers.
        Return CType(GetType(Form1Main).GetField("AddSongFm", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Program.Main), Form3AddSong)
    End Function

    ''' <summary>
    ''' Opens the add-songs window from the main window's menu and runs TmpJob in it. The window is
    ''' modal, so the job runs from a timer once the window shows, and then closes it.
    ''' </summary>
    Private Shared Sub InAddSongWindow(ByVal TmpJob As Action(Of Form3AddSong))
        Dim TmpFm As Form3AddSong = AddSongFm()
        ' The job's exception is kept here, not let out of the Tick handler. It is rethrown with
        ' its first stack trace only after the click below returns, so a failed assert shows in
        ' the test itself.
        Dim TmpError As ExceptionDispatchInfo = Nothing
        Dim TmpTimer As New Timer With {.Interval = 10}
        AddHandler TmpTimer.Tick, Sub(s, e)
                                      ' Ticks can come before the click has shown the window; they
                                      ' do nothing until it is visible.
                                      If Not TmpFm.Visible Then Return
                                      ' The timer is stopped before the job runs. Clicks inside
                                      ' the job can pump messages, and a still-running timer could
                                      ' then start the job a second time.
                                      TmpTimer.Stop()
                                      Try
                                          TmpJob(TmpFm)
                                      Catch ex As Exception
                                          TmpError = ExceptionDispatchInfo.Capture(ex)
                                      End Try
                                      ' Closing runs whether the job passed or failed. That ends
                                      ' the window's modal loop, so the menu click below can
                                      ' return.
                                      TmpFm.Close()
                                  End Sub
        ' The timer must start before the click, because PerformClick does not return until the
        ' window is closed again.
        TmpTimer.Start()
        Program.Main.Form1ToolStripMenuItemAddSong.PerformClick()
        TmpTimer.Dispose()
        If TmpError IsNot Nothing Then TmpError.Throw()
    End Sub

    Private Shared Function NewDir() As String
        ' A GUID in "N" form gives each test its own empty folder. The trailing "/" lets callers
        ' add a file name with a plain &.
        Dim TmpDir As String = Path.Combine(Path.GetTempPath, "AddSong" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(TmpDir)
        Return TmpDir
    End Function

    ''' <summary>
    ''' Drops files on the list and parses their names as number, song name and singers.
    ''' </summary>
    Private Shared Sub DropFiles(ByVal Fm As Form3AddSong, ByVal ParamArray TmpFiles() As String)
        ' The three column choosers are set here so that each file name splits the same way
        ' whatever an earlier test left in them. In the first test, "12345_…_…&…" puts its parts
        ' into columns 1, 7 and 9.
        Fm.ComboBoxColumn1.SelectedIndex = 0
        Fm.ComboBoxColumn2.SelectedIndex = 1
        Fm.ComboBoxColumn3.SelectedIndex = 2
        ' The window is one object kept by the main window and shown again for every test, so rows
        ' from earlier drops are cleared first.
        Fm.JkDataView1.RemoveAllItem()
        Dim TmpData As New DataObject(DataFormats.FileDrop, TmpFiles)
        ' A real drag cannot be made in a test, so the private drop handler is called by name. It
        ' gets file-drop data holding the paths as a string array, with zero key state and
        ' position.
        Program.Run(Fm, "JkDataView1_DragDrop", Fm.JkDataView1, New DragEventArgs(TmpData, 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
    End Sub

    <Fact>
    Public Sub DroppedFileNamesAreParsedIntoNumberNameAndSingers()
        Dim TmpDir As String = NewDir()
        ' The .txt file is dropped with the .MPG, and the count below shows that only the media
        ' file makes a row.
        File.WriteAllBytes(TmpDir & "12345_月亮_歌手甲&歌手乙.MPG", {0})
        File.WriteAllBytes(TmpDir & "notes.txt", {0})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, TmpDir & "12345_月亮_歌手甲&歌手乙.MPG", TmpDir & "notes.txt")
                            Assert.Equal(1, Fm.JkDataView1.RowAllCount)
                            Assert.Equal("12345", Fm.JkDataView1.Item(0, 1, True, ""))
                            Assert.Equal("月亮", Fm.JkDataView1.Item(0, 7, True, ""))
                            ' The third part keeps its "&" whole in one column; no split into more
                            ' singers is seen in the grid.
                            Assert.Equal("歌手甲&歌手乙", Fm.JkDataView1.Item(0, 9, True, ""))
                            ' A dropped .MPG gives "8" in column 12. The join and import tests
                            ' below compare their column 12 against this value.
                            Assert.Equal("8", Fm.JkDataView1.Item(0, 12, True, ""))
                        End Sub)
    End Sub

    <Fact>
    Public Sub DroppedTextAddsNoRow()
        InAddSongWindow(Sub(Fm)
                            Fm.JkDataView1.RemoveAllItem()
                            ' Plain text data, not a file drop, reaches the same handler and must
                            ' add nothing.
                            Program.Run(Fm, "JkDataView1_DragDrop", Fm.JkDataView1, New DragEventArgs(New DataObject(DataFormats.Text, "月亮"), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
                            Assert.Equal(0, Fm.JkDataView1.RowAllCount)
                        End Sub)
    End Sub

    <Fact>
    Public Sub FilterAndSameNameButtonsWorkOnTheWindowsOwnList()
        Dim TmpDir As String = NewDir()
        ' The last two files share a name, and their singers differ only by a space ("yz" and "y
        ' z").
        File.WriteAllBytes(TmpDir & "1_甲_x.MPG", {0})
        File.WriteAllBytes(TmpDir & "2_乙_yz.MPG", {0})
        File.WriteAllBytes(TmpDir & "3_乙_y z.MPG", {0})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, Directory.GetFiles(TmpDir))
                            Fm.CheckBoxSingerSpaceIsAlike.Checked = True
                            Fm.ButtonAlikeSongName.PerformClick()
                            ' With the space-alike box checked, files 2 and 3 count as the same
                            ' song, so two rows stay shown.
                            Assert.Equal(2, Fm.JkDataView1.RowCount)
                            Fm.CheckBoxSingerSpaceIsAlike.Checked = False
                            Fm.ButtonAlikeSongName.PerformClick()
                            ' With the box cleared, "yz" and "y z" differ and no row is alike.
                            ' RowCount counts shown rows, while RowAllCount counts every row.
                            Assert.Equal(0, Fm.JkDataView1.RowCount)
                            Fm.ListBoxFilter.SelectedIndex = 1
                            Fm.TextBoxFilter.Text = "乙"
                            Fm.ButtonFilter.PerformClick()
                            ' The filter text occurs only in the names of files 2 and 3, so two
                            ' rows remain and the first is file 2.
                            Assert.Equal(2, Fm.JkDataView1.RowCount)
                            Assert.Equal("2", Fm.JkDataView1.Item(0, 1, True, ""))
                            Fm.ButtonUnFilter.PerformClick()
                            ' Unfiltering shows all three again, so the filter and same-name
                            ' buttons only hid rows in the window's list.
                            Assert.Equal(3, Fm.JkDataView1.RowCount)
                        End Sub)
    End Sub

    <Fact>
    Public Sub SelectedRowsAreNumberedGivenASingerAndRemoved()
        Dim TmpDir As String = NewDir()
        File.WriteAllBytes(TmpDir & "1_甲_x.MPG", {0})
        File.WriteAllBytes(TmpDir & "2_乙_yz.MPG", {0})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, Directory.GetFiles(TmpDir))
                            Fm.ButtonSelAll.PerformClick()
                            ' An empty number box numbers nothing.
                            Dim TmpNumbers As String() = {Fm.JkDataView1.Item(0, 1, True, ""), Fm.JkDataView1.Item(1, 1, True, "")}
                            Fm.TextBoxNumber.Text = ""
                            Fm.ButtonAutoNumber.PerformClick()
                            Assert.Equal(TmpNumbers, {Fm.JkDataView1.Item(0, 1, True, ""), Fm.JkDataView1.Item(1, 1, True, "")})
                            Fm.TextBoxNumber.Text = "0099"
                            Fm.ButtonAutoNumber.PerformClick()
                            ' Numbering keeps the width of the typed number and counts up one per
                            ' selected row: "0099", then "0100".
                            Assert.Equal({"0099", "0100"}, {Fm.JkDataView1.Item(0, 1, True, ""), Fm.JkDataView1.Item(1, 1, True, "")})
                            Fm.TextBoxSinger1.Text = "歌手丁"
                            Fm.ButtonSingerChange.PerformClick()
                            ' Row 1 gets the singer too, because the whole selection is changed
                            ' and not only the first row.
                            Assert.Equal("歌手丁", Fm.JkDataView1.Item(1, 9, True, ""))
                            Fm.Form1ButtonDelete.PerformClick()
                            ' Delete removes every selected row, and after select-all that is the
                            ' whole list.
                            Assert.Equal(0, Fm.JkDataView1.RowAllCount)
                        End Sub)
    End Sub

    <Fact>
    Public Sub JoinAllMakesOneSongOfTheFilesOfOneNameAndSinger()
        Dim TmpDir As String = NewDir()
        File.WriteAllBytes(TmpDir & "12345_月亮_歌手甲.MPG", {0})
        ' The first two files differ only in extension, and the third has another number and
        ' singer, so Join All can merge only the first pair.
        File.WriteAllBytes(TmpDir & "12345_月亮_歌手甲.DVD", {0})
        File.WriteAllBytes(TmpDir & "12346_月亮_歌手乙.MPG", {0})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, Directory.GetFiles(TmpDir))
                            Fm.ButtonSongJoinAll.PerformClick()
                            Assert.Equal(2, Fm.JkDataView1.RowAllCount)
                            Dim TmpRow As Integer = Fm.JkDataView1.FindAllItem(1, "12345", 0)
                            ' The joined row's column 12 becomes 12, not the 8 a lone MPG gets.
                            Assert.Equal(12, CInt(Fm.JkDataView1.SourceItem(TmpRow, 12, True, 0)))
                            ' Column 22 holds one CRLF-separated entry for each joined file, two
                            ' here.
                            Assert.Equal(2, Split(CStr(Fm.JkDataView1.SourceItem(TmpRow, 22, True, "")), vbCrLf).Length)
                        End Sub)
    End Sub

    <Fact>
    Public Sub SongListTxtInCodePage950GivesSongsWithLanguageIndexAndSinger()
        Dim TmpDir As String = NewDir()
        ' The first line is "SONGLIST". The song line carries a number with a letter after it, two
        ' folder names and a file name of name_singer.
        File.WriteAllText(TmpDir & "SongList.Txt", "SONGLIST" & vbCrLf & "12345M\國語\二字部\月亮_歌手甲.MPG" & vbCrLf, Text.Encoding.GetEncoding(950))
        Dim TmpLoad As New ClassLoadUDBSongList With {.Drive = TmpDir}
        Dim TmpData As ClassSongDataType = TmpLoad.LoadSongList(UdbBase.SingerData, BaseVar.PinyinIsCn, False, Nothing, True)
        Assert.Equal(1, TmpData.SongCount)
        ' The letter after the digits is dropped from the number.
        Assert.Equal("12345", TmpData.SongNumber(0))
        Assert.Equal("月亮", TmpData.SongName(0))
        Assert.Equal("歌手甲", TmpData.SongSinger(0))
        ' The two folder names give language 1 and index 2.
        Assert.Equal({1, 2}, {CInt(TmpData.SongLang(0)), CInt(TmpData.SongNdx(0))})
        ' The file path is Drive followed by the line's path after the number part, with its
        ' backslashes kept.
        Assert.Equal(TmpDir & "國語\二字部\月亮_歌手甲.MPG", TmpData.SongFilePathName(0))
    End Sub

    ''' <summary>
    ''' Writes a one-sheet .xlsx (a zip of XML with inline strings) holding the rows.
    ''' </summary>
    Private Shared Sub WriteXlsx(ByVal TmpFile As String, ByVal ParamArray TmpRows()() As String)
        ' Each cell is an inline string, so no shared-strings part is needed. Cell references come
        ' from ChrW(65 + C), so a row can have at most 26 columns (A to Z); the test below uses 17
        ' (A to Q).
        Dim TmpSheet As New Text.StringBuilder("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
        For R As Integer = 0 To TmpRows.Length - 1
            TmpSheet.Append("<row r=""" & (R + 1) & """>")
            For C As Integer = 0 To TmpRows(R).Length - 1
                TmpSheet.Append("<c r=""" & ChrW(65 + C) & (R + 1) & """ t=""inlineStr""><is><t>" & TmpRows(R)(C) & "</t></is></c>")
            Next
            TmpSheet.Append("</row>")
        Next
        TmpSheet.Append("</sheetData></worksheet>")
        ' One relationships template is filled twice, with {0} as the relationship type and {1} as
        ' the target.
        Dim TmpRel As String = "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/{0}"" Target=""{1}""/></Relationships>"
        ' These are the parts a reader needs: content types, the root relationships pointing to
        ' the workbook, the workbook naming sheet rId1, and its relationships pointing rId1 to
        ' sheet1.
        Dim TmpParts As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", String.Format(TmpRel, "officeDocument", "xl/workbook.xml")},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", String.Format(TmpRel, "worksheet", "worksheets/sheet1.xml")},
            {"xl/worksheets/sheet1.xml", TmpSheet.ToString}}
        ' The archive owns the FileStream. Ending the Using closes both, so the .xlsx is complete
        ' before the loader opens it.
        Using TmpZip As New IO.Compression.ZipArchive(File.Create(TmpFile), IO.Compression.ZipArchiveMode.Create)
            For Each TmpPart As KeyValuePair(Of String, String) In TmpParts
                ' Each entry's writer is disposed before the next CreateEntry, because a
                ' ZipArchive in Create mode allows only one open entry at a time.
                Using TmpWriter As New StreamWriter(TmpZip.CreateEntry(TmpPart.Key).Open)
                    TmpWriter.Write(TmpPart.Value)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SonglistXlsxIsReadThroughOleDbByColumn()
        Dim TmpDir As String = NewDir()
        File.WriteAllBytes(TmpDir & "rain.MPG", {0})
        ' The first row is the header. In the data row, the language, index, group and party cells
        ' are text, and the file cell is a name relative to the folder.
        WriteXlsx(TmpDir & "songlist.xlsx",
                  {"No", "Key", "Lang", "Ndx", "Groups", "Party", "Name", "PY", "S1", "S1PY", "S1Key", "S1Cty", "S2", "S2PY", "S2Key", "S2Cty", "File"},
                  {"54321", "F", "台語", "三字部", "流行", "情歌", "雨夜花", "", "歌手丙", "", "F", "", "", "", "", "", "rain.MPG"})
        Dim TmpLoad As New ClassLoadUDBSongList With {.Drive = TmpDir}
        Dim TmpData As ClassSongDataType = TmpLoad.LoadExcelXls(UdbBase.SingerData, BaseVar.PinyinIsCn)
        Assert.Equal(1, TmpData.SongCount)
        Assert.Equal("54321", TmpData.SongNumber(0))
        Assert.Equal("雨夜花", TmpData.SongName(0))
        Assert.Equal("歌手丙", TmpData.SongSinger(0))
        ' The four text cells become the numbers 2, 3, 1 and 1.
        Assert.Equal({2, 3, 1, 1}, {CInt(TmpData.SongLang(0)), CInt(TmpData.SongNdx(0)), CInt(TmpData.Groups(0)), CInt(TmpData.Party(0))})
        ' The relative file name is joined to Drive.
        Assert.Equal(TmpDir & "rain.MPG", TmpData.SongFilePathName(0))
    End Sub

    ''' <summary>
    ''' A VCD track: a 44-byte RIFF/CDXA header, then sectors of 24 + 2324 + 4 bytes whose data
    ''' starts with an MPEG pack header. Returns the MPEG the sectors hold.
    ''' </summary>
    Private Shared Function MakeDat(ByVal TmpFile As String, ByVal TmpSectors As Integer) As Byte()
        ' One sector makes a file of 44 + 2352 = 2396 bytes. The expected MPEG is 2324 bytes.
        Dim TmpBytes(44 + TmpSectors * 2352 - 1) As Byte
        Dim TmpMpeg(TmpSectors * 2324 - 1) As Byte
        Text.Encoding.ASCII.GetBytes("RIFF").CopyTo(TmpBytes, 0)
        ' Only the "RIFF" and "CDXAfmt " markers are written; every other header byte stays zero.
        Text.Encoding.ASCII.GetBytes("CDXAfmt ").CopyTo(TmpBytes, 8)
        For I As Integer = 0 To TmpSectors - 1
            ' Each sector's 2324 data bytes are the pack start code 00 00 01 BA followed by 2320
            ' copies of I + 7, so no two sectors hold the same bytes.
            Dim TmpData() As Byte = New Byte() {0, 0, 1, &HBA}.Concat(Enumerable.Repeat(CByte(I + 7), 2320)).ToArray
            ' The data goes after the 24-byte sector head, which leaves the sector's last 4 bytes
            ' at zero.
            TmpData.CopyTo(TmpBytes, 44 + I * 2352 + 24)
            ' The same data is laid end to end here, so the result is exactly what extraction must
            ' give back.
            TmpData.CopyTo(TmpMpeg, I * 2324)
        Next
        File.WriteAllBytes(TmpFile, TmpBytes)
        Return TmpMpeg
    End Function

    <Fact>
    Public Sub VcdTrackTypedInIsImportedAsAnMpg()
        Dim TmpSrc As String = NewDir()
        Dim TmpLib As String = OpenLibrary({New Song("1001", "月亮代表我的心", "鄧麗君")})
        Directory.CreateDirectory(TmpSrc & "MPEGAV")
        Dim TmpMpeg() As Byte = MakeDat(TmpSrc & "MPEGAV/AVSEQ01.DAT", 1)
        InAddSongWindow(Sub(Fm)
                            Fm.JkDataView1.RemoveAllItem()
                            ' The VCD folder's list is loaded outside the window and put into its
                            ' grid through the private TmpDataToJkView, in place of a drop.
                            Program.Run(Fm, "TmpDataToJkView", New ClassLoadUDBSongList().LoadVCDFileList(TmpSrc), Fm.JkDataView1)
                            Fm.ButtonSelAll.PerformClick()
                            ' Row 0 is made the current row before the number and name boxes are
                            ' filled for it.
                            Fm.JkDataView1.SelectIndex = 0
                            Fm.TextBoxNumber.Text = "7703"
                            Fm.TextBoxSongName.Text = "雨"
                            Fm.ComboBoxLang.SelectedIndex = 0
                            ' Encoding is off, so the library file can be compared byte for byte
                            ' with the MPEG.
                            Fm.CheckBoxIsEnc.Checked = False
                            Fm.TabControl1.SelectedTab = Fm.TabPageOptionOutput
                            Fm.ButtonRunAddSong.PerformClick()
                        End Sub)
        ' The number 7703 is padded with F to six characters, FF7703. Its first two pairs, FF and
        ' 77, name the folders. The file holds the sectors' data, not the raw .DAT.
        Assert.Equal(TmpMpeg, File.ReadAllBytes(TmpLib & "Songs/FF/77/FF7703.MPG"))
        Dim TmpRow As Integer = Program.Main.JkDataView1.FindAllItem(1, "7703", 0)
        Assert.Equal("雨", Program.Main.JkDataView1.SourceItem(TmpRow, 7, True, ""))
        ' The new song in the main list has the typed name and the same column 12 value as a
        ' dropped MPG.
        Assert.Equal(8, CInt(Program.Main.JkDataView1.SourceItem(TmpRow, 12, True, 0)))
    End Sub

    <Fact>
    Public Sub ImportRefusesANumberOfMoreThanSixDigitsAndGoesOn()
        Dim TmpSrc As String = NewDir()
        OpenLibrary({New Song("1001", "月亮代表我的心", "鄧麗君")})
        ' This number has seven digits. The other file is a normal six-or-fewer number that must
        ' still be imported.
        File.WriteAllBytes(TmpSrc & "1234567_月亮_歌手甲.MPG", {1})
        File.WriteAllBytes(TmpSrc & "7704_雨_歌手乙.MPG", {2})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, Directory.GetFiles(TmpSrc))
                            Fm.ButtonSelAll.PerformClick()
                            Fm.ComboBoxLang.SelectedIndex = 0
                            Fm.CheckBoxIsEnc.Checked = False
                            Fm.TabControl1.SelectedTab = Fm.TabPageOptionOutput
                            Fm.ButtonRunAddSong.PerformClick()
                            ' The refused row stays in the window, and its column 0 starts with
                            ' the current language's "Error" text.
                            Assert.StartsWith(App.Lang("Error"), CStr(Fm.JkDataView1.SourceItem(Fm.JkDataView1.FindAllItem(1, "1234567", 0), 0, True, "")))
                        End Sub)
        Assert.Equal(-1, Program.Main.JkDataView1.FindAllItem(1, "1234567", 0))
        ' The refused song is absent from the main list, but 7704 is there, so one refusal does
        ' not stop the rest of the batch.
        Assert.True(Program.Main.JkDataView1.FindAllItem(1, "7704", 0) > -1)
    End Sub

    <Fact>
    Public Sub CdgBinBecomesAnMp3GHoldingLamesMp3()
        Dim TmpDir As String = NewDir()
        ' Four whole sectors of 2448 bytes each.
        Dim TmpBin(4 * 2448 - 1) As Byte
        For I As Integer = 0 To TmpBin.Length - 1
            ' Filled with (I × 37) mod 256, so the input is not all zero.
            TmpBin(I) = CByte((I * 37) And &HFF)
        Next
        File.WriteAllBytes(TmpDir & "song.BIN", TmpBin)
        ' The private converter is called directly; 0 is the result these converters give on
        ' success.
        Assert.Equal(0, Program.Run(AddSongFm, "RunBin2MP3G", TmpDir & "song.BIN", TmpDir & "FF0001.MP3", False))
        Dim TmpMp3G() As Byte = File.ReadAllBytes(TmpDir & "FF0001.MP3")
        Assert.Equal("MP3G", Text.Encoding.ASCII.GetString(TmpMp3G, 0, 4))
        ' The converted file starts with "MP3G", and the check also reads &HFF at byte 1024.
        Assert.Equal(&HFF, CInt(TmpMp3G(1024)))
        ' A part sector at the end of the BIN is left out, not read as a whole one.
        File.WriteAllBytes(TmpDir & "part.BIN", TmpBin.Concat(New Byte(1999) {}).ToArray)
        ' Here the input is 4 × 2448 + 2000 bytes.
        Assert.Equal(0, Program.Run(AddSongFm, "RunBin2MP3G", TmpDir & "part.BIN", TmpDir & "FF0002.MP3", False))
    End Sub

    <Fact>
    Public Sub AviBecomesAnMp4ThroughFfmpeg()
        Dim TmpDir As String = NewDir()
        ' ffmpeg makes a 0.4-second 32×32 test picture with sine sound, using MJPEG video and PCM
        ' audio in an AVI. It is found on PATH because UseShellExecute is off.
        Dim TmpArgs As String = "-y -loglevel error -f lavfi -i testsrc=size=32x32:rate=5:duration=0.4 -f lavfi -i sine=duration=0.4 -c:v mjpeg -c:a pcm_s16le " & TmpDir & "clip.avi"
        Process.Start(New ProcessStartInfo("ffmpeg", TmpArgs) With {.UseShellExecute = False}).WaitForExit()
        Assert.Equal(0, Program.Run(AddSongFm, "RunAvi2MP4", TmpDir & "clip.avi", TmpDir & "FF0001.MP4", "", False))
        ' Bytes 4 to 7 of an MP4 are "ftyp", the type of the box that opens the file.
        Assert.Equal("ftyp", Text.Encoding.ASCII.GetString(File.ReadAllBytes(TmpDir & "FF0001.MP4"), 4, 4))
    End Sub

    <Fact>
    Public Sub EncodedFileIsReEncodedFromTheOldCode()
        Dim TmpDir As String = NewDir()
        Dim TmpPlain() As Byte = {1, 2, 3, 250, 0}
        File.WriteAllBytes(TmpDir & "a.MPG", TmpPlain)
        Assert.Equal(0, Program.Run(AddSongFm, "RunGetEnc", TmpDir & "a.MPG", TmpDir & "a.MGX", 0))
        ' The .MGX no longer holds the plain bytes.
        Assert.NotEqual(TmpPlain, File.ReadAllBytes(TmpDir & "a.MGX"))
        ' The file is re-encoded from UdbBase.EncCode to &H1234, and decoding with &H1234 below
        ' must give the first five bytes back.
        Assert.Equal(0, Program.Run(AddSongFm, "RunChangeEnc", TmpDir & "a.MGX", UdbBase.EncCode, TmpDir & "b.MGX", &H1234))
        ' Code and Sou are set before Run, which leaves the decoded bytes in Dst.
        Dim TmpEnc As New ClassEvmeTorEnc With {.Code = &H1234, .Sou = File.ReadAllBytes(TmpDir & "b.MGX")}
        TmpEnc.Run()
        Assert.Equal(TmpPlain, TmpEnc.Dst)
    End Sub

    <Fact>
    Public Sub ImportEncodesIntoTheLibraryAndSavesItsList()
        Dim TmpSrc As String = NewDir()
        Dim TmpLib As String = OpenLibrary({New Song("1001", "月亮代表我的心", "鄧麗君")})
        File.WriteAllBytes(TmpSrc & "7701_月亮_歌手甲.MPG", {1, 2, 3})
        File.WriteAllBytes(TmpSrc & "7702_雨夜花_歌手乙.MP3", {4, 5})
        ' The CDG has the MP3's name, so it joins that row and two rows are expected, not three.
        File.WriteAllBytes(TmpSrc & "7702_雨夜花_歌手乙.CDG", {6})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, Directory.GetFiles(TmpSrc))
                            Assert.Equal(2, Fm.JkDataView1.RowAllCount)
                            Fm.ButtonSelAll.PerformClick()
                            Fm.ComboBoxLang.SelectedIndex = 0
                            Fm.CheckBoxIsEnc.Checked = True
                            Fm.TabControl1.SelectedTab = Fm.TabPageOptionOutput
                            Fm.ButtonRunAddSong.PerformClick()
                            Fm.ButtonSelAll.PerformClick()
                            Fm.ButtonCheckFilterHaveSong.PerformClick()
                            ' After the import, the have-song check marks the first row "O".
                            Assert.Equal("O", Fm.JkDataView1.Item(0, 0, True, ""))
                        End Sub)
        Dim TmpEnc As New ClassEvmeTorEnc With {.Code = UdbBase.EncCode, .Sou = File.ReadAllBytes(TmpLib & "Songs/FF/77/FF7701.MGX")}
        TmpEnc.Run()
        ' With encoding on, the MPG is stored as .MGX, and the library's code decodes it to the
        ' source bytes.
        Assert.Equal(New Byte() {1, 2, 3}, TmpEnc.Dst)
        ' Without the licence's MP3G flag the MP3 goes in plain, though its CDG is beside it.
        TmpEnc.Sou = File.ReadAllBytes(TmpLib & "Songs/FF/77/FF7702.M3X")
        TmpEnc.Run()
        Assert.Equal(New Byte() {4, 5}, TmpEnc.Dst)
        ' The song list entry is split on "=" and CR, and piece 1 is the date after the first "=".
        ' It must be this month as yyMM.
        Assert.Equal(Format(Date.Now, "yyMM"), File.ReadAllText(TmpLib & "UDB/NEWSONGS.TXT").Split("="c, ChrW(13))(1))
        ' The library opened again finds the new songs' files; the old song has none.
        Open()
        Dim TmpView As MelnoNor.JkDataView = Program.Main.JkDataView1
        Dim TmpRow As Integer = TmpView.FindAllItem(1, "7702", 0)
        ' The reopened row has the name, the singer, "16" in column 12, and "O" in column 20.
        Assert.Equal({"雨夜花", "歌手乙", "16", "O"}, {TmpView.SourceItem(TmpRow, 7, True, ""), TmpView.SourceItem(TmpRow, 9, True, ""), TmpView.SourceItem(TmpRow, 12, True, ""), TmpView.SourceItem(TmpRow, 20, True, "")})
        Assert.Equal("X", TmpView.SourceItem(TmpView.FindAllItem(1, "1001", 0), 20, True, ""))
        ' With the flag, as after a passed licence check, the MP3 and its CDG become one MP3G.
        ModuleBase.App.License.IsSupperMp3G = True
        ' The licence flag is shared by every test, so Finally turns it off again even if the call
        ' throws.
        Try
            ' The source MP3 has its CDG beside it, and the flag now lets the two become one file.
            Assert.Equal(0, Program.Run(AddSongFm, "RunAddMp3File", TmpSrc & "7702_雨夜花_歌手乙.MP3", TmpSrc & "g.MP3", False))
        Finally
            ModuleBase.App.License.IsSupperMp3G = False
        End Try
        Assert.Equal("MP3G", Text.Encoding.ASCII.GetString(File.ReadAllBytes(TmpSrc & "g.MP3"), 0, 4))
    End Sub

    <Fact>
    Public Sub ImportOfAnotherFileTypeOfASongSavesItWithTheSong()
        Dim TmpSrc As String = NewDir()
        OpenLibrary({New Song("1001", "月亮", "歌手甲")})
        File.WriteAllBytes(TmpSrc & "1001_月亮_歌手甲.DVD", {1})
        InAddSongWindow(Sub(Fm)
                            DropFiles(Fm, Directory.GetFiles(TmpSrc))
                            Fm.ButtonSelAll.PerformClick()
                            Fm.ComboBoxLang.SelectedIndex = 0
                            Fm.TabControl1.SelectedTab = Fm.TabPageOptionOutput
                            Fm.ButtonRunAddSong.PerformClick()
                        End Sub)
        ' The library opened again holds the song's MPG and DVD types.
        Open()
        Dim TmpView As MelnoNor.JkDataView = Program.Main.JkDataView1
        ' After reopening, the song's column 12 is "12", the value the Join All test gave an MPG
        ' with a DVD.
        Assert.Equal("12", TmpView.SourceItem(TmpView.FindAllItem(1, "1001", 0), 12, True, ""))
    End Sub
End Class
