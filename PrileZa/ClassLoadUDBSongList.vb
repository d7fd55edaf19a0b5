' Builds ClassSongDataType song tables from several catalogue sources: a spreadsheet read through
' OLE DB, backslash-delimited song list text with companion singer, new-song and hit-song text
' files, a fixed-width list, scanned media folders, and binary UDB song and singer files. Each
' loader first sizes the result arrays to the largest possible count and writes accepted entries
' without gaps from index 0. It then shrinks the arrays with ReDimArray(n, True) and sets
' ShowCount, or returns a fresh empty ClassSongDataType when nothing was accepted. Singers met
' along the way are looked up or added in the caller's ClassUdbSingerDataType, and each song keeps
' indexes into that table. The public fields carry state between calls: LoadSongList and LoadUdb
' set Drive, the new-song, hit-song and UDB code reads it, and the UDB parsers also read the
' UdbFormat that LoadUdb stores before calling them.
Imports System.IO
''' <summary>
''' Instances hold state: the fields below are overwritten by some loaders and read by others, so a
''' load sequence should reuse one object, while a new instance starts with an empty Drive and
''' UdbFormat None.
''' </summary>
Public Class ClassLoadUDBSongList

    ''' <summary>
    ''' Wildcard patterns handed to ClassFilePathTools.GetFilesPath by LoadMediaFile. A media file
    ''' whose extension is missing here is never scanned in, and a listed extension must still map
    ''' to a type ID above zero in Files2ClassSongDataType before it becomes a song, so a new format
    ''' needs an entry here and a matching type.
    ''' </summary>
    Public LoadFileType() As String = {"*.MPG", "*.DAT", "*.MPEG", "*.MD0", "*.DVD", "*.VCD", "*.MP3", "*.BIN", _
                                       "*.CDG", "*.MGX", "*.DVX", "*.VCX", "*.M3X", "*.UBX", "*.CGX", "*.MP4", "*.M4X", "*.AVI"}
    ''' <summary>
    ''' Code page 950 is used to read the song list, NEWSONGS.TXT, HITSONGS.TXT, the append list and
    ''' the fixed-width list. LoadSinger opens Song.txt with it but cuts columns with its own code
    ''' page 950 instance, and SingerData.txt is read as UTF-16, so changing this field does not
    ''' change those two.
    ''' </summary>
    Public FileEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(950)
    ''' <summary>
    ''' Folder prefix joined to file names by plain concatenation (Drive &amp; "SongList.Txt", Drive
    ''' &amp; "NEWSONGS.TXT"), so it must end in a path separator for those lookups to land inside
    ''' it. An explicit list file in LoadSongList replaces it with that file's root, and LoadUdb
    ''' replaces it with the UDB folder it is given.
    ''' </summary>
    Public Drive As String = ""  '匯入的資料Drive
    ''' <summary>
    ''' Read by LoadSongList when no list file is passed; passing a file stores it here, so a later
    ''' call without an argument reloads the same file.
    ''' </summary>
    Public SongListFilePath As String = ""  '匯入的檔案路徑 (包括檔案名稱)
    ''' <summary>
    ''' LoadUdb sets this before it dispatches to a parser, and LoadUDBS0 and LoadUDBS1 read it to
    ''' choose between the sibling Songs folder layout and the flat layout. Calling those parsers
    ''' directly uses whatever the last LoadUdb left; None, the value on a new instance, selects the
    ''' flat layout.
    ''' </summary>
    Public UdbFormat As ClassUdbSongType.UdbFormatType = ClassUdbSongType.UdbFormatType.None  'UDB format

    '讀取excel的資料(微軟Access)
    Public Function LoadExcelXls(ByRef TmpSingerData As ClassUdbSingerDataType, ByVal TmpPinyinIsCn As Boolean, Optional ByVal TmpMsgShowLabel As Object = Nothing, Optional ByVal TmpMsgProgressBar As Object = Nothing) As ClassSongDataType
        Dim SongLang As Integer, SongNdx As Integer, Groups As Integer, Party As Integer, SingerAttr As Integer
        LoadExcelXls = New ClassSongDataType
        Dim ConnStr As String
        Dim XlsFileStr As String
        Dim SongGender As Integer, SongFilePath As String, SongFilePathName As String
        Dim SongName As String
        Dim SongNamePH As String
        Dim TmpI As Integer
        Dim Cnt As Integer
        XlsFileStr = App.AddPath(Drive) & "songlist.xls"
        ' HDR=NO makes the first sheet row a data row, which the loop then filters out through its
        ' non-numeric first cell; IMEX=1 makes the provider read mixed-type columns as text, so
        ' song numbers arrive as strings.
        ConnStr = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & XlsFileStr & ";Extended Properties='Excel 8.0;HDR=NO;IMEX=1'"
        ' The xlsx workbook is tried only when the xls one is absent. When neither exists
        ' XlsFileStr ends empty and the function returns the empty ClassSongDataType created above
        ' without touching the progress controls.
        If Not System.IO.File.Exists(XlsFileStr) Then
            XlsFileStr = Drive & "songlist.xlsx"
            ConnStr = "Provider=Microsoft.Ace.OleDb.12.0;data source=" & XlsFileStr & ";Extended Properties='Excel 12.0; HDR=NO; IMEX=1'"
            If Not System.IO.File.Exists(XlsFileStr) Then
                XlsFileStr = ""
            End If
        End If
        If XlsFileStr <> "" Then
            Dim Cn As New OleDb.OleDbConnection
            Dim pd As New OleDb.OleDbCommand
            Dim dr As OleDb.OleDbDataReader = Nothing
            Dim SongCounts As Long
            Dim SelectStr As String, TableStr As String, xlSheet As System.Data.DataTable
            Dim Tmp As String, Tmp1 As String, TmpStr As String, TmpStr1 As String
            Dim Tmp2 As Integer, Tmp3 As Integer
            Dim SingerIdx1 As Integer, SingerIdx2 As Integer
            Dim TmpSinger1 As String, TmpSinger2 As String, TmpSingerPinyin As String
            Dim SongFile As Integer
            Dim TmpNo As Integer
            Cn.ConnectionString = ConnStr
            ' Try with Finally but no Catch: the reader and connection are closed even when
            ' opening the workbook or a query throws, and the exception still reaches the caller,
            ' which then receives no partial result.
            Try
            Cn.Open()
            pd.Connection = Cn
            If Cn.State = ConnectionState.Open Then
                ' The schema table restricted to type TABLE lists the sheets; column 2 of its
                ' first row is the table name, wrapped in brackets so a name containing spaces or
                ' a trailing $ can be used in SQL. Only that one sheet is loaded.
                xlSheet = Cn.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"}) '取得資料表名稱 ()
                If xlSheet.Rows.Count > 0 Then
                    TableStr = "[" & xlSheet.Rows(0).Item(2).ToString.Trim & "]" '取得工作表名稱
                    SongCounts = 0
                    ' The count sizes the arrays before the data pass. It includes every row the
                    ' provider returns, so one row is subtracted below for the heading: with 101
                    ' rows, SongCounts becomes 100 and the arrays get upper bound 99.
                    SelectStr = "SELECT count(*) as con FROM " & TableStr
                    pd.CommandText = SelectStr
                    dr = pd.ExecuteReader(System.Data.CommandBehavior.Default)
                    dr.Read()
                    SongCounts = Val(dr("con"))
                    dr.Close()
                    ' A sheet with one row or none counts as heading only and returns the empty
                    ' result.
                    If SongCounts > 1 Then
                        SongCounts = SongCounts - 1
                        ' Sized to the row count; accepted rows are written from index 0 through
                        ' Cnt and the arrays are trimmed to Cnt entries after the loop, so skipped
                        ' rows leave no gaps.
                        LoadExcelXls.ReDimArray(CInt(SongCounts - 1), False)
                        Cnt = 0
                        TmpI = -1
                        SelectStr = "SELECT * FROM " & TableStr
                        pd.CommandText = SelectStr
                        dr = pd.ExecuteReader(System.Data.CommandBehavior.Default)

                        Tmp = ""
                        ' The progress parameters are late-bound Objects, so any control exposing
                        ' Text, Minimum, Maximum, Value and Visible will do; when omitted, an
                        ' unattached Label and ProgressBar absorb the updates so the code below
                        ' needs no null checks.
                        If TmpMsgShowLabel Is Nothing Then
                            TmpMsgShowLabel = New System.Windows.Forms.Label
                        End If
                        If TmpMsgProgressBar Is Nothing Then
                            TmpMsgProgressBar = New System.Windows.Forms.ProgressBar
                        End If
                        Tmp = "(1/1)  " & App.Lang("The material writes down... Please later...")
                        TmpMsgShowLabel.Text = Tmp & " 0 / " & SongCounts
                        Tmp3 = 0
                        Tmp2 = 0
                        TmpMsgProgressBar.Minimum = 0
                        TmpMsgProgressBar.Maximum = SongCounts
                        TmpMsgProgressBar.Value = 0
                        TmpMsgProgressBar.Visible = True
                        My.Application.DoEvents()

                        ' Base folder for relative paths in column 16 and for the number-based
                        ' search when that column is blank; it is also stored on every song as
                        ' SongFilePath.
                        SongFilePath = App.AddPath(Drive)
                        While dr.Read()
                            ' The first cell must be a non-blank number. Any other row, such as a
                            ' heading, is skipped silently, is not logged anywhere and does not
                            ' advance Cnt.
                            Tmp1 = (dr(0).ToString & "").Trim
                            If Tmp1 <> "" AndAlso IsNumeric(Tmp1) Then

                                ' The display refreshes once Cnt has moved 10 past the last shown
                                ' value. DoEvents lets the window repaint and handle input during
                                ' the load, so other events can run while this loop is part-way
                                ' through.
                                If Cnt > Tmp2 + 9 Then
                                    Tmp2 = Cnt
                                    TmpMsgProgressBar.Value = Cnt
                                    TmpMsgShowLabel.Text = Tmp & " " & Cnt & " / " & SongCounts
                                    My.Application.DoEvents()
                                End If

                                ' UdbBase.SongFileType carries per-row state: it is reset here,
                                ' filled either from the file extension or by GetFilePathStr, then
                                ' read by IsHaveToTypeId now and by IsHaveToIdStr when the entry
                                ' is stored. This reset must stay ahead of both branches or a row
                                ' inherits the previous row's type.
                                UdbBase.SongFileType.InitialValue()
                                SongFilePathName = ""
                                '取得歌曲檔案路徑(包括檔案名稱)
                                TmpStr = (dr(16).ToString & "").Trim
                                If TmpStr <> "" Then
                                    ' A value containing either slash is taken as a full path,
                                    ' while a bare name such as 'A001.MPG' is joined to
                                    ' SongFilePath. The type ID comes from the extension before
                                    ' the existence check, and a missing file empties
                                    ' SongFilePathName so the row is dropped below.
                                    If TmpStr.IndexOf("\") >= 0 OrElse TmpStr.IndexOf("/") >= 0 Then
                                        SongFilePathName = TmpStr
                                    Else
                                        SongFilePathName = SongFilePath & TmpStr
                                    End If
                                    UdbBase.SongFileType.TypeStrToClassType(IO.Path.GetExtension(SongFilePathName))
                                    TmpI = UdbBase.SongFileType.IsHaveToTypeId()
                                    If Not System.IO.File.Exists(SongFilePathName) Then
                                        SongFilePathName = ""
                                    End If
                                Else
                                    ' With no file named, GetFilePathStr is asked to find one for
                                    ' the song number under SongFilePath; an empty return means no
                                    ' file, and the row is dropped.
                                    SongFilePathName = UdbBase.SongFileType.GetFilePathStr(SongFilePath, Tmp1, True, True, 255)
                                    TmpI = UdbBase.SongFileType.IsHaveToTypeId()
                                End If

                                If SongFilePathName <> "" Then
                                    ' IDs are reset per row so blank language or group cells give
                                    ' 0 rather than the previous row's values; GroupPartyToID
                                    ' fills each pair by reference.
                                    SongLang = 0 : SongNdx = 0 : Groups = 0 : Party = 0
                                    '取得語言與語種的ID
                                    TmpStr = (dr(2).ToString & "").Trim
                                    If TmpStr <> "" Then
                                        TmpStr1 = (dr(3).ToString & "").Trim
                                        ' Language and index are resolved together from columns 2
                                        ' and 3 through the same GroupPartyToID routine used for
                                        ' groups, and only when the language cell is non-blank.
                                        UdbBase.LangIdxStr.GroupPartyToID(TmpStr, TmpStr1, SongLang, SongNdx)
                                    End If
                                    '取得族群與黨派的ID
                                    TmpStr = (dr(4).ToString & "").Trim
                                    If TmpStr <> "" Then
                                        TmpStr1 = (dr(5).ToString & "").Trim
                                        UdbBase.GroupPartyStr.GroupPartyToID(TmpStr, TmpStr1, Groups, Party)
                                    End If
                                    TmpStr = (dr(1).ToString & "").Trim
                                    ' Column 1 holds the gender key text that SongKeyToByte turns
                                    ' into the numeric gender stored on the song.
                                    SongGender = UdbBase.SongType.SongKeyToByte(TmpStr)
                                    '取得歌名與拼音
                                    SongName = (dr(6).ToString & "").Trim
                                    SongNamePH = (dr(7).ToString & "").Trim
                                    ' Pinyin is generated only when column 7 is blank:
                                    ' MyPinYin.Text is set to the song name and the language picks
                                    ' the generator. Languages 1 to 4, 7 and 8 follow
                                    ' TmpPinyinIsCn, 6 and 9 to 14 use GetPinyinQuick, and 5 uses
                                    ' GetPinyinJpQuick; any other language, including 0 from a
                                    ' blank cell, leaves the pinyin empty.
                                    If SongNamePH = "" Then
                                        MyPinYin.Text = SongName
                                        Select Case SongLang
                                            Case 1, 2, 3, 4, 7, 8
                                                If TmpPinyinIsCn Then
                                                    SongNamePH = MyPinYin.GetPinyinQuick("")
                                                Else
                                                    SongNamePH = MyPinYin.GetPinyinTwQuick("")
                                                End If
                                            Case 6, 9, 10, 11, 12, 13, 14
                                                SongNamePH = MyPinYin.GetPinyinQuick("")
                                            Case 5
                                                SongNamePH = MyPinYin.GetPinyinJpQuick("")
                                        End Select
                                    End If
                                    '取得歌星資料並分配正確位置於SongData裡面
                                    SingerIdx1 = -1
                                    SingerIdx2 = -1
                                    ' The first singer's columns 8 to 11 are read only when the
                                    ' name cell is filled; the type key and country text become
                                    ' the values handed to CheckAndAddSinger with the name and
                                    ' pinyin.
                                    TmpSinger1 = (dr(8).ToString & "").Trim
                                    If TmpSinger1 <> "" Then
                                        TmpSingerPinyin = (dr(9).ToString & "").Trim
                                        TmpStr = (dr(10).ToString & "").Trim
                                        SongFile = UdbBase.SongType.SongKeyToByte(TmpStr)
                                        TmpStr = (dr(11).ToString & "").Trim
                                        TmpNo = 0
                                        ' GroupPartyToID is reused for the country, whose first
                                        ' output lands in SingerAttr; the second output is
                                        ' discarded through TmpNo.
                                        UdbBase.SingerCountryStr.GroupPartyToID(TmpStr, "", SingerAttr, TmpNo)
                                        ' The index returned by CheckAndAddSinger is stored on the
                                        ' song and used to read the name back from TmpSingerData,
                                        ' so the song's display text uses the table's spelling.
                                        SingerIdx1 = TmpSingerData.CheckAndAddSinger(TmpSinger1, BaseVar.PinyinIsCn, TmpSingerPinyin, 0, SongFile, SingerAttr)
                                        TmpSinger1 = TmpSingerData.Name(SingerIdx1)
                                    End If
                                    ' The second singer repeats the steps with columns 12 to 15;
                                    ' SongFile and SingerAttr are reassigned, so each singer gets
                                    ' its own values.
                                    TmpSinger2 = (dr(12).ToString & "").Trim
                                    If TmpSinger2 <> "" Then
                                        TmpSingerPinyin = (dr(13).ToString & "").Trim
                                        TmpStr = (dr(14).ToString & "").Trim
                                        SongFile = UdbBase.SongType.SongKeyToByte(TmpStr)
                                        TmpStr = (dr(15).ToString & "").Trim
                                        TmpNo = 0
                                        UdbBase.SingerCountryStr.GroupPartyToID(TmpStr, "", SingerAttr, TmpNo)
                                        SingerIdx2 = TmpSingerData.CheckAndAddSinger(TmpSinger2, BaseVar.PinyinIsCn, TmpSingerPinyin, 0, SongFile, SingerAttr)
                                        TmpSinger2 = TmpSingerData.Name(SingerIdx2)
                                    End If

                                    If SingerIdx1 = -1 AndAlso SingerIdx2 > -1 Then
                                        '第一位歌星是不存在的, 第二位存在, 則對調
                                        SingerIdx1 = SingerIdx2
                                        SingerIdx2 = -1
                                        TmpSinger1 = TmpSinger2
                                        TmpSinger2 = ""
                                    End If
                                    ' Entries are written at Cnt, which counts accepted rows only,
                                    ' so SongID equals the position after compaction.
                                    LoadExcelXls.SongID(Cnt) = Cnt
                                    LoadExcelXls.DataErase(Cnt)
                                    LoadExcelXls.SongNumber(Cnt) = Tmp1
                                    LoadExcelXls.SongName(Cnt) = SongName
                                    LoadExcelXls.SongNamePH(Cnt) = SongNamePH
                                    LoadExcelXls.SongLang(Cnt) = SongLang
                                    ' Text forms are looked up from the numeric IDs rather than
                                    ' copied from the cells, so the stored text always matches the
                                    ' stored ID.
                                    LoadExcelXls.SongLangStr(Cnt) = LangNdx.AllDataLangId2Str(SongLang)
                                    LoadExcelXls.SongNdx(Cnt) = SongNdx
                                    LoadExcelXls.SongNdxStr(Cnt) = LangNdx.AllDataNdxId2Str(SongLang, SongNdx)
                                    LoadExcelXls.Groups(Cnt) = Groups
                                    LoadExcelXls.GroupsStr(Cnt) = UdbBase.GroupsParty.AllDataLangId2Str(Groups)
                                    LoadExcelXls.Party(Cnt) = Party
                                    LoadExcelXls.PartyStr(Cnt) = UdbBase.GroupsParty.AllDataNdxId2Str(Groups, Party)
                                    LoadExcelXls.SongGender(Cnt) = SongGender
                                    LoadExcelXls.SongFilePath(Cnt) = SongFilePath
                                    LoadExcelXls.SongFilePathName(Cnt) = SongFilePathName
                                    LoadExcelXls.SongHot(Cnt) = 0
                                    LoadExcelXls.SongNewDate(Cnt) = ""
                                    LoadExcelXls.SongNote(Cnt) = ""
                                    LoadExcelXls.SongSinger1Index(Cnt) = SingerIdx1
                                    LoadExcelXls.SongSinger2Index(Cnt) = SingerIdx2
                                    ' The type ID is kept as text; CheckAndJoinMid later converts
                                    ' it back with CInt, so it must stay a plain integer string.
                                    LoadExcelXls.SongFileTypeId(Cnt) = CStr(TmpI)
                                    LoadExcelXls.SongFileTypeIdStr(Cnt) = UdbBase.SongFileType.IsHaveToIdStr()

                                    ' Singer display text: empty with no singer, 'A' with one,
                                    ' 'A&B' with two; after the swap above a second singer never
                                    ' appears without a first.
                                    TmpStr = ""
                                    If SingerIdx1 > -1 Then
                                        TmpStr = TmpSinger1
                                    End If
                                    If SingerIdx2 > -1 Then
                                        TmpStr = TmpStr & "&" & TmpSinger2
                                    End If
                                    LoadExcelXls.SongSinger(Cnt) = TmpStr
                                    LoadExcelXls.SongFileIsHave(Cnt) = ""
                                    Cnt = Cnt + 1
                                End If
                            End If
                        End While
                        ' The bar and label are set to the full row count even when fewer rows
                        ' were accepted.
                        dr.Close()
                        TmpMsgProgressBar.Value = SongCounts
                        TmpMsgShowLabel.Text = Tmp & " " & SongCounts & " / " & SongCounts
                        ' ShowCount takes the accepted count and ReDimArray(Cnt - 1, True) trims
                        ' the arrays: with 100 rows counted and 97 accepted the upper bound goes
                        ' from 99 to 96. With none accepted a fresh empty object replaces the
                        ' sized one.
                        If Cnt > 0 Then '有Song資料
                            LoadExcelXls.ShowCount = Cnt
                            TmpI = Cnt - 1
                            LoadExcelXls.ReDimArray(TmpI, True)
                        Else
                            LoadExcelXls = New ClassSongDataType
                        End If
                    End If
                End If
            End If
            Finally
                ' dr stays Nothing when the count query never ran, so it is checked before
                ' closing; the connection is closed in every case.
                If dr IsNot Nothing Then dr.Close()
                Cn.Close()
            End Try
        End If
    End Function
    '讀取SongList.Txt 資料
    Public Function LoadSongList(ByRef TmpSingerData As ClassUdbSingerDataType, ByVal TmpPinyinIsCn As Boolean, ByVal TmpIsAppend As Boolean, Optional ByVal SongListFile As String = Nothing, Optional ByVal HaveFileCheck As Boolean = False, Optional ByVal IsDccHd As Boolean = False, Optional ByVal TmpIsLoadOther As Boolean = False, Optional ByVal TmpMsgShowLabel As Object = Nothing, Optional ByVal TmpMsgProgressBar As Object = Nothing) As ClassSongDataType
        ' Loads a backslash-delimited song list in four reported stages: parse the list, then,
        ' when entries were found, optionally apply NEWSONGS and HITSONGS, fill missing singers
        ' from Song.txt and SingerData.txt, and merge paired entries in CheckAndJoinMid. A usable
        ' line has exactly four fields, 'NNNNNg\language\index\name_singer.ext', where g is a
        ' one-character gender key. Lines failing a check are collected and, at the end, written
        ' to a temp log the user may open. The list file is SongListFile, else SongListFilePath,
        ' else Drive & 'SongList.Txt'.
        If IsNothing(SongListFile) Then
            If SongListFilePath.Trim <> "" Then
                SongListFile = SongListFilePath
            Else
                SongListFile = Drive & "SongList.Txt"
            End If
        Else
            ' An explicit file moves Drive to that path's root: 'D:\Music\list.txt' gives 'D:\'.
            ' Song.txt, NEWSONGS.TXT and HITSONGS.TXT are then sought at that root, not beside the
            ' list.
            Drive = New IO.DirectoryInfo(SongListFile).Root.ToString
            SongListFilePath = SongListFile
        End If
        LoadSongList = New ClassSongDataType
        ' Snapshot of Drive used for the normal-mode song paths; the companion-file lookups later
        ' read the field itself.
        Dim TmpDrive As String = Drive
        Dim TmpCurs As Integer = 0
        LoadSongList.ShowCount = 0
        Dim Cnt As Integer
        Dim SongCounts As Integer
        Dim SongStrings As String = ""
        Dim Tmp As String
        Dim TmpDatas As String
        Dim TmpDatas1() As String
        Dim TmpSongID As String
        Dim TmpSongIDFile As String
        Dim TmpSongIDExt As String
        Dim TmpSongNo As String
        Dim TmpSongName As String
        Dim TmpSinger1 As String
        Dim TmpSinger2 As String
        Dim TmpSongPath As String
        Dim TmpSongPathName As String
        Dim TmpSongLangStr As String
        Dim TmpSongNdxStr As String
        Dim TmpSongGender As Integer
        Dim TmpSongLang As Integer
        Dim TmpSongNdx As Integer
        Dim TmpSongNamePH As String
        Dim TmpNum1 As Integer, TmpNum2 As Integer
        Dim TmpX As Integer, TmpY As Integer
        Dim TmpSinger1Index As Integer
        Dim TmpSinger2Index As Integer
        Dim TmpIsSinger As Boolean
        Dim MyFileTools As New ClassFileTools
        SongStrings = ""
        ' The whole list is read at once with FileEncoding, then passed through
        ' MyStr.ReplaceJapanCharF0to30 before any splitting, so every field parsed below sees the
        ' replaced text.
        MyFileTools.ReadAllText(SongListFile, SongStrings, FileEncoding)
        SongStrings = MyStr.ReplaceJapanCharF0to30(SongStrings)
        ReDim TmpDatas1(1)
        Dim TmpDatas2() As String
        ' Lines are split on vbNewLine, a carriage return plus line feed; a file using bare line
        ' feeds becomes one long line, which fails the four-field check and is logged.
        TmpDatas2 = Split(SongStrings, vbNewLine, -1, CompareMethod.Binary)
        ' SongCounts is the upper bound, not the count: three lines give 2 and the arrays get
        ' three slots. A file of one line gives 0, fails the SongCounts > 0 test below and returns
        ' an empty result without parsing that line.
        SongCounts = UBound(TmpDatas2)
        ' Sized to the line count; entries are written at TmpCurs without gaps and trimmed after
        ' the loop.
        LoadSongList.ReDimArray(SongCounts, False)
        TmpIsSinger = False
        ' Collects rejected lines, each as 'Line n : text' with a 1-based n, for the error log
        ' written at the end.
        Dim SingerList As System.Text.StringBuilder
        SingerList = New System.Text.StringBuilder("")
        Dim TmpSongFileType As New ClassElriliaSongTypeItem
        Dim TmpSingerId As Integer = -1

        If SongCounts > 0 Then
            Dim TmpMsg As String = ""
            If TmpMsgShowLabel Is Nothing Then
                TmpMsgShowLabel = New System.Windows.Forms.Label
            End If
            If TmpMsgProgressBar Is Nothing Then
                TmpMsgProgressBar = New System.Windows.Forms.ProgressBar
            End If
            TmpMsg = "(1/4)  " & App.Lang("The material writes down... Please later...")
            TmpMsgShowLabel.Text = TmpMsg & " 0 / " & SongCounts
            TmpCurs = 0
            Dim TmpCursR As Integer = 0
            TmpMsgProgressBar.Minimum = 0
            TmpMsgProgressBar.Maximum = SongCounts
            TmpMsgProgressBar.Value = 0
            TmpMsgProgressBar.Visible = True

            My.Application.DoEvents()
            ' Folder of the list file; append mode builds every path from it, while normal mode
            ' overwrites it per line with the Drive, language and index folders.
            TmpSongPath = App.AddPath(New System.IO.FileInfo(SongListFile).DirectoryName)

            For Cnt = 0 To SongCounts

                ' The display refreshes every 100 lines, counted over all lines read, blank and
                ' rejected ones included.
                If Cnt > TmpCursR + 99 Then
                    TmpCursR = Cnt
                    TmpMsgProgressBar.Value = Cnt
                    TmpMsgShowLabel.Text = TmpMsg & " " & Cnt & " / " & SongCounts
                    My.Application.DoEvents()
                End If

                ' Blank lines are skipped without logging.
                TmpDatas = TmpDatas2(Cnt).Trim
                If TmpDatas <> "" Then
                    ' Exactly four backslash fields are required (UBound 3) and the first must be
                    ' non-blank; a name containing an extra backslash fails the check and is
                    ' logged.
                    TmpDatas1 = TmpDatas.Split("\"c)
                    If UBound(TmpDatas1) = 3 AndAlso TmpDatas1(0).Trim <> "" Then

                        TmpDatas1(0) = TmpDatas1(0).Trim
                        ' The last character of the first field is the gender key and the rest is
                        ' the song number: '12345M' gives number '12345' and key 'M'. A
                        ' one-character field gives an empty number, which is still stored.
                        TmpSongGender = UdbBase.SongType.SongKeyToByte(Right(TmpDatas1(0), 1))
                        TmpSongNo = TmpDatas1(0).Substring(0, TmpDatas1(0).Length - 1)
                        TmpSongLangStr = TmpDatas1(1).Trim
                        TmpSongNdxStr = TmpDatas1(2).Trim
                        TmpSongID = TmpDatas1(3).Trim
                        ' Normal mode points at the named media file under Drive, then the
                        ' language and index folders, for example Drive & 'LANG\IDX\LOVE_AMY.MPG'.
                        ' Append mode ignores the file name and uses the list folder, the song
                        ' number and the .KOK extension, for example the list folder &
                        ' '12345.KOK'.
                        If Not TmpIsAppend Then
                            TmpSongPath = TmpDrive & TmpSongLangStr & "\" & TmpSongNdxStr & "\"
                            TmpSongPathName = TmpSongPath & TmpSongID
                        Else
                            TmpSongPathName = TmpSongPath & TmpSongNo & ".KOK"
                        End If
                        If TmpSongID <> "" Then
                            ' The name part is split at its last dot: 'LOVE_AMY&BOB.MPG' gives
                            ' base 'LOVE_AMY&BOB' and extension 'MPG'. A name with no dot, or one
                            ' starting with a dot, gives -1 or 0 here and the line is logged.
                            TmpNum1 = TmpSongID.LastIndexOf("."c)
                            If TmpNum1 > 0 Then
                                TmpSongIDFile = TmpSongID.Substring(0, TmpNum1)
                                TmpNum1 = TmpNum1 + 1
                                TmpSongIDExt = TmpSongID.Substring(TmpNum1, TmpSongID.Length - TmpNum1)
                                TmpNum1 = TmpSongIDFile.IndexOf("_")
                                ' The extension must map to a file type ID above zero; the
                                ' underscore position kept in TmpNum1 feeds the test below.
                                TmpNum2 = UdbBase.SongFileType.StrToTypeID(TmpSongIDExt).ID
                                TmpSongFileType = UdbBase.SongFileType.StrToTypeID(TmpSongIDExt)
                                ' An underscore at position 0 (an empty song name) or an unknown
                                ' extension rejects the line; no underscore at all (-1) is
                                ' accepted and the whole base becomes the name, with no singer.
                                If TmpNum1 <> 0 AndAlso TmpNum2 > 0 Then

                                    Tmp = ""
                                    If TmpNum1 > 0 Then
                                        TmpSongName = TmpSongIDFile.Substring(0, TmpNum1)
                                        If TmpNum1 < TmpSongIDFile.Length - 1 Then
                                            Tmp = TmpSongIDFile.Substring(TmpNum1 + 1).Trim
                                            ' A single digit after the underscore counts as a
                                            ' variant number, not a singer, so 'LOVE_2' has no
                                            ' singer while 'LOVE_AMY' has singer 'AMY'. An
                                            ' underscore as the last character also leaves the
                                            ' singer empty.
                                            If Tmp.Length = 1 AndAlso IsNumeric(Tmp) Then
                                                Tmp = ""
                                            End If
                                        End If
                                    Else
                                        TmpSongName = TmpSongIDFile
                                    End If
                                    TmpSinger1 = ""
                                    TmpSinger2 = ""
                                    TmpSinger1Index = -1
                                    TmpSinger2Index = -1
                                    If Tmp <> "" Then
                                        Dim TmpSongSinger() As String
                                        ' Singers are separated by '&' and only the first two are
                                        ' used: 'AMY&BOB&CAT' gives AMY and BOB.
                                        TmpSongSinger = Tmp.Split("&"c)
                                        TmpSinger1 = TmpSongSinger(0).Trim
                                        If TmpSongSinger.Length > 1 Then
                                            TmpSinger2 = TmpSongSinger(1).Trim
                                        End If
                                    End If
                                    Tmp = TmpSinger1
                                    If Tmp <> "" Then
                                        ' Each singer is looked up or added with empty pinyin and
                                        ' zero attributes, then the table's stored name replaces
                                        ' the parsed one so the display text matches the table's
                                        ' spelling.
                                        TmpNum1 = TmpSingerData.CheckAndAddSinger(Tmp, BaseVar.PinyinIsCn, "", 0, 0, 0)
                                        TmpSinger1Index = TmpNum1
                                        TmpSinger1 = TmpSingerData.Name(TmpNum1)
                                    End If
                                    Tmp = TmpSinger2
                                    If Tmp <> "" Then
                                        TmpNum1 = TmpSingerData.CheckAndAddSinger(Tmp, BaseVar.PinyinIsCn, "", 0, 0, 0)
                                        TmpSinger2Index = TmpNum1
                                        TmpSinger2 = TmpSingerData.Name(TmpNum1)
                                    End If
                                    ' 'LOVE_&BOB' parses to an empty first and a filled second
                                    ' singer; the swap makes BOB the first singer.
                                    If TmpSinger1Index = -1 AndAlso TmpSinger2Index > -1 Then
                                        TmpSinger1Index = TmpSinger2Index
                                        TmpSinger2Index = -1
                                        TmpSinger1 = TmpSinger2
                                        TmpSinger2 = ""
                                    End If
                                    ' The name is cut to UdbBase.SongNameMaxLen before pinyin is
                                    ' generated, so the pinyin describes the stored name; the
                                    ' pinyin is then cut to SongNamePinyinMaxLen.
                                    If TmpSongName.Length > UdbBase.SongNameMaxLen Then
                                        TmpSongName = TmpSongName.Substring(0, UdbBase.SongNameMaxLen)
                                    End If
                                    TmpSongNamePH = ""
                                    ' Mainland or Taiwan style follows TmpPinyinIsCn for every
                                    ' language here, while LoadExcelXls chooses the generator by
                                    ' language.
                                    If TmpPinyinIsCn Then
                                        TmpSongNamePH = MyPinYin.GetPinyinQuick(TmpSongName)
                                    Else
                                        TmpSongNamePH = MyPinYin.GetPinyinTwQuick(TmpSongName)
                                    End If

                                    If TmpSongNamePH.Length > UdbBase.SongNamePinyinMaxLen Then
                                        TmpSongNamePH = TmpSongNamePH.Substring(0, UdbBase.SongNamePinyinMaxLen)
                                    End If
                                    ' The language folder name becomes an ID; an unknown name
                                    ' gives 0 or less, the index stays 0, and the raw folder texts
                                    ' remain as SongLangStr and SongNdxStr.
                                    TmpSongLang = LangNdx.LangStrToLangId(TmpSongLangStr)
                                    TmpSongNdx = 0

                                    ' For a known language the language text is replaced by the
                                    ' table's own text, and the language's GroupId decides where
                                    ' the index comes from: group 2 takes the first character
                                    ' GetPinyinJpQuick returns when it returns text, group 3 the
                                    ' first character of the song name, and any other group the
                                    ' index folder name from the line.
                                    If TmpSongLang > 0 Then
                                        TmpX = LangNdx.AllDataLangId2Index(TmpSongLang)
                                        TmpY = LangNdx.Lang.Item(TmpX).GroupId
                                        TmpSongLangStr = LangNdx.Lang.Item(TmpX).Text
                                        Select Case TmpY
                                            Case 2 '文字部
                                                If MyPinYin.GetPinyinJpQuick("") <> "" Then
                                                    Tmp = MyPinYin.GetPinyinJpQuick("").Substring(0, 1)
                                                    TmpSongNdx = LangNdx.NdxStrToNdxId(Tmp)
                                                End If
                                            Case 3
                                                Tmp = TmpSongName.Substring(0, 1)
                                                TmpSongNdx = LangNdx.NdxStrToNdxId(Tmp)
                                            Case Else
                                                TmpSongNdx = LangNdx.NdxStrToNdxId(TmpSongNdxStr)
                                        End Select
                                    Else
                                        TmpSongNdx = 0
                                    End If
                                    ' Only a resolved index replaces the folder text with its
                                    ' table string; index 0 keeps what the line said.
                                    If TmpSongNdx > 0 Then
                                        TmpSongNdxStr = LangNdx.AllDataNdxId2Str(TmpSongLang, TmpSongNdx)
                                    End If
                                    ' TmpCurs counts stored entries only, so rejected lines leave
                                    ' no gaps and SongID equals the entry's position after
                                    ' compaction.
                                    LoadSongList.SongID(TmpCurs) = TmpCurs
                                    LoadSongList.DataErase(TmpCurs)
                                    LoadSongList.SongNumber(TmpCurs) = TmpSongNo
                                    LoadSongList.SongName(TmpCurs) = TmpSongName
                                    LoadSongList.SongNamePH(TmpCurs) = TmpSongNamePH
                                    LoadSongList.SongLang(TmpCurs) = TmpSongLang
                                    LoadSongList.SongLangStr(TmpCurs) = TmpSongLangStr
                                    LoadSongList.SongNdx(TmpCurs) = TmpSongNdx
                                    LoadSongList.SongNdxStr(TmpCurs) = TmpSongNdxStr
                                    LoadSongList.SongGender(TmpCurs) = TmpSongGender
                                    LoadSongList.SongFilePath(TmpCurs) = TmpSongPath
                                    LoadSongList.SongFilePathName(TmpCurs) = TmpSongPathName
                                    LoadSongList.SongHot(TmpCurs) = 0
                                    LoadSongList.SongNewDate(TmpCurs) = ""
                                    LoadSongList.SongNote(TmpCurs) = ""
                                    LoadSongList.SongSinger1Index(TmpCurs) = TmpSinger1Index
                                    LoadSongList.SongSinger2Index(TmpCurs) = TmpSinger2Index
                                    LoadSongList.SongFileTypeId(TmpCurs) = CStr(TmpSongFileType.ID)
                                    LoadSongList.SongFileTypeIdStr(TmpCurs) = TmpSongFileType.Name
                                    Tmp = ""
                                    If TmpSinger1Index > -1 Then
                                        Tmp = TmpSinger1
                                    End If
                                    If TmpSinger2Index > -1 Then
                                        Tmp = Tmp & "&" & TmpSinger2
                                    End If
                                    LoadSongList.SongSinger(TmpCurs) = Tmp
                                    LoadSongList.SongFileIsHave(TmpCurs) = ""
                                    TmpCurs = TmpCurs + 1
                                Else
                                    ' Logged when the name starts with an underscore or the
                                    ' extension has no type ID.
                                    SingerList.AppendLine("Line " & (Cnt + 1).ToString & " : " & TmpDatas)
                                End If
                            Else
                                ' Logged when the file name has no dot or starts with one.
                                SingerList.AppendLine("Line " & (Cnt + 1).ToString & " : " & TmpDatas)
                            End If
                        Else
                            ' Logged when the fourth field is blank.
                            SingerList.AppendLine("Line " & (Cnt + 1).ToString & " : " & TmpDatas)
                        End If
                    Else
                        ' Lines without exactly four fields, or with a blank first field, are
                        ' logged unless they read SONGLIST or APPEND in any letter case; those
                        ' marker lines are skipped.
                        If TmpDatas.ToUpper <> "SONGLIST" AndAlso TmpDatas.ToUpper <> "APPEND" Then
                            SingerList.AppendLine("Line " & (Cnt + 1).ToString & " : " & TmpDatas)
                        End If
                    End If

                End If 'TmpDatas<>""

            Next
            TmpMsgProgressBar.Value = SongCounts
            TmpMsgShowLabel.Text = TmpMsg & " " & SongCounts & " / " & SongCounts
            ' The later stages run only when something was stored, and in this order: the arrays
            ' are trimmed first so lookups by song number see only real entries; NEWSONGS and
            ' HITSONGS then set dates and ranks; Song.txt and SingerData.txt fill singers only
            ' where SongSinger is still empty; CheckAndJoinMid runs last, after every lookup by
            ' number, and removes the merged entries.
            If TmpCurs > 0 Then '有Song資料
                LoadSongList.ShowCount = TmpCurs
                SongCounts = TmpCurs - 1
                LoadSongList.ReDimArray(SongCounts, True)
                ' TmpIsLoadOther gates only the new-song and hit-song files; both are read from
                ' Drive, which an explicit list file has set to its root.
                If TmpIsLoadOther Then
                    My.Application.DoEvents()
                    LoadNewSong(LoadSongList)
                    My.Application.DoEvents()
                    LoadHitSong(LoadSongList)
                End If

                ' Song.txt is optional and read from Drive; SingerData.txt is read by LoadSinger2
                ' from App.Relation whatever Drive holds.
                If File.Exists(Drive & "Song.txt") Then
                    LoadSinger(Drive & "Song.txt", LoadSongList, TmpSingerData, TmpMsgShowLabel, TmpMsgProgressBar)
                End If
                LoadSinger2(LoadSongList, TmpSingerData, TmpMsgShowLabel, TmpMsgProgressBar)
                CheckAndJoinMid(LoadSongList, TmpMsgShowLabel, TmpMsgProgressBar)
            Else
                LoadSongList = New ClassSongDataType
            End If
            ' Any rejected line leads to a UTF-16 log in the user's temp folder; FileMode.Create
            ' truncates an older log, so it holds only this run's lines.
            Tmp = SingerList.ToString.Trim
            If Tmp.Length > 0 Then
                Dim TmpFile As String
                TmpFile = App.AddPath(My.Computer.FileSystem.SpecialDirectories.Temp) & "Evmetor_LoadErr.log"
                ' FileShare.Delete lets another process delete the log while it is being written.
                Dim TmpFileStream As New System.IO.FileStream(TmpFile, IO.FileMode.Create, System.IO.FileAccess.Write, FileShare.Delete)
                Dim TmpWrite As New StreamWriter(TmpFileStream, System.Text.Encoding.Unicode)
                TmpWrite.WriteLine(Tmp)
                TmpWrite.Close()
                TmpFileStream.Close()
                ' OK starts a text editor on the log through Shell without waiting; Cancel just
                ' continues. The loaded list is returned either way.
                If System.Windows.Forms.MessageBox.Show(App.Lang("LoadHaveError", "Please press the OK key opening news"), App.Lang("LoadHaveError"), _
                     MessageBoxButtons.OKCancel, _
                     System.Windows.Forms.MessageBoxIcon.Error, _
                     System.Windows.Forms.MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                    ' Where there is no notepad the log is not opened and the list still loads.
                    Try : Shell("notepad " & TmpFile, AppWinStyle.NormalFocus, False, -1) : Catch ex As Exception : End Try
                End If
            End If
        Else
            ' A file of zero or one line gives an empty result and writes no log.
            LoadSongList = New ClassSongDataType
        End If
    End Function
    ''' <summary>
    ''' Merges paired entries: a six-character song number ending in '1' with file type ID 32 is
    ''' folded into the entry numbered by its first five characters, when that entry has the same
    ''' name and a type other than 32. The base entry gets both paths joined by CRLF and the sum of
    ''' both type IDs, and the six-character entry is removed. For example '123451' (type 32) and
    ''' '12345' (type 8) leave one '12345' entry of type 40 whose path holds both files.
    ''' </summary>
    Private Sub CheckAndJoinMid(ByRef TmpSongData As ClassSongDataType, Optional ByVal TmpMsgShowLabel As Object = Nothing, Optional ByVal TmpMsgProgressBar As Object = Nothing)
        Dim SongCounts As Integer, TmpY As Integer
        ' Sized to the song count, enough for every entry to be recorded once; TmpX is the last
        ' used slot, so -1 means nothing was merged.
        Dim TmparyY(TmpSongData.SongCount - 1) As Integer
        Dim TmpX As Integer = -1
        SongCounts = TmpSongData.SongCount - 1
        Dim Fileid As Integer, TmpCnt As Integer, Tmp2 As Integer
        Dim TmpSongNumber As String = ""
        Dim TmpsongUpper As String, TmpsongUpper5 As String
        Dim TmpFileTypeId As Integer, TmpSongFileType As Integer
        If TmpMsgShowLabel Is Nothing Then
            TmpMsgShowLabel = New System.Windows.Forms.Label
        End If
        If TmpMsgProgressBar Is Nothing Then
            TmpMsgProgressBar = New System.Windows.Forms.ProgressBar
        End If
        TmpSongNumber = "(4/4)  " & App.Lang("In analysis... Later, please...")
        TmpCnt = 0
        Tmp2 = 0
        TmpMsgProgressBar.Minimum = 0
        TmpMsgProgressBar.Maximum = SongCounts
        TmpMsgProgressBar.Value = 0
        TmpMsgShowLabel.Text = TmpSongNumber & " 0 / " & SongCounts
        My.Application.DoEvents()
        ' Walking from the last index down records merged indexes in descending order, the order
        ' handed to Remove; the arrays themselves change only after the loop, so indexes found
        ' during the walk stay valid.
        For TmpY = SongCounts To 0 Step -1

            ' Progress counts steps taken from the end and refreshes every 100.
            If SongCounts - TmpY > Tmp2 + 99 Then
                Tmp2 = SongCounts - TmpY
                TmpMsgProgressBar.Value = SongCounts - TmpY
                TmpMsgShowLabel.Text = TmpSongNumber & " " & (SongCounts - TmpY) & " / " & SongCounts
                My.Application.DoEvents()
            End If
            TmpsongUpper = TmpSongData.SongNumber(TmpY)
            TmpSongFileType = CInt(TmpSongData.SongFileTypeId(TmpY))
            ' Only six-character numbers of type 32 ending in '1' are candidates; '12345' itself,
            ' or '123452', is left alone.
            If TmpsongUpper.Length = 6 AndAlso TmpSongFileType = 32 Then
                If TmpsongUpper.Substring(5, 1) = "1" Then
                    TmpsongUpper5 = TmpsongUpper.Substring(0, 5)

                    ' Array.IndexOf finds the first entry whose number equals the five-character
                    ' prefix; when several share it, only that first one is considered.
                    Fileid = Array.IndexOf(TmpSongData.SongNumber, TmpsongUpper5)
                    If Fileid > -1 Then
                        ' Names must match exactly, including letter case, and the base must not
                        ' itself be type 32, so two type-32 entries never merge.
                        If TmpSongData.SongName(TmpY) = TmpSongData.SongName(Fileid) AndAlso CDbl(TmpSongData.SongFileTypeId(Fileid)) <> 32 Then
                            TmpFileTypeId = CInt(TmpSongData.SongFileTypeId(Fileid))
                            TmpSongData.SongFilePathName(Fileid) = TmpSongData.SongFilePathName(Fileid) & vbCrLf & TmpSongData.SongFilePathName(TmpY)
                            ' The IDs are added, not combined bitwise; the type text is then
                            ' rebuilt from the sum by TypeIdToStr.
                            TmpSongData.SongFileTypeId(Fileid) = CStr(TmpSongFileType + TmpFileTypeId)
                            TmpSongData.SongFileTypeIdStr(Fileid) = UdbBase.SongFileType.TypeIdToStr(CInt(TmpSongData.SongFileTypeId(Fileid)), False)
                            TmpX = TmpX + 1
                            TmparyY(TmpX) = TmpY '記錄被合併的編號
                        End If
                    End If
                End If
            End If

        Next
        ' The record array is trimmed to the merged count before Remove, so no unused zero slots
        ' are passed; with nothing merged, Remove is not called.
        If TmpX >= 0 Then
            ReDim Preserve TmparyY(TmpX)
            TmpSongData.Remove(TmparyY)
        End If

        TmpMsgProgressBar.Value = SongCounts
        TmpMsgShowLabel.Text = TmpSongNumber & " " & SongCounts & " / " & SongCounts
    End Sub
    ''' <summary>
    ''' Fills missing singers from Song.txt lines of the form 'number=...', matching songs by
    ''' number. The singer text and gender key are cut by MyStr.MyMid at positions 111 and 81 under
    ''' code page 950, so the lines must keep that column layout. Only songs whose SongSinger is
    ''' still empty and whose cut singer text is non-blank are changed, and for those the gender is
    ''' overwritten from the file.
    ''' </summary>
    Private Sub LoadSinger(ByVal TmpFile As String, ByRef TmpSongData As ClassSongDataType, ByRef TmpSingerData As ClassUdbSingerDataType, Optional ByVal TmpMsgShowLabel As Object = Nothing, Optional ByVal TmpMsgProgressBar As Object = Nothing)
        If IO.File.Exists(TmpFile) Then
            Dim objRead As New StreamReader(TmpFile, FileEncoding)
            ' The file is trimmed before splitting, so leading and trailing blank lines do not
            ' count in the progress total.
            Dim Tmp2 As String = objRead.ReadToEnd.Trim
            Dim Tmp1 As String = ""
            objRead.Close()
            Tmp2 = Tmp2.Trim
            If Tmp2 <> "" Then
                Dim TmpDatas() As String
                TmpDatas = Split(Tmp2, vbNewLine, -1, CompareMethod.Binary)
                Dim SongCounts As Integer = UBound(TmpDatas)
                Dim Editid As Integer, TmpSingerIndex As Integer
                Editid = -1
                Dim TmpSinger As String = ""
                TmpSingerIndex = -1
                System.Windows.Forms.Application.DoEvents()
                Dim TmpSinger1 As String = ""
                Dim TmpSinger2 As String = ""
                Dim TmpSongName As String = ""
                Dim TmpDatas1() As String
                If TmpMsgShowLabel Is Nothing Then
                    TmpMsgShowLabel = New System.Windows.Forms.Label
                End If
                If TmpMsgProgressBar Is Nothing Then
                    TmpMsgProgressBar = New System.Windows.Forms.ProgressBar
                End If
                Dim TmpFileInfo As New System.IO.FileInfo(TmpFile)
                TmpSongName = "(2/4)  " & TmpFileInfo.Name & "  " & App.Lang("While loading into and analyzing, later, please ...")
                TmpMsgShowLabel.Text = TmpSongName & " 0 / " & CStr(SongCounts)
                Dim Tmp As Integer = 0
                Dim Tmp3 As Integer = 0
                TmpMsgProgressBar.Minimum = 0
                TmpMsgProgressBar.Maximum = SongCounts
                TmpMsgProgressBar.Value = 0
                TmpMsgProgressBar.Visible = True
                My.Application.DoEvents()
                For Tmp = 0 To SongCounts

                    If Tmp > Tmp3 + 99 Then
                        Tmp3 = Tmp
                        TmpMsgProgressBar.Value = Tmp
                        TmpMsgShowLabel.Text = TmpSongName & " " & Tmp & " / " & CStr(SongCounts)
                        My.Application.DoEvents()
                    End If

                    TmpDatas(Tmp) = TmpDatas(Tmp).Trim
                    ' The number is the text before the first '='; a line without '=' has UBound 0
                    ' and is skipped.
                    TmpDatas1 = TmpDatas(Tmp).Split("="c)
                    If UBound(TmpDatas1) > 0 Then
                        TmpSinger = TmpDatas1(0).Trim
                        If IsNumeric(TmpSinger) Then
                            ' A number not in the list gives -1 and the line changes nothing.
                            Editid = Array.IndexOf(TmpSongData.SongNumber, TmpSinger)
                            Tmp1 = MyStr.MyMid(TmpDatas(Tmp), 111, 0, Nothing, System.Text.Encoding.GetEncoding(950)).Trim
                            Tmp1 = MyStr.ReplaceJapanCharF0to30(Tmp1)
                            If Editid > -1 AndAlso TmpSongData.SongSinger(Editid) = "" AndAlso Tmp1 <> "" Then
                                TmpSinger1 = ""
                                TmpSinger2 = ""
                                ' The gender key is the last character of the ten-position cut
                                ' starting at 81, after trimming.
                                TmpSongData.SongGender(Editid) = UdbBase.SongType.SongKeyToByte(Right(MyStr.MyMid(TmpDatas(Tmp), 81, 10, Nothing, System.Text.Encoding.GetEncoding(950)).Trim, 1))

                                ' Backslashes become '&' and double quotes are removed, so
                                ' 'AMY\BOB' and 'AMY&BOB' both give two singers, and '&BOB' moves
                                ' BOB into the first slot.
                                TmpSinger = Tmp1.Replace("\", "&").Replace("""", "")
                                If TmpSinger.IndexOf("&") >= 0 Then
                                    Dim TmpSongSinger() As String
                                    TmpSongSinger = TmpSinger.Split("&"c)
                                    If TmpSongSinger.Length > 1 Then
                                        TmpSinger1 = TmpSongSinger(0).Trim
                                        TmpSinger2 = TmpSongSinger(1).Trim
                                        If TmpSinger2 <> "" AndAlso TmpSinger1 = "" Then
                                            TmpSinger1 = TmpSinger2
                                            TmpSinger2 = ""
                                        End If
                                    Else
                                        TmpSinger1 = TmpSongSinger(0).Trim
                                    End If
                                Else
                                    TmpSinger1 = TmpSinger.Trim
                                End If
                                TmpSinger = ""
                                ' Indexes are set only for non-empty slots, and the display text
                                ' takes the same 'A' or 'A&B' form as the list loader.
                                If TmpSinger1 <> "" Then
                                    TmpSingerIndex = TmpSingerData.CheckAndAddSinger(TmpSinger1, BaseVar.PinyinIsCn, "", 0, 0, 0)
                                    TmpSongData.SongSinger1Index(Editid) = TmpSingerIndex
                                    TmpSinger = TmpSinger1
                                End If
                                If TmpSinger2 <> "" Then
                                    TmpSingerIndex = TmpSingerData.CheckAndAddSinger(TmpSinger2, BaseVar.PinyinIsCn, "", 0, 0, 0)
                                    TmpSongData.SongSinger2Index(Editid) = TmpSingerIndex
                                    TmpSinger = TmpSinger & "&" & TmpSinger2
                                End If
                                TmpSongData.SongSinger(Editid) = TmpSinger
                            End If
                        End If
                    End If
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills singers still missing after Song.txt from SingerData.txt, read as UTF-16. Each line is
    ''' 'number=name=singer'; a song changes only when its number matches, its SongSinger is empty
    ''' and its name equals the line's name ignoring letter case. A missing or blank file leaves the
    ''' songs untouched.
    ''' </summary>
    Private Sub LoadSinger2(ByRef TmpSongData As ClassSongDataType, ByRef TmpSingerData As ClassUdbSingerDataType, Optional ByVal TmpMsgShowLabel As Object = Nothing, Optional ByVal TmpMsgProgressBar As Object = Nothing)
        Dim TmpSinger As String = ""
        ' App.Relation is joined directly to the file name, so this file is sought in that folder
        ' whatever Drive points to.
        Dim TmpFile As String = App.Relation & "SingerData.txt"
        Dim TmpFileInfo As New FileInfo(TmpFile)
        If TmpFileInfo.Exists Then
            Dim objRead As New StreamReader(TmpFile, System.Text.Encoding.Unicode)
            TmpSinger = objRead.ReadToEnd.Trim
            objRead.Close()
        End If
        If TmpSinger <> "" Then
            Dim TmpDatas() As String
            TmpDatas = Split(TmpSinger, vbNewLine, -1, CompareMethod.Binary)
            Dim SongCounts As Integer = TmpDatas.Length - 1
            Dim TmpSongNumber As String
            Dim Editid As Integer, TmpSingerIndex As Integer
            Editid = -1
            Dim TmpSinger1 As String = ""
            Dim TmpSinger2 As String = ""
            Dim TmpSongName As String = ""
            Dim TmpDatas1() As String
            If TmpMsgShowLabel Is Nothing Then
                TmpMsgShowLabel = New System.Windows.Forms.Label
            End If
            If TmpMsgProgressBar Is Nothing Then
                TmpMsgProgressBar = New System.Windows.Forms.ProgressBar
            End If
            Dim Tmp1 As String
            Tmp1 = "(3/4)  " & TmpFileInfo.Name & "  " & App.Lang("While loading into and analyzing, later, please ...")
            TmpMsgShowLabel.Text = Tmp1 & " 0 / " & CStr(SongCounts)
            Dim Tmp As Integer = 0
            Dim Tmp3 As Integer = 0
            TmpMsgProgressBar.Minimum = 0
            TmpMsgProgressBar.Maximum = SongCounts
            TmpMsgProgressBar.Value = 0
            TmpMsgProgressBar.Visible = True

            My.Application.DoEvents()
            For Tmp = 0 To SongCounts
                If Tmp > Tmp3 + 99 Then
                    Tmp3 = Tmp
                    TmpMsgProgressBar.Value = Tmp
                    TmpMsgShowLabel.Text = Tmp1 & " " & Tmp & " / " & CStr(SongCounts)
                    My.Application.DoEvents()
                End If
                TmpDatas(Tmp) = TmpDatas(Tmp).Trim
                TmpDatas1 = TmpDatas(Tmp).Split("="c)
                ' Lines need at least three '=' fields, all non-blank; later fields are ignored,
                ' so a singer text containing '=' is cut at it.
                If TmpDatas1.Length >= 3 Then
                    TmpDatas1(0) = TmpDatas1(0).Trim
                    TmpDatas1(1) = TmpDatas1(1).Trim
                    TmpDatas1(2) = TmpDatas1(2).Trim
                    If TmpDatas1(0) <> "" AndAlso TmpDatas1(1) <> "" AndAlso TmpDatas1(2) <> "" Then
                        Editid = Editid + 1
                        TmpSongNumber = TmpDatas1(0)
                        TmpSongName = TmpDatas1(1).ToUpper
                        TmpSinger = TmpDatas1(2)

                        Editid = Array.IndexOf(TmpSongData.SongNumber, TmpSongNumber)
                        ' Names are compared after ToUpper on both sides, so 'Love' matches
                        ' 'LOVE'; the song number must match exactly.
                        If Editid >= 0 AndAlso TmpSongData.SongSinger(Editid) = "" AndAlso TmpSongData.SongName(Editid).ToUpper = TmpSongName Then
                            TmpSinger1 = ""
                            TmpSinger2 = ""
                            TmpSinger = TmpSinger.Replace("\", "&").Replace("""", "")
                            If TmpSinger.IndexOf("&") >= 0 Then
                                Dim TmpSongSinger() As String
                                TmpSongSinger = TmpSinger.Split("&"c)
                                If TmpSongSinger.Length > 1 Then
                                    TmpSinger1 = TmpSongSinger(0).Trim
                                    TmpSinger2 = TmpSongSinger(1).Trim
                                    If TmpSinger2 <> "" AndAlso TmpSinger1 = "" Then
                                        TmpSinger1 = TmpSinger2
                                        TmpSinger2 = ""
                                    End If
                                Else
                                    TmpSinger1 = TmpSongSinger(0).Trim
                                End If
                            Else
                                TmpSinger1 = TmpSinger.Trim
                            End If
                            TmpSinger = ""
                            If TmpSinger1 <> "" Then
                                TmpSingerIndex = TmpSingerData.CheckAndAddSinger(TmpSinger1, BaseVar.PinyinIsCn, "", 0, 0, 0)
                                TmpSongData.SongSinger1Index(Editid) = TmpSingerIndex
                                TmpSinger = TmpSinger1
                            End If
                            If TmpSinger2 <> "" Then
                                TmpSingerIndex = TmpSingerData.CheckAndAddSinger(TmpSinger2, BaseVar.PinyinIsCn, "", 0, 0, 0)
                                TmpSongData.SongSinger2Index(Editid) = TmpSingerIndex
                                TmpSinger = TmpSinger & "&" & TmpSinger2
                            End If
                            TmpSongData.SongSinger(Editid) = TmpSinger
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets SongNewDate from NEWSONGS.TXT in Drive. Each line is a song number, optionally followed
    ''' by '=' and a value; the value is stored as text, and '0000' is used when it is missing or
    ''' blank, so '12345' and '12345=' both store '0000'. Lines starting with '=' and numbers not in
    ''' the list are ignored, and a missing file does nothing.
    ''' </summary>
    Public Sub LoadNewSong(ByRef TmpData As ClassSongDataType)
        Dim TmpFile As String = Drive & "NEWSONGS.TXT"
        Dim TmpStr As String
        If File.Exists(TmpFile) Then
            TmpStr = ""
            Dim MyFile As New ClassFileTools
            MyFile.ReadAllText(TmpFile, TmpStr, FileEncoding)
            TmpStr = TmpStr.Trim
            If TmpStr <> "" Then
                Dim TmpdataS() As String
                TmpdataS = Split(TmpStr, vbNewLine, -1, CompareMethod.Binary)
                Dim SongCount As Integer = TmpdataS.Length - 1
                Dim Cnt As Integer
                Dim SongNumber As String = ""
                Dim SongData As Integer = -1
                Dim NewDate As String
                For Cnt = 0 To SongCount
                    SongNumber = TmpdataS(Cnt).Trim
                    If SongNumber <> "" Then
                        SongData = -1
                        SongData = SongNumber.IndexOf("=")
                        NewDate = "0000"
                        ' The text before '=' is the number and the text after it the value;
                        ' position 0 means a line such as '=ABC' with no number, which is skipped.
                        If SongData > 0 Then
                            If SongData < SongNumber.Length - 1 Then
                                NewDate = SongNumber.Substring(SongData + 1).Trim
                            End If
                            SongNumber = SongNumber.Substring(0, SongData).Trim
                        ElseIf SongData = 0 Then
                            SongNumber = ""
                        End If
                        If SongNumber <> "" Then
                            SongData = -1
                            SongData = Array.IndexOf(TmpData.SongNumber, SongNumber)
                            If SongData >= 0 Then
                                If NewDate = "" Then
                                    NewDate = "0000"
                                End If
                                TmpData.SongNewDate(SongData) = NewDate
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets SongHot from HITSONGS.TXT in Drive. A line is a song number, optionally followed by '('
    ''' and a numeric rank with or without the closing ')': '12345(7)' and '12345(7' give 7,
    ''' '12345(x)' gives 0, and a bare '12345' also stores 0, replacing any earlier rank. Lines
    ''' starting with '(' are skipped.
    ''' </summary>
    Public Sub LoadHitSong(ByRef TmpData As ClassSongDataType)
        Dim TmpFile As String = Drive & "HITSONGS.TXT"
        If File.Exists(TmpFile) Then
            Dim TmpStr As String
            TmpStr = ""
            Dim MyFile As New ClassFileTools
            MyFile.ReadAllText(TmpFile, TmpStr, FileEncoding)
            TmpStr = TmpStr.Trim
            If TmpStr <> "" Then
                Dim TmpdataS() As String
                TmpdataS = Split(TmpStr, vbNewLine, -1, CompareMethod.Binary)
                Dim SongCount As Integer = TmpdataS.Length - 1
                Dim Cnt As Integer
                Dim TmpLine As String
                Dim SongNumber As String = ""
                Dim SongData As Integer = -1
                Dim TmpHitRanking As Integer
                Dim TmpHitRankingx As String
                For Cnt = 0 To SongCount
                    TmpLine = TmpdataS(Cnt).Trim
                    If TmpLine <> "" Then
                        SongNumber = TmpLine
                        SongData = -1
                        SongData = TmpLine.IndexOf("(")
                        TmpHitRanking = 0
                        If SongData > 0 Then
                            SongNumber = TmpLine.Substring(0, SongData).Trim
                            If SongData < TmpLine.Length - 1 Then
                                TmpHitRankingx = TmpLine.Substring(SongData + 1).Trim
                                ' Looks for ')' in the text after '('; position 0 means '()' with
                                ' no digits, which matches neither branch and leaves the rank 0.
                                SongData = TmpHitRankingx.IndexOf(")")
                                If SongData > 0 Then
                                    TmpHitRankingx = TmpHitRankingx.Substring(0, SongData).Trim
                                    If IsNumeric(TmpHitRankingx) Then
                                        TmpHitRanking = Convert.ToInt32(TmpHitRankingx, 10)
                                    End If
                                ElseIf SongData = -1 AndAlso IsNumeric(TmpHitRankingx) Then
                                    TmpHitRanking = Convert.ToInt32(TmpHitRankingx, 10)
                                End If
                            End If
                        ElseIf SongData = 0 Then
                            TmpLine = ""
                            SongNumber = ""
                        End If
                        If SongNumber <> "" Then
                            SongData = -1
                            SongData = Array.IndexOf(TmpData.SongNumber, SongNumber)
                            If SongData >= 0 Then
                                TmpData.SongHot(SongData) = TmpHitRanking
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ' Loading Song.Txt
    Public Function LoadAppendslTxt(ByVal TmpFileFullName As String, Optional ByVal IsDccHd As Boolean = False) As ClassSongDataType
        ' Reads a list file in the four-field SongList layout but keeps only parsed text: each
        ' entry points at the list folder & number & '.KOK', language and index go through
        ' SongType.LangToByte and IdxToByte, and singers are stored as upper-case text without
        ' being added to any singer table. Lines failing a check are skipped silently, with no
        ' progress display or log, and a missing file returns an empty result.
        If Not IsDccHd Then
            IsDccHd = False
        End If
        LoadAppendslTxt = New ClassSongDataType
        If IO.File.Exists(TmpFileFullName) Then
            Dim SongCounts As Integer
            Dim Tmp As String, TmpArray() As String
            Dim Tmp1 As String
            Dim Tmp2 As String
            Dim SongListFile As String
            Dim SongListFileOnlyName As String
            Dim SongListPath As String
            Dim TmpMd0File As String, TmpLyfFile As String, TmpMp3File As String
            Dim objReader As IO.StreamReader
            Dim OdFileInfo As IO.FileInfo
            OdFileInfo = New IO.FileInfo(TmpFileFullName)
            SongListPath = App.AddPath(OdFileInfo.DirectoryName)
            SongListFileOnlyName = OdFileInfo.Name
            objReader = New StreamReader(TmpFileFullName, FileEncoding)
            ' The variable is reused: it holds the whole file text here and each line's name part
            ' later.
            SongListFileOnlyName = objReader.ReadToEnd.Trim
            objReader.Close()
            Dim SongInfo(1) As String
            Dim TmpNo As Integer = 0
            Dim TmpSongFileType As New ClassElriliaSongTypeItem
            ' Split on vbNewLine as in LoadSongList; SongCounts is the upper bound used to size
            ' the arrays.
            TmpArray = Split(SongListFileOnlyName, vbNewLine, -1, CompareMethod.Binary)
            SongCounts = UBound(TmpArray)
            Dim Cnt As Integer
            Dim TmpNo1 As Integer
            Dim LangId As Integer = 0
            Dim NdxId As Integer = 0
            Dim TmpCount As Integer

            Dim TmpFileTypeIdStr As String
            Dim SongSetNo As String
            Dim TmpString As String

            LoadAppendslTxt.ReDimArray(SongCounts, False)
            TmpCount = 0
            SongSetNo = ""
            For Cnt = 0 To SongCounts

                Tmp = TmpArray(Cnt).Trim

                If Tmp <> "" Then
                    SongInfo = Tmp.Split("\"c)
                    ' Exactly four backslash fields are required; the last character of the first
                    ' field is the gender key and the rest the number, as in LoadSongList.
                    If UBound(SongInfo) = 3 Then
                        SongInfo(0) = SongInfo(0).Trim
                        SongSetNo = Right(SongInfo(0), 1)
                        SongListFile = SongInfo(0).Substring(0, SongInfo(0).Length - 1)
                        Tmp1 = SongInfo(1).Trim
                        Tmp = SongInfo(2).Trim
                        Tmp2 = SongInfo(3).Trim
                        If Tmp2 <> "" Then

                            TmpNo1 = Tmp2.LastIndexOf("."c)
                            If TmpNo1 > 0 Then
                                SongListFileOnlyName = Tmp2.Substring(0, TmpNo1)
                                TmpNo1 = TmpNo1 + 1
                                TmpFileTypeIdStr = Tmp2.Substring(TmpNo1, Tmp2.Length - TmpNo1)
                                ' The path always ends in '.KOK' whatever extension the line
                                ' lists; the extension feeds only the type fields.
                                TmpString = SongListPath & SongListFile & ".KOK"

                                TmpNo1 = SongListFileOnlyName.IndexOf("_")
                                ' Only an underscore at position 0 rejects the line; an unknown
                                ' extension is still stored, with whatever type ID StrToTypeID
                                ' returns for it.
                                If TmpNo1 <> 0 Then
                                    LoadAppendslTxt.SongID(TmpCount) = TmpCount
                                    LoadAppendslTxt.DataErase(TmpCount)
                                    LoadAppendslTxt.SongFilePathName(TmpCount) = TmpString
                                    LoadAppendslTxt.SongGender(TmpCount) = UdbBase.SongType.SongKeyToByte(SongSetNo)
                                    LoadAppendslTxt.SongLang(TmpCount) = UdbBase.SongType.LangToByte(Tmp1)
                                    LoadAppendslTxt.SongNdx(TmpCount) = UdbBase.SongType.IdxToByte(Tmp)
                                    LoadAppendslTxt.SongNumber(TmpCount) = SongListFile
                                    LoadAppendslTxt.SongSinger(TmpCount) = ""
                                    If TmpNo1 > 0 Then
                                        LoadAppendslTxt.SongName(TmpCount) = SongListFileOnlyName.Substring(0, TmpNo1)
                                        If TmpNo1 < SongListFileOnlyName.Length - 1 Then
                                            LoadAppendslTxt.SongSinger(TmpCount) = SongListFileOnlyName.Substring(TmpNo1 + 1).ToUpper
                                            ' A song keyed 'X' or blank whose singer text contains
                                            ' '&' is re-keyed 'C': 'LOVE_AMY&BOB.MPG' keyed 'X'
                                            ' ends with key 'C' and singer 'AMY&BOB'.
                                            If LoadAppendslTxt.SongGender(TmpCount) = UdbBase.SongType.SongKeyToByte("X") OrElse LoadAppendslTxt.SongGender(TmpCount) = UdbBase.SongType.SongKeyToByte("") Then
                                                TmpNo = LoadAppendslTxt.SongSinger(TmpCount).IndexOf("&")
                                                If TmpNo > -1 Then
                                                    LoadAppendslTxt.SongGender(TmpCount) = UdbBase.SongType.SongKeyToByte("C")
                                                End If
                                            End If

                                        End If
                                    Else
                                        LoadAppendslTxt.SongName(TmpCount) = SongListFileOnlyName
                                    End If
                                    TmpSongFileType = UdbBase.SongFileType.StrToTypeID(TmpFileTypeIdStr)
                                    LoadAppendslTxt.SongFileTypeId(TmpCount) = CStr(TmpSongFileType.ID)
                                    ' SongFileTypeIdStr keeps the extension text as written in the
                                    ' line, rather than the type's Name used by the other loaders.
                                    LoadAppendslTxt.SongFileTypeIdStr(TmpCount) = TmpFileTypeIdStr
                                    If (TmpFileTypeIdStr = "MD0" OrElse TmpFileTypeIdStr = "MP3") AndAlso IsDccHd Then
                                        TmpMd0File = SongListPath & SongListFile & ".MD0"
                                        TmpLyfFile = SongListPath & SongListFile & ".LYF"
                                        TmpMp3File = SongListPath & SongListFile & ".MP3"
                                    End If
                                    TmpCount = TmpCount + 1

                                End If
                            End If
                        End If
                    End If
                End If
            Next
            ' Trim to the stored entries, or return a fresh empty object when none were stored.
            If TmpCount > 0 Then
                LoadAppendslTxt.ShowCount = TmpCount
                SongCounts = TmpCount - 1
                LoadAppendslTxt.ReDimArray(SongCounts, True)
            Else
                LoadAppendslTxt = New ClassSongDataType
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads a fixed-width list from TmpPath and TmpFileName and keeps only songs whose media file
    ''' can be found. Fields are cut with MyStr.MyMid under FileEncoding: number from 1 (5 wide),
    ''' gender letter at 7, name from 9 (32 wide), singer from 42 (20 wide), language letter at 63
    ''' and index number from 65 (2 wide). Language letters C, T, H, E, J and R and index numbers 1
    ''' to 10 map to fixed labels; anything else leaves those text fields unset, and no numeric
    ''' language or index ID is stored.
    ''' </summary>
    Public Function Load900SongTxt(ByVal TmpPath As String, ByVal TmpFileName As String) As ClassSongDataType
        Load900SongTxt = New ClassSongDataType
        TmpPath = App.AddPath(TmpPath.Trim)
        If IO.File.Exists(TmpPath & TmpFileName) Then
            Dim TmpString As String = ""
            Dim TmpFileTools As New ClassFileTools
            Dim TmpArray() As String, Tmp As String, TmpSearchNumber As Integer, Tmp1 As String
            Dim SongCounts As Integer, Cnt As Integer
            Dim TmpNum As Double
            TmpFileTools.ReadAllText(TmpPath & TmpFileName, TmpString, FileEncoding)
            Dim UDBSongTypeItem As New ClassElriliaSongTypeItem
            TmpArray = Split(TmpString, vbNewLine, -1, CompareMethod.Binary)
            SongCounts = UBound(TmpArray)
            Load900SongTxt.ReDimArray(SongCounts, False)
            Dim SongDataCounts As Integer = 0
            Dim Tmp2(0) As String
            For Cnt = 0 To SongCounts
                ' Lines whose first five positions are blank are skipped without a file search.
                Tmp = MyStr.MyMid(TmpArray(Cnt), 1, 5, Nothing, FileEncoding).Trim
                If Tmp <> "" Then
                    Tmp1 = TmpPath
                    ' GetFileName returns how many files match and fills Tmp2; the first match
                    ' becomes the song's path.
                    TmpSearchNumber = GetFileName(Tmp1, Tmp & ".*", Tmp2, IO.SearchOption.TopDirectoryOnly)
                    ' Fallback for numbers of three or more characters: the first character and
                    ' the next two become nested folders, then the remaining characters are tried
                    ' as the file name. For '12345' the searches are TmpPath & '12345.*', then
                    ' TmpPath & '1\23\12345.*', then TmpPath & '1\23\45.*'.
                    If TmpSearchNumber < 1 AndAlso Tmp.Length >= 3 Then
                        Tmp1 = TmpPath & Tmp.Substring(0, 1) & "\" & Tmp.Substring(1, 2) & "\"
                        TmpSearchNumber = GetFileName(Tmp1, Tmp & ".*", Tmp2, IO.SearchOption.TopDirectoryOnly)
                        If TmpSearchNumber < 1 Then
                            TmpSearchNumber = GetFileName(Tmp1, Tmp.Substring(3, Tmp.Length - 3) & ".*", Tmp2, IO.SearchOption.TopDirectoryOnly)
                        End If
                    End If
                    If TmpSearchNumber > 0 Then '只載入有檔案的歌曲
                        Load900SongTxt.SongID(SongDataCounts) = SongDataCounts
                        Load900SongTxt.DataErase(SongDataCounts)
                        Load900SongTxt.SongNumber(SongDataCounts) = Tmp
                        ' Gender letters F, M and C are kept; any other letter, blank included,
                        ' stores '='.
                        Tmp = UCase(MyStr.MyMid(TmpArray(Cnt), 7, 1, Nothing, FileEncoding).Trim)
                        If Tmp = "F" Then
                            Load900SongTxt.SongGender(SongDataCounts) = "F"
                        ElseIf Tmp = "M" Then
                            Load900SongTxt.SongGender(SongDataCounts) = "M"
                        ElseIf Tmp = "C" Then
                            Load900SongTxt.SongGender(SongDataCounts) = "C"
                        Else
                            Load900SongTxt.SongGender(SongDataCounts) = "="
                        End If
                        Load900SongTxt.SongName(SongDataCounts) = MyStr.MyMid(TmpArray(Cnt), 9, 32, Nothing, FileEncoding).Trim
                        ' Underscores become hyphens, so the stored name holds no underscore, the
                        ' character the other loaders here split name and singer on.
                        Load900SongTxt.SongName(SongDataCounts) = Load900SongTxt.SongName(SongDataCounts).Replace("_", "-")
                        ' Double quotes are stripped from the singer text; singers are kept as
                        ' text only and get no singer-table index.
                        Load900SongTxt.SongSinger(SongDataCounts) = MyStr.MyMid(TmpArray(Cnt), 42, 20, Nothing, FileEncoding).Trim.Replace("""", "")
                        Tmp = UCase(MyStr.MyMid(TmpArray(Cnt), 63, 1, Nothing, FileEncoding).Trim)
                        If Tmp = "C" Then
                            Load900SongTxt.SongLangStr(SongDataCounts) = "國語"
                        ElseIf Tmp = "T" Then
                            Load900SongTxt.SongLangStr(SongDataCounts) = "台語"
                        ElseIf Tmp = "H" Then
                            Load900SongTxt.SongLangStr(SongDataCounts) = "客語"
                        ElseIf Tmp = "E" Then
                            Load900SongTxt.SongLangStr(SongDataCounts) = "英文"
                        ElseIf Tmp = "J" Then
                            Load900SongTxt.SongLangStr(SongDataCounts) = "日語"
                        ElseIf Tmp = "R" Then
                            Load900SongTxt.SongLangStr(SongDataCounts) = "粵語"
                        End If
                        ' Val reads the two-position index, so '03' and ' 3' both give 3.
                        TmpNum = Val(MyStr.MyMid(TmpArray(Cnt), 65, 2, Nothing, FileEncoding).Trim)
                        If TmpNum = 1 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "一字部"
                        ElseIf TmpNum = 2 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "二字部"
                        ElseIf TmpNum = 3 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "三字部"
                        ElseIf TmpNum = 4 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "四字部"
                        ElseIf TmpNum = 5 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "五字部"
                        ElseIf TmpNum = 6 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "六字部"
                        ElseIf TmpNum = 7 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "七字部"
                        ElseIf TmpNum = 8 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "八字部"
                        ElseIf TmpNum = 9 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "九字部"
                        ElseIf TmpNum = 10 Then
                            Load900SongTxt.SongNdxStr(SongDataCounts) = "多字部"
                        End If
                        Load900SongTxt.SongFilePathName(SongDataCounts) = Tmp2(0)
                        ' The type comes from the last three characters of the found path, so
                        ' '...\12345.MPG' gives 'MPG'.
                        UDBSongTypeItem = UdbBase.SongFileType.StrToTypeID(Right(Tmp2(0), 3))
                        Load900SongTxt.SongFileTypeId(SongDataCounts) = CStr(UDBSongTypeItem.ID)
                        Load900SongTxt.SongFileTypeIdStr(SongDataCounts) = UDBSongTypeItem.Name
                        SongDataCounts = SongDataCounts + 1
                    End If
                End If
            Next
            If SongDataCounts > 0 Then
                Load900SongTxt.ShowCount = SongDataCounts
                SongCounts = SongDataCounts - 1
                Load900SongTxt.ReDimArray(SongCounts, True)
            Else
                Load900SongTxt = New ClassSongDataType
            End If
        End If

    End Function
    ''' <summary>
    ''' Lists the .DAT files directly inside the MPEGAV folder under TmpPath as entries that carry
    ''' only a path, a file type from the extension and the have-file mark 'O'; number, name and
    ''' singer are not set here. A missing folder or no matching file returns an empty result.
    ''' </summary>
    Public Function LoadVCDFileList(ByVal TmpPath As String) As ClassSongDataType
        LoadVCDFileList = New ClassSongDataType
        TmpPath = App.AddPath(TmpPath.Trim) & "MPEGAV\"
        If IO.Directory.Exists(TmpPath) Then
            Dim SongDataCounts As Integer = 0
            Dim SongCount As Integer, Tmp1 As Integer
            Dim SongNumber As String, SongExt As String
            Dim SongDataArray(0) As String
            Dim CntUdbTest As Integer
            Dim UdbTypeItem As New ClassElriliaSongTypeItem
            ' GetFileName returns the match count and fills SongDataArray; the arrays are sized to
            ' that count.
            SongCount = GetFileName(TmpPath, "*.DAT", SongDataArray, IO.SearchOption.TopDirectoryOnly)
            If SongCount > 0 Then
                LoadVCDFileList.ReDimArray(SongCount - 1, False)
                For CntUdbTest = 0 To SongCount - 1
                    ' Paths whose last dot is absent or at position 0 are skipped; the text after
                    ' the last dot selects the type.
                    Tmp1 = SongDataArray(CntUdbTest).LastIndexOf("."c)
                    If Tmp1 > 0 Then
                        SongNumber = SongDataArray(CntUdbTest).Substring(0, Tmp1)
                        Tmp1 = Tmp1 + 1
                        SongExt = SongDataArray(CntUdbTest).Substring(Tmp1, SongDataArray(CntUdbTest).Length - Tmp1)
                        LoadVCDFileList.SongID(SongDataCounts) = SongDataCounts
                        LoadVCDFileList.DataErase(SongDataCounts)
                        LoadVCDFileList.SongFilePathName(SongDataCounts) = SongDataArray(CntUdbTest)
                        UdbTypeItem = UdbBase.SongFileType.StrToTypeID(SongExt)
                        LoadVCDFileList.SongFileTypeId(SongDataCounts) = CStr(UdbTypeItem.ID)
                        LoadVCDFileList.SongFileTypeIdStr(SongDataCounts) = UdbTypeItem.Name
                        LoadVCDFileList.SongFileIsHave(SongDataCounts) = "O"
                        SongDataCounts = SongDataCounts + 1
                    End If
                Next
                If SongDataCounts > 0 Then
                    LoadVCDFileList.ShowCount = SongDataCounts
                    SongCount = SongDataCounts - 1
                    LoadVCDFileList.ReDimArray(SongCount, True)
                Else
                    LoadVCDFileList = New ClassSongDataType
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Collects the files under TmpPath that match LoadFileType, at the top level unless another
    ''' SearchOption is passed, and turns them into song entries through Files2ClassSongDataType. A
    ''' missing folder returns an empty result.
    ''' </summary>
    Public Function LoadMediaFile(ByVal TmpPath As String, ByVal TmpIsMP3G As Boolean, Optional ByVal TmpIOSearchOption As System.IO.SearchOption = System.IO.SearchOption.TopDirectoryOnly) As ClassSongDataType
        LoadMediaFile = New ClassSongDataType
        TmpPath = App.AddPath(TmpPath.Trim)
        If System.IO.Directory.Exists(TmpPath) Then
            Dim MyFilePath As New ClassFilePathTools
            If IsNothing(TmpIOSearchOption) Then
                TmpIOSearchOption = System.IO.SearchOption.TopDirectoryOnly
            End If
            Dim TmpFilePathNames() As String
            ReDim TmpFilePathNames(-1)
            ' The list starts empty, so a search that adds nothing leads to an empty result from
            ' Files2ClassSongDataType.
            MyFilePath.GetFilesPath(TmpPath, LoadFileType, TmpFilePathNames, TmpIOSearchOption)
            LoadMediaFile = Files2ClassSongDataType(TmpIsMP3G, TmpFilePathNames)
        End If
    End Function
    ''' <summary>
    ''' Converts file paths into song entries, one per accepted file: the path must be non-empty,
    ''' have an extension and map to a type ID above zero. With TmpIsMP3G an MP3 is kept only when a
    ''' .CDG of the same base name sits beside it, and in that mode .CDG files are not kept on their
    ''' own, so 'A.MP3' plus 'A.CDG' gives one entry for 'A.MP3' and a lone 'B.MP3' gives none. With
    ''' BaseVar.Assay.IsAutoAssay on, name, number, singers, language and index come from Assay's
    ''' parse of the base file name; otherwise only path, type and the 'O' mark are set.
    ''' </summary>
    Public Function Files2ClassSongDataType(ByVal TmpIsMP3G As Boolean, ByVal TmpFilePathName As String()) As ClassSongDataType
        Files2ClassSongDataType = New ClassSongDataType
        Dim TmpCounts As Integer = TmpFilePathName.Length - 1
        Dim CntUdbTest As Integer
        ' An empty path list returns the empty object created above.
        If TmpCounts > -1 Then

            Dim TmpFileExtension As String
            Dim TmpFileName As String
            Dim TmpFileBaseName As String
            Dim TmpSongCdgFile As String
            Dim SongDataCounts As Integer = 0
            Dim TmpSongFileType As ClassElriliaSongTypeItem
            Dim TmpFilePathOnly As String
            Dim TmpCheckSongFileType As Boolean
            Dim TmpFilePathClass As New ClassFilePathTools
            TmpCheckSongFileType = True  '是否要檢查Mp3gCdg檔案
            TmpSongFileType = New ClassElriliaSongTypeItem
            Files2ClassSongDataType.ReDimArray(TmpCounts, False)
            For CntUdbTest = 0 To TmpCounts
                If TmpFilePathName(CntUdbTest) <> "" Then
                    TmpFilePathClass.FileFullName = TmpFilePathName(CntUdbTest)
                    TmpFilePathOnly = TmpFilePathClass.FilePath
                    TmpFileName = TmpFilePathClass.FileName
                    TmpFileBaseName = TmpFilePathClass.FileBaseName
                    TmpFileExtension = TmpFilePathClass.FileExtension
                    ' Files with no extension are skipped before any type lookup.
                    If TmpFileExtension <> "" Then
                        ' Reset for every file, so an MP3 rejected for lacking its .CDG does not
                        ' carry the rejection to the next file.
                        TmpCheckSongFileType = True
                        If TmpIsMP3G Then '檢查mp3g的CDG是否存在
                            If TmpFileExtension.ToUpper = ".MP3" Then
                                TmpSongCdgFile = TmpFilePathOnly & TmpFileBaseName & ".CDG"
                                If Not System.IO.File.Exists(TmpSongCdgFile) Then
                                    TmpCheckSongFileType = False
                                End If

                            ElseIf TmpFileExtension.ToUpper = ".CDG" Then
                                TmpCheckSongFileType = False
                            End If
                        End If
                        TmpSongFileType = UdbBase.SongFileType.StrToTypeID(TmpFileExtension)
                        If TmpCheckSongFileType AndAlso TmpSongFileType.ID > 0 Then
                            Files2ClassSongDataType.SongID(SongDataCounts) = SongDataCounts
                            Files2ClassSongDataType.DataErase(SongDataCounts)
                            Files2ClassSongDataType.SongFilePathName(SongDataCounts) = TmpFilePathName(CntUdbTest)
                            TmpSongFileType = UdbBase.SongFileType.StrToTypeID(TmpFileExtension)
                            Files2ClassSongDataType.SongFileTypeId(SongDataCounts) = CStr(TmpSongFileType.ID)
                            Files2ClassSongDataType.SongFileTypeIdStr(SongDataCounts) = TmpSongFileType.Name
                            Files2ClassSongDataType.SongFileIsHave(SongDataCounts) = "O"
                            If BaseVar.Assay.IsAutoAssay Then
                                BaseVar.Assay.AssayFileName(TmpFileBaseName)
                                Files2ClassSongDataType.SongGender(SongDataCounts) = BaseVar.Assay.DataGender
                                Files2ClassSongDataType.SongName(SongDataCounts) = BaseVar.Assay.DataName
                                Files2ClassSongDataType.SongNamePH(SongDataCounts) = BaseVar.Assay.DataNamePinyin
                                Files2ClassSongDataType.SongNumber(SongDataCounts) = BaseVar.Assay.DataNumber
                                Files2ClassSongDataType.SongSinger1Index(SongDataCounts) = BaseVar.Assay.DataSingerID1
                                Files2ClassSongDataType.SongSinger2Index(SongDataCounts) = BaseVar.Assay.DataSingerID2
                                Files2ClassSongDataType.SongSinger(SongDataCounts) = BaseVar.Assay.DataSingerStr
                                Files2ClassSongDataType.SongLang(SongDataCounts) = BaseVar.Assay.DataLang
                                Files2ClassSongDataType.SongLangStr(SongDataCounts) = BaseVar.Assay.DataLangStr
                                Files2ClassSongDataType.SongNdx(SongDataCounts) = BaseVar.Assay.DataNdx
                                Files2ClassSongDataType.SongNdxStr(SongDataCounts) = BaseVar.Assay.DataNdxStr
                            End If
                            SongDataCounts = SongDataCounts + 1
                        End If
                    End If
                End If
            Next

            ' Trim to the accepted files, or return a fresh empty object when none were accepted.
            If SongDataCounts > 0 Then
                Files2ClassSongDataType.ShowCount = SongDataCounts
                TmpCounts = SongDataCounts - 1
                Files2ClassSongDataType.ReDimArray(TmpCounts, True)
            Else
                Files2ClassSongDataType = New ClassSongDataType
            End If
        End If
    End Function 'files

#Region "讀取Udb Data"
    ''' <summary>
    ''' Loads a UDB database from UdbFilePath, or from Drive when the path is empty, and keeps the
    ''' folder in Drive for the parsers' path building. GetUdbFileData picks the format and returns
    ''' its song and singer bytes; AppendS0 and SongS0 go to LoadUDBS0 and every other format except
    ''' None to LoadUDBS1. With None, TmpSongDate is left as passed; the format is returned in every
    ''' case.
    ''' </summary>
    Public Function LoadUdb(ByRef TmpSongDate As ClassSongDataType, ByRef TmpSingerData As ClassUdbSingerDataType, ByVal IsChackFile As Boolean, ByVal UdbFilePath As String, ByVal TmpIsClearSinger As Boolean, ByVal IsAppendDisc As Boolean) As ClassUdbSongType.UdbFormatType
        Dim TmpDrive As String = Me.Drive
        If UdbFilePath = "" Then
            UdbFilePath = Me.Drive
        Else
            Me.Drive = UdbFilePath
        End If
        Dim TmpSingerBytes() As Byte = New Byte() {}
        Dim TmpSongBytes() As Byte = New Byte() {}
        ' The format is stored on the instance before parsing because LoadUDBS0 and LoadUDBS1 read
        ' Me.UdbFormat, not a parameter, to choose the media folder layout.
        Me.UdbFormat = Me.GetUdbFileData(UdbFilePath, TmpSongBytes, TmpSingerBytes, IsAppendDisc)
        If Me.UdbFormat <> ClassUdbSongType.UdbFormatType.None Then
            If Me.UdbFormat = ClassUdbSongType.UdbFormatType.AppendS0 OrElse Me.UdbFormat = ClassUdbSongType.UdbFormatType.SongS0 Then
                TmpSongDate = Me.LoadUDBS0(TmpSongBytes, TmpSingerBytes, TmpSingerData, IsChackFile, TmpIsClearSinger)
            Else
                TmpSongDate = Me.LoadUDBS1(TmpSongBytes, TmpSingerBytes, TmpSingerData, IsChackFile, TmpIsClearSinger)
            End If

        End If
        Return Me.UdbFormat
    End Function
    ''' <summary>
    ''' Parses the S1 layout. The song bytes hold a count at offset 2 and, from offset 8, 8-byte
    ''' index entries of an Int32 song code and an Int32 record offset. A record holds two Int32
    ''' singer-record offsets, a 12-byte UTF-16 pinyin, an Int16 hot count at 20, language, index,
    ''' file type, gender, group, party and volume bytes at 22 to 28, an Int16 at 30 kept as hex
    ''' text, and a UTF-16 name from 32 ending in a two-byte zero. Singer records start with a
    ''' 12-byte UTF-16 pinyin, a UInt16 attribute at 12 and the name from 14.
    ''' </summary>
    Public Function LoadUDBS1(ByRef TmpSongBytes() As Byte, ByRef TmpSingerBytes() As Byte, ByRef TmpSingerData As ClassUdbSingerDataType, ByVal TmpIsCheckFile As Boolean, Optional ByVal TmpIsClearSinger As Boolean = True) As ClassSongDataType
        LoadUDBS1 = New ClassSongDataType
        Dim tmp1() As Byte = {}
        Dim Tmp() As Byte = {0, 0}
        Dim SingerNo As UInt16 = 0
        Dim ErrString As String = ""
        Dim SingerIndex1 As Integer
        Dim TmpSingerIndex As Integer
        Dim TmpSingerPinyinTw As String
        Dim SongCounts As UInt16
        Dim CntX As Integer
        Dim DataCount As Integer
        Dim TmpDirInfo As IO.DirectoryInfo
        Dim TmpDrive3 As String
        Dim DataOffset As Integer
        Dim TmpSongNo As String
        Dim TmpSongNamePH As String
        Dim TmpFavorites As String, TmpProtect As String
        Dim TmpNumber1 As Integer
        Dim TmpSongListFile As String, TmpSongListFile2 As String
        Dim DataOffset1 As Integer
        Dim TmpSinger1Offset As Integer, TmpSinger2Offset As Integer
        Dim TmpSongCode As Integer, TmpLang As Integer
        Dim TmpU8 As Byte
        Dim UdbSongType As String
        Dim UdbFormatDupCheck As Boolean
        ' Either start a fresh singer table or continue after the singers already in it;
        ' SingerIndex1 always holds the last used singer slot.
        If TmpIsClearSinger Then
            SingerIndex1 = -1
            TmpSingerData.Clear()
        Else
            SingerIndex1 = TmpSingerData.Count - 1
        End If

        SongCounts = GetUdbSongCount(TmpSongBytes)
        If SongCounts > 0 Then
            ' The singer table is grown to the worst case of two new singers per song and trimmed
            ' after parsing: with 10 existing singers and 100 songs the upper bound becomes 9 +
            ' 200 = 209.
            TmpSingerData.ReUbound(CUInt(SingerIndex1 + SongCounts * 2), True)
            ' Songs are sized to the header count and written without gaps at DataCount, so empty
            ' slots and songs skipped for missing files leave no holes.
            LoadUDBS1.ReDimArray(SongCounts - 1, False)
            DataCount = -1
            UdbSongType = ""
            UdbFormatDupCheck = False
            TmpDrive3 = ""
            ' Song formats keep media in a Songs folder beside the UDB folder, or under it when
            ' the UDB folder is a drive root, so a UDB folder D:\DB points at a Songs folder under
            ' D:\. Append formats, and None, keep media in the UDB folder itself, and
            ' UdbFormatDupCheck passes that flat layout on to GetFilePathStr and the folder choice
            ' below.
            TmpDirInfo = New IO.DirectoryInfo(Me.Drive)
            If Me.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 OrElse Me.UdbFormat = ClassUdbSongType.UdbFormatType.SongS0 Then
                If TmpDirInfo.FullName <> TmpDirInfo.Root.FullName Then
                    TmpDrive3 = App.AddPath(App.AddPath(TmpDirInfo.Parent.FullName) & "Songs")
                Else
                    TmpDrive3 = App.AddPath(App.AddPath(TmpDirInfo.FullName) & "Songs")
                End If
            Else
                TmpDrive3 = App.AddPath(TmpDirInfo.FullName)
                UdbFormatDupCheck = True
            End If

            ' SongCounts is already capped to the index entries that fit in the bytes, so reading
            ' each code and offset stays inside the array.
            For CntX = 0 To SongCounts - 1
                ' Index entry n starts at 8 + 8n: the song code first, then the record offset at
                ' +4.
                DataOffset1 = CntX * 8 + 8

                TmpSongCode = BitConverter.ToInt32(TmpSongBytes, DataOffset1)
                ' Codes 0 and -1 mark empty index slots and are skipped without using an output
                ' slot.
                If TmpSongCode <> 0 AndAlso TmpSongCode <> -1 Then
                    ' The code is handled as eight hex digits: digits 1-2 are a flag byte, digits
                    ' 3-4 and 5-6 name the two nested media folders, and digits 3-8 give the song
                    ' number after everything up to the last 'F' is dropped. For 0100F123 the flag
                    ' is 01, the subfolders are '00' then 'F1', and the number is '123'.
                    UdbSongType = Format(TmpSongCode, "X8")
                    TmpU8 = Convert.ToByte(UdbSongType.Substring(0, 2), 16)
                    TmpFavorites = ""
                    TmpProtect = ""
                    ' Flag bit 0 clear stores SongFavorites '0' and bit 1 clear stores SongProtect
                    ' '0'; a set bit leaves the field empty. Flag 01 gives Favorites empty and
                    ' Protect '0'.
                    If (TmpU8 And 1) = 0 Then
                        TmpFavorites = "0"
                    End If
                    If (TmpU8 And 2) = 0 Then
                        TmpProtect = "0"
                    End If
                    If Not UdbFormatDupCheck Then
                        TmpSongListFile2 = App.AddPath(App.AddPath(TmpDrive3 & UdbSongType.Substring(2, 2)) & UdbSongType.Substring(4, 2))
                    Else
                        TmpSongListFile2 = TmpDrive3
                    End If
                    UdbSongType = UdbSongType.Substring(2) '取後6碼
                    TmpNumber1 = UdbSongType.LastIndexOf("F")
                    If TmpNumber1 > -1 Then
                        UdbSongType = UdbSongType.Substring(TmpNumber1 + 1)
                    End If
                    ' The record offset is the second Int32 of the index entry.
                    DataOffset = BitConverter.ToInt32(TmpSongBytes, DataOffset1 + 4)

                    TmpSongNo = UdbSongType
                    ' A record needs 32 fixed bytes before its name. An offset outside that range
                    ' logs the song with the number loaded so far and jumps to RtSub, ending the
                    ' whole parse while keeping the records already read.
                    If DataOffset < 0 OrElse DataOffset > TmpSongBytes.Length - 32 Then
                        ErrString = ErrString & TmpSongNo & vbTab & "UDB File Error, SongCounts = " & CStr(SongCounts) & "  LoadCounts = " & CStr(DataCount + 1) & vbCrLf
                        GoTo RtSub
                    End If
                    ' The file type byte at +24 is read before the record is accepted because
                    ' GetFilePathStr needs it to find the media file.
                    TmpNumber1 = TmpSongBytes(DataOffset + 24)
                    TmpSongListFile = UdbBase.SongFileType.GetFilePathStr(TmpDrive3, TmpSongNo, TmpNumber1, UdbFormatDupCheck)
                    ' With TmpIsCheckFile off every valid record is kept and SongFileIsHave shows
                    ' 'O' or 'X'; with it on, songs whose file is not found are skipped.
                    If TmpIsCheckFile = False OrElse TmpSongListFile <> "" Then

                        DataCount = DataCount + 1
                        LoadUDBS1.DataErase(DataCount)
                        LoadUDBS1.SongNumber(DataCount) = TmpSongNo
                        LoadUDBS1.SongFavorites(DataCount) = TmpFavorites
                        LoadUDBS1.SongProtect(DataCount) = TmpProtect
                        LoadUDBS1.SongFilePath(DataCount) = TmpSongListFile2
                        ' Singer offsets point into the singer bytes; 0 or less means the slot has
                        ' no singer.
                        TmpSinger1Offset = BitConverter.ToInt32(TmpSongBytes, DataOffset)
                        TmpSinger2Offset = BitConverter.ToInt32(TmpSongBytes, DataOffset + 4)
                        ' The 12 bytes are six UTF-16 characters; padding NULs and spaces are
                        ' trimmed.
                        TmpSongNamePH = System.Text.Encoding.Unicode.GetString(TmpSongBytes, DataOffset + 8, 12).Trim(New Char() {ControlChars.NullChar})
                        TmpSongNamePH = TmpSongNamePH.Trim
                        LoadUDBS1.SongNamePH(DataCount) = TmpSongNamePH
                        LoadUDBS1.SongHot(DataCount) = BitConverter.ToInt16(TmpSongBytes, DataOffset + 20)
                        TmpLang = TmpSongBytes(DataOffset + 22)
                        LoadUDBS1.SongLang(DataCount) = TmpLang
                        LoadUDBS1.SongNdx(DataCount) = TmpSongBytes(DataOffset + 23)
                        LoadUDBS1.SongLangStr(DataCount) = LangNdx.AllDataLangId2Str(TmpLang)
                        LoadUDBS1.SongNdxStr(DataCount) = LangNdx.AllDataNdxId2Str(TmpLang, TmpSongBytes(DataOffset + 23))
                        LoadUDBS1.SongFileTypeId(DataCount) = CStr(TmpNumber1)
                        LoadUDBS1.SongFileTypeIdStr(DataCount) = UdbBase.SongFileType.TypeIdToStr(TmpNumber1, False)
                        LoadUDBS1.SongGender(DataCount) = TmpSongBytes(DataOffset + 25)
                        LoadUDBS1.Groups(DataCount) = TmpSongBytes(DataOffset + 26)
                        LoadUDBS1.Party(DataCount) = TmpSongBytes(DataOffset + 27)
                        LoadUDBS1.GroupsStr(DataCount) = UdbBase.GroupsParty.AllDataLangId2Str(LoadUDBS1.Groups(DataCount))
                        LoadUDBS1.PartyStr(DataCount) = UdbBase.GroupsParty.AllDataNdxId2Str(LoadUDBS1.Groups(DataCount), LoadUDBS1.Party(DataCount))
                        LoadUDBS1.RecordVolume(DataCount) = TmpSongBytes(DataOffset + 28)
                        ' The Int16 is stored as hex text without leading zeros, so 0x0123 gives
                        ' '123'; a negative value gives four hex digits.
                        LoadUDBS1.SongNewDate(DataCount) = Hex(BitConverter.ToInt16(TmpSongBytes, DataOffset + 30))
                        LoadUDBS1.SongFilePathName(DataCount) = TmpSongListFile
                        LoadUDBS1.SongFileIsHave(DataCount) = If(TmpSongListFile <> "", "O", "X")

                        'SongS1 read Song Name
                        TmpSongNamePH = ""
                        ' The name runs from +32 to the first two-byte zero an even distance away;
                        ' when no terminator exists FindBytesEnd still returns the bytes to the
                        ' end, so such a name is taken too.
                        If FindBytesEnd(TmpSongBytes, DataOffset + 32, Tmp, tmp1) > -1 Then
                            ' The copied buffer carries one spare zero byte, so a name ending at
                            ' an aligned terminator has odd length. One more zero byte makes whole
                            ' UTF-16 units, and the trailing NUL character this produces is
                            ' trimmed: 'AB' arrives as 5 bytes, becomes 6, decodes as 'AB' plus
                            ' NUL and ends as 'AB'.
                            If tmp1.Length Mod 2 <> 0 Then
                                ReDim Preserve tmp1(tmp1.Length)
                                tmp1(tmp1.Length - 1) = 0
                            End If
                            TmpSongNamePH = System.Text.Encoding.Unicode.GetString(tmp1)
                            TmpSongNamePH = TmpSongNamePH.Trim(New Char() {ControlChars.NullChar})
                            TmpSongNamePH = TmpSongNamePH.Trim
                        End If
                        LoadUDBS1.SongName(DataCount) = TmpSongNamePH

                        'SongS1 read Singer
                        TmpSongNamePH = ""
                        ' A bad singer offset throws inside this block; the song keeps whatever
                        ' singer fields were already set, its number is logged with 'Singer Table
                        ' Error', and parsing continues with the next song.
                        Try
                            If TmpSinger1Offset > 0 Then
                                If FindBytesEnd(TmpSingerBytes, TmpSinger1Offset + 14, Tmp, tmp1) > -1 Then
                                    If tmp1.Length Mod 2 <> 0 Then
                                        ReDim Preserve tmp1(tmp1.Length)
                                        tmp1(tmp1.Length - 1) = 0
                                    End If
                                    TmpSongNamePH = System.Text.Encoding.Unicode.GetString(tmp1)
                                    TmpSongNamePH = TmpSongNamePH.Trim(New Char() {ControlChars.NullChar})
                                    TmpSongNamePH = TmpSongNamePH.Trim
                                    ' Singers are matched by upper-case name across the whole
                                    ' table, including singers kept from an earlier load, so one
                                    ' name in two records shares one index and keeps the first
                                    ' record's pinyin and attribute.
                                    TmpSingerIndex = Array.IndexOf(TmpSingerData.NameUpper, TmpSongNamePH.ToUpper)
                                    If TmpSingerIndex < 0 Then
                                        SingerIndex1 = SingerIndex1 + 1
                                        TmpSingerPinyinTw = System.Text.Encoding.Unicode.GetString(TmpSingerBytes, TmpSinger1Offset, 12)
                                        TmpSingerPinyinTw = TmpSingerPinyinTw.Trim(New Char() {ControlChars.NullChar})
                                        TmpSingerPinyinTw = TmpSingerPinyinTw.Trim
                                        SingerNo = BitConverter.ToUInt16(TmpSingerBytes, TmpSinger1Offset + 12)
                                        TmpSingerData.Name(SingerIndex1) = TmpSongNamePH
                                        TmpSingerData.NameUpper(SingerIndex1) = TmpSongNamePH.ToUpper
                                        TmpSingerData.Attr(SingerIndex1) = New ClassUdbSingerAttrType
                                        TmpSingerData.Attr(SingerIndex1).AttrValue = SingerNo
                                        TmpSingerData.PinYinTw(SingerIndex1) = TmpSingerPinyinTw
                                        TmpSingerIndex = SingerIndex1
                                    End If
                                    LoadUDBS1.SongSinger1Index(DataCount) = TmpSingerIndex
                                End If
                            End If
                            ' SongSinger starts as the first singer's name and the second is
                            ' appended after '&'; when only the second exists the text is just its
                            ' name, with no leading '&'.
                            LoadUDBS1.SongSinger(DataCount) = TmpSongNamePH
                            TmpSongNamePH = ""
                            If TmpSinger2Offset > 0 Then
                                If FindBytesEnd(TmpSingerBytes, TmpSinger2Offset + 14, Tmp, tmp1) > -1 Then
                                    If tmp1.Length Mod 2 <> 0 Then
                                        ReDim Preserve tmp1(tmp1.Length)
                                        tmp1(tmp1.Length - 1) = 0
                                    End If
                                    TmpSongNamePH = System.Text.Encoding.Unicode.GetString(tmp1)
                                    TmpSongNamePH = TmpSongNamePH.Trim(New Char() {ControlChars.NullChar})
                                    TmpSongNamePH = TmpSongNamePH.Trim
                                    If LoadUDBS1.SongSinger(DataCount) <> "" Then
                                        LoadUDBS1.SongSinger(DataCount) &= "&"
                                    End If
                                    LoadUDBS1.SongSinger(DataCount) &= TmpSongNamePH
                                    TmpSingerIndex = Array.IndexOf(TmpSingerData.NameUpper, TmpSongNamePH.ToUpper)
                                    If TmpSingerIndex < 0 Then
                                        SingerIndex1 = SingerIndex1 + 1
                                        TmpSingerPinyinTw = System.Text.Encoding.Unicode.GetString(TmpSingerBytes, TmpSinger2Offset, 12)
                                        TmpSingerPinyinTw = TmpSingerPinyinTw.Trim(New Char() {ControlChars.NullChar})
                                        TmpSingerPinyinTw = TmpSingerPinyinTw.Trim
                                        SingerNo = BitConverter.ToUInt16(TmpSingerBytes, TmpSinger2Offset + 12)
                                        TmpSingerData.Name(SingerIndex1) = TmpSongNamePH
                                        TmpSingerData.NameUpper(SingerIndex1) = TmpSongNamePH.ToUpper
                                        TmpSingerData.Attr(SingerIndex1) = New ClassUdbSingerAttrType
                                        TmpSingerData.Attr(SingerIndex1).AttrValue = SingerNo
                                        TmpSingerData.PinYinTw(SingerIndex1) = TmpSingerPinyinTw
                                        TmpSingerIndex = SingerIndex1
                                    End If
                                    LoadUDBS1.SongSinger2Index(DataCount) = TmpSingerIndex
                                End If
                            End If
                        Catch ex As Exception
                            ErrString = ErrString & TmpSongNo & vbTab & "Singer Table Error" & vbCrLf
                        End Try
                    End If
                End If
            Next
' Reached after the loop or by the jump on a bad record offset; either way the songs read so far
' are trimmed and returned.
RtSub:

            If DataCount < 0 Then
                LoadUDBS1 = New ClassSongDataType
            Else
                LoadUDBS1.ReDimArray(DataCount, True)
            End If
        End If
        ' The singer table is trimmed to the last used slot, and cleared when nothing was kept or
        ' added.
        If SingerIndex1 > -1 Then
            TmpSingerData.ReUbound(CUInt(SingerIndex1), True)
        Else
            TmpSingerData.Clear()
        End If
        ' Problems are gathered and shown once, in one message box, after both tables are trimmed.
        If ErrString <> "" Then
            MessageBox.Show(ErrString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Function

    ''' <summary>
    ''' Parses the S0 layout, which shares the S1 header, index entries, song codes and singer
    ''' records but has a 26-byte fixed record part, with no group, party, volume or hex field, and
    ''' the name starting at +26. Language codes above 79 are category codes mapped to a group and
    ''' party, after which language and index are set to 0. Singer offsets are range-checked before
    ''' use instead of trapped, and the file-type text is the bit-flag list from
    ''' UdbSongTypeToPrintStr.
    ''' </summary>
    Public Function LoadUDBS0(ByRef TmpSongBytes() As Byte, ByRef TmpSingerBytes() As Byte, ByRef TmpSingerData As ClassUdbSingerDataType, ByVal TmpIsCheckFile As Boolean, Optional ByVal TmpIsClearSinger As Boolean = True) As ClassSongDataType
        LoadUDBS0 = New ClassSongDataType
        Dim tmp1() As Byte = {}
        Dim Tmp() As Byte = {0, 0}
        Dim SingerNo As UInt16 = 0
        Dim ErrString As String = ""
        Dim SingerIndex1 As Integer
        Dim TmpSingerIndex As Integer
        Dim TmpSingerPinyinTw As String
        Dim SongCounts As UInt16
        Dim CntX As Integer, DataCount As Integer
        Dim TmpDirInfo As IO.DirectoryInfo
        Dim TmpDrive3 As String
        Dim DataOffset As Integer
        Dim TmpSongNo As String
        Dim TmpFavorites As String, TmpProtect As String
        Dim TmpNumber1 As Integer
        Dim TmpSongListFile As String, TmpSongListFile2 As String
        Dim DataOffset1 As Integer
        Dim TmpSinger1Offset As Integer, TmpSinger2Offset As Integer
        Dim TmpSongCode As Integer, TmpLang As Integer
        Dim TmpU8 As Byte
        Dim UdbSongType As String, TmpString As String
        Dim LoadErrorCount As Integer
        Dim UdbFormatDupCheck As Boolean
        If TmpIsClearSinger Then
            SingerIndex1 = -1
            TmpSingerData.Clear()
        Else
            SingerIndex1 = TmpSingerData.Count - 1
        End If

        SongCounts = GetUdbSongCount(TmpSongBytes)
        If SongCounts > 0 Then
            TmpSingerData.ReUbound(CUInt(SingerIndex1 + SongCounts * 2), True)

            LoadUDBS0.ReDimArray(SongCounts - 1, False)
            DataCount = -1
            UdbSongType = ""
            UdbFormatDupCheck = False
            TmpDrive3 = ""
            ' Length of the singer bytes, used as a further bound before a new first singer is
            ' read.
            LoadErrorCount = TmpSingerBytes.Length
            TmpDirInfo = New IO.DirectoryInfo(Me.Drive)
            If Me.UdbFormat = ClassUdbSongType.UdbFormatType.SongS0 OrElse Me.UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 Then
                If TmpDirInfo.FullName <> TmpDirInfo.Root.FullName Then
                    TmpDrive3 = App.AddPath(App.AddPath(TmpDirInfo.Parent.FullName) & "Songs")
                Else
                    TmpDrive3 = App.AddPath(App.AddPath(TmpDirInfo.FullName) & "Songs")
                End If
            Else
                TmpDrive3 = App.AddPath(TmpDirInfo.FullName)
                UdbFormatDupCheck = True
            End If

            For CntX = 0 To SongCounts - 1
                DataOffset1 = CntX * 8 + 8

                TmpSongCode = BitConverter.ToInt32(TmpSongBytes, DataOffset1)
                If TmpSongCode <> 0 AndAlso TmpSongCode <> -1 Then
                    UdbSongType = Format(TmpSongCode, "X8")
                    TmpU8 = Convert.ToByte(UdbSongType.Substring(0, 2), 16)
                    TmpFavorites = ""
                    TmpProtect = ""
                    If (TmpU8 And 1) = 0 Then
                        TmpFavorites = "0"
                    End If
                    If (TmpU8 And 2) = 0 Then
                        TmpProtect = "0"
                    End If
                    If Not UdbFormatDupCheck Then
                        TmpSongListFile2 = App.AddPath(App.AddPath(TmpDrive3 & UdbSongType.Substring(2, 2)) & UdbSongType.Substring(4, 2))
                    Else
                        TmpSongListFile2 = TmpDrive3
                    End If
                    UdbSongType = UdbSongType.Substring(2) '取後6碼
                    TmpNumber1 = UdbSongType.LastIndexOf("F")
                    If TmpNumber1 > -1 Then
                        UdbSongType = UdbSongType.Substring(TmpNumber1 + 1)
                    End If
                    DataOffset = BitConverter.ToInt32(TmpSongBytes, DataOffset1 + 4)

                    TmpSongNo = UdbSongType
                    ' S0 records need 26 fixed bytes before the name, so offsets may run closer to
                    ' the end than in LoadUDBS1.
                    If DataOffset < 0 OrElse DataOffset > TmpSongBytes.Length - 26 Then
                        ErrString = ErrString & TmpSongNo & vbTab & "UDB File Error, SongCounts = " & CStr(SongCounts) & "  LoadCounts = " & CStr(DataCount + 1) & vbCrLf
                        GoTo RtSub
                    End If
                    TmpNumber1 = TmpSongBytes(DataOffset + 24)
                    TmpSongListFile = UdbBase.SongFileType.GetFilePathStr(TmpDrive3, TmpSongNo, TmpNumber1, UdbFormatDupCheck)
                    ' Not and Or evaluate both sides, giving the same outcome as the OrElse test
                    ' in LoadUDBS1.
                    If Not TmpIsCheckFile Or TmpSongListFile <> "" Then
                        DataCount = DataCount + 1
                        LoadUDBS0.DataErase(DataCount)
                        LoadUDBS0.SongNumber(DataCount) = UdbSongType
                        LoadUDBS0.SongFavorites(DataCount) = TmpFavorites
                        LoadUDBS0.SongProtect(DataCount) = TmpProtect
                        LoadUDBS0.SongFilePath(DataCount) = TmpSongListFile2
                        TmpSinger1Offset = BitConverter.ToInt32(TmpSongBytes, DataOffset)
                        TmpSinger2Offset = BitConverter.ToInt32(TmpSongBytes, DataOffset + 4)
                        TmpString = System.Text.Encoding.Unicode.GetString(TmpSongBytes, DataOffset + 8, 12).Trim(New Char() {ControlChars.NullChar})
                        TmpString = TmpString.Trim
                        LoadUDBS0.SongNamePH(DataCount) = TmpString
                        LoadUDBS0.SongHot(DataCount) = BitConverter.ToInt16(TmpSongBytes, DataOffset + 20)
                        TmpLang = TmpSongBytes(DataOffset + 22)
                        LoadUDBS0.SongLang(DataCount) = TmpLang
                        LoadUDBS0.SongNdx(DataCount) = TmpSongBytes(DataOffset + 23)
                        ' Category codes: 80 becomes group 9; 81 group 1, with party 10 when the
                        ' index is above 0; 82 group 6 party 6 for index 1 or group 5 for index 2;
                        ' anything else group 0. Language and index are then zeroed so the text
                        ' lookups below use 0; language 82 with index 2 ends as group 5, party 0,
                        ' language 0, index 0.
                        If TmpLang > 79 Then
                            Select Case LoadUDBS0.SongLang(DataCount)
                                Case 80
                                    LoadUDBS0.Groups(DataCount) = 9
                                    LoadUDBS0.Party(DataCount) = 0
                                Case 81
                                    LoadUDBS0.Groups(DataCount) = 1
                                    If LoadUDBS0.SongNdx(DataCount) > 0 Then
                                        LoadUDBS0.Party(DataCount) = 10
                                    Else
                                        LoadUDBS0.Party(DataCount) = 0
                                    End If
                                Case 82
                                    If LoadUDBS0.SongNdx(DataCount) = 1 Then
                                        LoadUDBS0.Groups(DataCount) = 6
                                        LoadUDBS0.Party(DataCount) = 6
                                    ElseIf LoadUDBS0.SongNdx(DataCount) = 2 Then
                                        LoadUDBS0.Groups(DataCount) = 5
                                        LoadUDBS0.Party(DataCount) = 0
                                    Else
                                        LoadUDBS0.Groups(DataCount) = 0
                                        LoadUDBS0.Party(DataCount) = 0
                                    End If
                                Case Else
                                    LoadUDBS0.Groups(DataCount) = 0
                                    LoadUDBS0.Party(DataCount) = 0
                            End Select
                            LoadUDBS0.SongLang(DataCount) = 0
                            LoadUDBS0.SongNdx(DataCount) = 0
                        End If
                        LoadUDBS0.GroupsStr(DataCount) = UdbBase.GroupsParty.AllDataLangId2Str(LoadUDBS0.Groups(DataCount))
                        LoadUDBS0.PartyStr(DataCount) = UdbBase.GroupsParty.AllDataNdxId2Str(LoadUDBS0.Groups(DataCount), LoadUDBS0.Party(DataCount))
                        LoadUDBS0.SongLangStr(DataCount) = LangNdx.AllDataLangId2Str(LoadUDBS0.SongLang(DataCount))
                        LoadUDBS0.SongNdxStr(DataCount) = LangNdx.AllDataNdxId2Str(LoadUDBS0.SongLang(DataCount), LoadUDBS0.SongNdx(DataCount))
                        LoadUDBS0.SongFileTypeId(DataCount) = CStr(TmpNumber1)
                        ' The file-type text is the comma list of set bits, so type 40 gives
                        ' 'MIDI,MPG,'.
                        LoadUDBS0.SongFileTypeIdStr(DataCount) = UdbSongTypeToPrintStr(TmpNumber1, False)
                        LoadUDBS0.SongGender(DataCount) = TmpSongBytes(DataOffset + 25)
                        LoadUDBS0.SongFilePathName(DataCount) = TmpSongListFile
                        LoadUDBS0.SongFileIsHave(DataCount) = If(TmpSongListFile <> "", "O", "X")

                        TmpString = ""
                        If FindBytesEnd(TmpSongBytes, DataOffset + 26, Tmp, tmp1) > -1 Then
                            If tmp1.Length Mod 2 <> 0 Then
                                ReDim Preserve tmp1(tmp1.Length)
                                tmp1(tmp1.Length - 1) = 0
                            End If
                            TmpString = System.Text.Encoding.Unicode.GetString(tmp1)
                            TmpString = TmpString.Trim(New Char() {ControlChars.NullChar})
                            TmpString = TmpString.Trim
                        End If

                        LoadUDBS0.SongName(DataCount) = TmpString

                        TmpString = ""
                        ' A singer record needs 14 bytes before its name; an offset that is 0,
                        ' negative or too close to the end leaves the slot empty instead of
                        ' throwing.
                        If TmpSinger1Offset > 0 AndAlso TmpSinger1Offset <= TmpSingerBytes.Length - 14 Then
                            If FindBytesEnd(TmpSingerBytes, TmpSinger1Offset + 14, Tmp, tmp1) > -1 Then
                                If tmp1.Length Mod 2 <> 0 Then
                                    ReDim Preserve tmp1(tmp1.Length)
                                    tmp1(tmp1.Length - 1) = 0
                                End If
                                TmpString = System.Text.Encoding.Unicode.GetString(tmp1)
                                TmpString = TmpString.Trim(New Char() {ControlChars.NullChar})
                                TmpString = TmpString.Trim

                                TmpSingerIndex = Array.IndexOf(TmpSingerData.NameUpper, TmpString.ToUpper)
                                If TmpSingerIndex < 0 AndAlso TmpSinger1Offset + 11 < LoadErrorCount Then
                                    SingerIndex1 = SingerIndex1 + 1
                                    TmpSingerPinyinTw = System.Text.Encoding.Unicode.GetString(TmpSingerBytes, TmpSinger1Offset, 12)
                                    TmpSingerPinyinTw = TmpSingerPinyinTw.Trim(New Char() {ControlChars.NullChar})
                                    TmpSingerPinyinTw = TmpSingerPinyinTw.Trim
                                    SingerNo = BitConverter.ToUInt16(TmpSingerBytes, TmpSinger1Offset + 12)
                                    TmpSingerData.Name(SingerIndex1) = TmpString
                                    TmpSingerData.NameUpper(SingerIndex1) = TmpString.ToUpper
                                    TmpSingerData.Attr(SingerIndex1) = New ClassUdbSingerAttrType
                                    TmpSingerData.Attr(SingerIndex1).AttrValue = SingerNo
                                    TmpSingerData.PinYinTw(SingerIndex1) = TmpSingerPinyinTw
                                    TmpSingerIndex = SingerIndex1
                                End If
                                LoadUDBS0.SongSinger1Index(DataCount) = TmpSingerIndex
                            End If
                        End If
                        LoadUDBS0.SongSinger(DataCount) = TmpString
                        TmpString = ""
                        If TmpSinger2Offset > 0 AndAlso TmpSinger2Offset <= TmpSingerBytes.Length - 14 Then
                            If FindBytesEnd(TmpSingerBytes, TmpSinger2Offset + 14, Tmp, tmp1) > -1 Then
                                If tmp1.Length Mod 2 <> 0 Then
                                    ReDim Preserve tmp1(tmp1.Length)
                                    tmp1(tmp1.Length - 1) = 0
                                End If
                                TmpString = System.Text.Encoding.Unicode.GetString(tmp1)
                                TmpString = TmpString.Trim(New Char() {ControlChars.NullChar})
                                TmpString = TmpString.Trim
                                If LoadUDBS0.SongSinger(DataCount) <> "" Then
                                    LoadUDBS0.SongSinger(DataCount) &= "&"
                                End If
                                LoadUDBS0.SongSinger(DataCount) &= TmpString
                                TmpSingerIndex = Array.IndexOf(TmpSingerData.NameUpper, TmpString.ToUpper)

                                If TmpSingerIndex < 0 Then
                                    SingerIndex1 = SingerIndex1 + 1
                                    TmpSingerPinyinTw = System.Text.Encoding.Unicode.GetString(TmpSingerBytes, TmpSinger2Offset, 12)
                                    TmpSingerPinyinTw = TmpSingerPinyinTw.Trim(New Char() {ControlChars.NullChar})
                                    TmpSingerPinyinTw = TmpSingerPinyinTw.Trim
                                    SingerNo = BitConverter.ToUInt16(TmpSingerBytes, TmpSinger2Offset + 12)
                                    TmpSingerData.Name(SingerIndex1) = TmpString
                                    TmpSingerData.NameUpper(SingerIndex1) = TmpString.ToUpper
                                    TmpSingerData.Attr(SingerIndex1) = New ClassUdbSingerAttrType
                                    TmpSingerData.Attr(SingerIndex1).AttrValue = SingerNo
                                    TmpSingerData.PinYinTw(SingerIndex1) = TmpSingerPinyinTw
                                    TmpSingerIndex = SingerIndex1
                                End If
                                LoadUDBS0.SongSinger2Index(DataCount) = TmpSingerIndex
                            End If
                        End If

                    End If
                End If
            Next
' Same ending as LoadUDBS1: reached after the loop or by the jump on a bad offset, keeping the
' records read so far.
RtSub:

            If DataCount < 0 Then
                LoadUDBS0 = New ClassSongDataType
            Else
                LoadUDBS0.ReDimArray(DataCount, True)
            End If
        End If
        If SingerIndex1 > -1 Then
            TmpSingerData.ReUbound(CUInt(SingerIndex1), True)
        Else
            TmpSingerData.Clear()
        End If
        If ErrString <> "" Then
            MessageBox.Show(ErrString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Function

    ''' <summary>
    ''' Copies the bytes from TmpBegin up to the first match of TmpEndByte at or after TmpBegin+1,
    ''' an even distance from TmpBegin, and returns the match position. With no match it copies to
    ''' the end of TmpBytes and returns the last index. Exceptions are swallowed: the return is then
    ''' whatever FindPos held (0 before the search starts, -1 during it), and TmpGetBytes may be
    ''' empty.
    ''' </summary>
    Function FindBytesEnd(ByRef TmpBytes() As Byte, ByVal TmpBegin As Integer, ByRef TmpEndByte() As Byte, ByRef TmpGetBytes() As Byte) As Integer
        ' Stays 0 when an exception comes before the search starts: for a 100-byte array and
        ' TmpBegin 100, IndexOf is asked to start at 101 and throws, so 0 is returned with an
        ' empty buffer.
        Dim FindPos As Integer
        TmpGetBytes = New Byte() {}
        Dim FindChk As Boolean = False
        Dim CntS, CntM, CntE, CntX As Integer
        ' Last valid index, and the offset of the terminator's last byte; a candidate at CntS fits
        ' only while CntS + CntM stays within CntE.
        CntE = TmpBytes.Length - 1
        CntM = TmpEndByte.Length - 1
        Try
            ' The search starts one byte past TmpBegin and accepts only matches an even distance
            ' from TmpBegin. For a UTF-16 name "AB" stored as 41 00 42 00 00 00 at offset 100, the
            ' pair 00 00 at 103 straddles the last character and is passed over; 104 matches.
            CntS = Array.IndexOf(TmpBytes, TmpEndByte(0), TmpBegin + 1)
            FindPos = -1
            ' Each pass tests one candidate position; IndexOf returning -1 ends the search.
            While CntS > -1
                ' A candidate too close to the end to hold the whole terminator stops the search,
                ' leaving the copy-to-end fallback below.
                If CntS + CntM <= CntE Then
                    FindChk = True
                    ' Every terminator byte is compared; with {0, 0} that is the byte at CntS and
                    ' the one after it.
                    For CntX = CntS To CntS + CntM
                        If TmpBytes(CntX) <> TmpEndByte(CntX - CntS) Then FindChk = False
                    Next
                    If FindChk AndAlso (CntS - TmpBegin) Mod 2 = 0 Then
                        FindPos = CntS
                        ' The buffer is one byte longer than the CntS - TmpBegin bytes copied, so
                        ' its last byte stays zero. In the "AB" example 4 bytes are copied into 5
                        ' (41 00 42 00 00). Since the terminator is aligned, the length comes out
                        ' odd and callers pad it.
                        ReDim TmpGetBytes(CntS - TmpBegin)
                        Array.Copy(TmpBytes, TmpBegin, TmpGetBytes, 0, CntS - TmpBegin)
                        Exit While
                    End If
                Else
                    Exit While
                End If

                ' The next candidate is the next occurrence of the terminator's first byte, one
                ' position further on, so odd-distance and partial matches are passed over.
                CntS = Array.IndexOf(TmpBytes, TmpEndByte(0), CntS + 1)
            End While
            ' No aligned terminator: everything from TmpBegin to the end is returned with no spare
            ' byte, and the result is the last index. With 10 bytes and TmpBegin 6, bytes 6 to 9
            ' are copied and 9 is returned.
            If FindPos < 0 Then
                FindPos = TmpBytes.Length - 1
                ReDim TmpGetBytes(TmpBytes.Length - TmpBegin - 1)
                Array.Copy(TmpBytes, TmpBegin, TmpGetBytes, 0, TmpBytes.Length - TmpBegin)
            End If

        Catch ex As Exception

        End Try
        Return FindPos
    End Function

    ''' <summary>
    ''' Decides which UDB file to read and returns its format, with the song and singer bytes by
    ''' reference; both arrays start empty, so an early exit leaves them empty. When both song files
    ''' and the singer file exist, the user picks a format and the other song file is moved to its
    ''' backup name. Song formats take singers from the separate singer file, while append formats
    ''' carry the singer block inside the song file, starting at the UInt32 stored at offset 4.
    ''' </summary>
    Private Function GetUdbFileData(ByVal TmpFilePath As String, ByRef TmpSongBytes() As Byte, ByRef TmpSingerBytes() As Byte, ByVal TmpIsAppendDisc As Boolean) As ClassUdbSongType.UdbFormatType
        Dim UdbFileStream As System.IO.FileStream
        Dim UdbAllFilePathName As String
        Dim UdbFormat As ClassUdbSongType.UdbFormatType = ClassUdbSongType.UdbFormatType.None
        ReDim TmpSongBytes(-1)
        ReDim TmpSingerBytes(-1)
        TmpFilePath = App.AddPath(TmpFilePath.Trim)
        Dim UdbFileS0 As String = TmpFilePath & UdbBase.UdbSongFileNameS0
        Dim UdbFileS0bak As String = TmpFilePath & UdbBase.UdbSongFileNameS0Bak
        Dim UdbFileS1 As String = TmpFilePath & UdbBase.UdbSongFileNameS1
        Dim UdbFileS1bak As String = TmpFilePath & UdbBase.UdbSongFileNameS1Bak
        Dim UdbFileAS0 As String = TmpFilePath & UdbBase.UdbAppendFileNameS0
        Dim UdbFileAS1 As String = TmpFilePath & UdbBase.UdbAppendFileNameS1
        Dim UdbFileSinger As String = TmpFilePath & UdbBase.UdbSingerFileName
        Dim UdbFileSingerBak0 As String = TmpFilePath & UdbBase.UdbSingerFileNameS0Bak
        Dim UdbFileSingerBak1 As String = TmpFilePath & UdbBase.UdbSingerFileNameS1Bak

        UdbAllFilePathName = ""
        If System.IO.File.Exists(UdbFileS0) AndAlso System.IO.File.Exists(UdbFileS1) AndAlso System.IO.File.Exists(UdbFileSinger) Then
            ' Cancel leaves the format None and reads nothing.
            If BaseVar.FmSelectHdFormat.ShowDialog() = DialogResult.OK Then
                UdbFormat = BaseVar.FmSelectHdFormat.SelectFormat
                Dim RtNumber As String = ""
                Try
                    Select Case UdbFormat
                        Case ClassUdbSongType.UdbFormatType.SongS0
                            ' Choosing S0 retires S1: the S1 song and singer backups are deleted,
                            ' the S1 song file is moved to its backup name, and the singer file is
                            ' copied over the S1 singer backup. File.Delete does not fail on a
                            ' missing file, and deleting first keeps Move from failing on an
                            ' existing backup. The S1 case mirrors this for S0.
                            IO.File.Delete(UdbFileS1bak)
                            IO.File.Delete(UdbFileSingerBak1)
                            IO.File.Move(UdbFileS1, UdbFileS1bak)
                            If System.IO.File.Exists(UdbFileSinger) Then
                                IO.File.Copy(UdbFileSinger, UdbFileSingerBak1, True)
                            End If

                            UdbAllFilePathName = UdbFileS0
                        Case ClassUdbSongType.UdbFormatType.SongS1
                            IO.File.Delete(UdbFileS0bak)
                            IO.File.Delete(UdbFileSingerBak0)
                            IO.File.Move(UdbFileS0, UdbFileS0bak)
                            If System.IO.File.Exists(UdbFileSinger) Then
                                IO.File.Copy(UdbFileSinger, UdbFileSingerBak0, True)
                            End If
                            UdbAllFilePathName = UdbFileS1
                    End Select
                Catch ex As Exception
                    ' Any failure in the backup steps is reported and turns the result into None
                    ' with nothing read; steps completed before the failure stay done.
                    MessageBox.Show(ex.Message, "Error --> ClassLoadUdbSongList --> GetUdbFileData", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    UdbFormat = ClassUdbSongType.UdbFormatType.None
                    UdbAllFilePathName = ""
                End Try

            End If
        Else
            '判斷單個檔案規則
            '檢查順序為old S0 -> new S1 -> Append S1 -> Append S0
            If Not System.IO.File.Exists(UdbFileS0) AndAlso Not System.IO.File.Exists(UdbFileS1) AndAlso Not TmpIsAppendDisc Then
                If BaseVar.FmSelectHdFormat.ShowDialog() = DialogResult.OK Then
                    UdbFormat = BaseVar.FmSelectHdFormat.SelectFormat
                End If
            ElseIf System.IO.File.Exists(UdbFileS0) AndAlso System.IO.File.Exists(UdbFileSinger) Then
                UdbFormat = ClassUdbSongType.UdbFormatType.SongS0
                UdbAllFilePathName = UdbFileS0

            ElseIf System.IO.File.Exists(UdbFileS1) AndAlso System.IO.File.Exists(UdbFileSinger) Then
                UdbFormat = ClassUdbSongType.UdbFormatType.SongS1
                UdbAllFilePathName = UdbFileS1

            ElseIf IO.File.Exists(UdbFileAS1) Then
                UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1
                UdbAllFilePathName = UdbFileAS1

            ElseIf IO.File.Exists(UdbFileAS0) Then
                UdbFormat = ClassUdbSongType.UdbFormatType.AppendS0
                UdbAllFilePathName = UdbFileAS0
            End If
        End If
        If UdbAllFilePathName <> "" Then
            UdbFileStream = New System.IO.FileStream(UdbAllFilePathName, IO.FileMode.Open, IO.FileAccess.Read)
            ' Files of 8 bytes or less, which cannot hold any index entry after the 8-byte header,
            ' leave the song bytes empty.
            If UdbFileStream.Length > 8 Then
                ReDim TmpSongBytes(UdbFileStream.Length - 1)
                UdbFileStream.Read(TmpSongBytes, 0, TmpSongBytes.Length)
            End If
            UdbFileStream.Close()
        End If
        ' For the two song formats the separate singer file is read whole; when it is missing the
        ' singer bytes stay empty and every singer offset falls outside them.
        If UdbFormat = ClassUdbSongType.UdbFormatType.SongS0 OrElse UdbFormat = ClassUdbSongType.UdbFormatType.SongS1 Then
            If IO.File.Exists(UdbFileSinger) Then
                UdbFileStream = New System.IO.FileStream(UdbFileSinger, IO.FileMode.Open, IO.FileAccess.Read)

                ReDim TmpSingerBytes(UdbFileStream.Length - 1)
                UdbFileStream.Read(TmpSingerBytes, 0, TmpSingerBytes.Length)
                UdbFileStream.Close()
            End If
        ElseIf UdbFormat = ClassUdbSongType.UdbFormatType.AppendS0 OrElse UdbFormat = ClassUdbSongType.UdbFormatType.AppEndS1 Then
            If TmpSongBytes.Length > 0 Then

                Dim AppendSingerOffset As Integer
                ' For append files the UInt32 at offset 4 is where the singer block begins inside
                ' the same file: with 1000 bytes and offset 600, bytes 600 to 999 become the
                ' singer bytes and the song bytes are cut to 0 to 599. An offset equal to the
                ' length gives an empty singer block, and one beyond the length empties the song
                ' bytes.
                Dim AppendSingerOffsetValue As UInt32 = BitConverter.ToUInt32(TmpSongBytes, 4)

                If AppendSingerOffsetValue <= CUInt(TmpSongBytes.Length) Then
                    AppendSingerOffset = CInt(AppendSingerOffsetValue)
                    ReDim TmpSingerBytes(TmpSongBytes.Length - AppendSingerOffset - 1)
                    Array.Copy(TmpSongBytes, AppendSingerOffset, TmpSingerBytes, 0, TmpSingerBytes.Length)
                    ReDim Preserve TmpSongBytes(AppendSingerOffset - 1)
                Else
                    ReDim TmpSongBytes(-1)
                End If

            End If

        End If
        Return UdbFormat
    End Function
    Private Function CheckSelectType(ByVal TmpFilePath As String) As ClassUdbSongType.UdbFormatType
        Dim TmpUdbFormat As ClassUdbSongType.UdbFormatType = ClassUdbSongType.UdbFormatType.None

        Return TmpUdbFormat
    End Function
    ''' <summary>
    ''' The song count is the UInt16 at offset 2, capped by how many whole 8-byte index entries fit
    ''' after the 8-byte header: a header claiming 500 songs in a 2008-byte array gives 250. Arrays
    ''' of 4 bytes or less give 0.
    ''' </summary>
    Private Function GetUdbSongCount(ByRef TmpSongBytes() As Byte) As Integer
        GetUdbSongCount = 0
        If TmpSongBytes.Length > 4 Then
            GetUdbSongCount = Math.Min(CInt(BitConverter.ToUInt16(TmpSongBytes, 2)), (TmpSongBytes.Length - 8) \ 8)
        End If
    End Function

#End Region

    ''' <summary>
    ''' Maps language IDs 1 to 14, 81 and 82 to fixed display labels; any other ID gives an empty
    ''' string.
    ''' </summary>
    Public Function UdbLangToPrintStr(ByVal TmpLangIdx As Integer) As String
        Dim TmpString As String = ""
        Select Case TmpLangIdx
            Case 1
                TmpString = "國語"
            Case 2
                TmpString = "台語"
            Case 3
                TmpString = "客語"
            Case 4
                TmpString = "粵語"
            Case 5
                TmpString = "日語"
            Case 6
                TmpString = "英語"
            Case 7
                TmpString = "山地"
            Case 8
                TmpString = "韓語"
            Case 9
                TmpString = "馬來西亞"
            Case 10
                TmpString = "泰國"
            Case 11
                TmpString = "越南"
            Case 12
                TmpString = "菲律賓"
            Case 13
                TmpString = "印尼"
            Case 14
                TmpString = "緬甸"
            Case 81
                TmpString = "舞曲"
            Case 82
                TmpString = "音樂"
        End Select
        Return TmpString

    End Function
    ''' <summary>
    ''' Maps an index ID to its label within a language family: languages 1 to 4, 7 and 8 use
    ''' character-count groups 1 to 10, 5 uses kana labels up to 51, 6 and 9 to 13 use letters A to
    ''' Z for 1 to 26, and 81 and 82 have two labels each. TmpLang is text matched against numeric
    ''' cases, so '5' selects the kana table. Unlisted pairs, including every index of language 14,
    ''' give an empty string.
    ''' </summary>
    Public Function UdbNdxToPrintStr(ByVal TmpLang As String, ByVal TmpNdxIdx As Integer) As String
        Dim TmpString As String = ""
        Select Case TmpLang
            Case 1, 2, 3, 4, 7, 8
                Select Case TmpNdxIdx
                    Case 1
                        TmpString = "一字部"
                    Case 2
                        TmpString = "二字部"
                    Case 3
                        TmpString = "三字部"
                    Case 4
                        TmpString = "四字部"
                    Case 5
                        TmpString = "五字部"
                    Case 6
                        TmpString = "六字部"
                    Case 7
                        TmpString = "七字部"
                    Case 8
                        TmpString = "八字部"
                    Case 9
                        TmpString = "九字部"
                    Case 10
                        TmpString = "多字部"
                End Select
            Case 5
                Select Case TmpNdxIdx
                    Case 1
                        TmpString = "あ"
                    Case 2
                        TmpString = "い"
                    Case 3
                        TmpString = "う"
                    Case 4
                        TmpString = "え"
                    Case 5
                        TmpString = "お"
                    Case 6
                        TmpString = "か"
                    Case 7
                        TmpString = "き"
                    Case 8
                        TmpString = "く"
                    Case 9
                        TmpString = "け"
                    Case 10
                        TmpString = "こ"
                    Case 11
                        TmpString = "さ"
                    Case 12
                        TmpString = "し"
                    Case 13
                        TmpString = "す"
                    Case 14
                        TmpString = "せ"
                    Case 15
                        TmpString = "そ"
                    Case 16
                        TmpString = "た"
                    Case 17
                        TmpString = "ち"
                    Case 18
                        TmpString = "つ"
                    Case 19
                        TmpString = "て"
                    Case 20
                        TmpString = "と"
                    Case 21
                        TmpString = "な"
                    Case 22
                        TmpString = "に"
                    Case 23
                        TmpString = "ぬ"
                    Case 24
                        TmpString = "ね"
                    Case 25
                        TmpString = "の"
                    Case 26
                        TmpString = "は"
                    Case 27
                        TmpString = "ひ"
                    Case 28
                        TmpString = "ふ"
                    Case 29
                        TmpString = "へ"
                    Case 30
                        TmpString = "ほ"
                    Case 31
                        TmpString = "ま"
                    Case 32
                        TmpString = "み"
                    Case 33
                        TmpString = "む"
                    Case 34
                        TmpString = "め"
                    Case 35
                        TmpString = "も"
                    Case 36
                        TmpString = "や"
                    ' IDs 37 and 39 have no case and give an empty string, as does 47 further on.
                    Case 38
                        TmpString = "ゆ"
                    Case 40
                        TmpString = "よ"
                    Case 41
                        TmpString = "ら"
                    Case 42
                        TmpString = "り"
                    Case 43
                        TmpString = "る"
                    Case 44
                        TmpString = "れ"
                    Case 45
                        TmpString = "ろ"
                    Case 46
                        TmpString = "わ"
                    Case 48
                        TmpString = "ゐ"
                    Case 49
                        TmpString = "ゑ"
                    Case 50
                        TmpString = "を"
                    Case 51
                        TmpString = "ん"
                End Select
            Case 6, 9, 10, 11, 12, 13
                Select Case TmpNdxIdx
                    Case 1
                        TmpString = "A"
                    Case 2
                        TmpString = "B"
                    Case 3
                        TmpString = "C"
                    Case 4
                        TmpString = "D"
                    Case 5
                        TmpString = "E"
                    Case 6
                        TmpString = "F"
                    Case 7
                        TmpString = "G"
                    Case 8
                        TmpString = "H"
                    Case 9
                        TmpString = "I"
                    Case 10
                        TmpString = "J"
                    Case 11
                        TmpString = "K"
                    Case 12
                        TmpString = "L"
                    Case 13
                        TmpString = "M"
                    Case 14
                        TmpString = "N"
                    Case 15
                        TmpString = "O"
                    Case 16
                        TmpString = "P"
                    Case 17
                        TmpString = "Q"
                    Case 18
                        TmpString = "R"
                    Case 19
                        TmpString = "S"
                    Case 20
                        TmpString = "T"
                    Case 21
                        TmpString = "U"
                    Case 22
                        TmpString = "V"
                    Case 23
                        TmpString = "W"
                    Case 24
                        TmpString = "X"
                    Case 25
                        TmpString = "Y"
                    Case 26
                        TmpString = "Z"
                End Select
            Case 81 '舞曲
                Select Case TmpNdxIdx
                    Case 1
                        TmpString = "搖頭"
                    Case 2
                        TmpString = "電音"
                End Select
            Case 82
                Select Case TmpNdxIdx
                    Case 1
                        TmpString = "音效"
                    Case 2
                        TmpString = "社團"
                End Select

        End Select
        Return TmpString
    End Function
    ''' <summary>
    ''' Builds a comma list from the type bits, highest first: 128 SVC, 64 MP4, 32 MIDI, 16 MP3, 8
    ''' MPG, 4 DVD, 2 CDG, 1 CD. Every label but CD carries a trailing comma, so 40 gives
    ''' 'MIDI,MPG,', 41 gives 'MIDI,MPG,CD' and 0 gives an empty string; bits above 128 are ignored.
    ''' </summary>
    Public Function UdbSongTypeToPrintStr(ByVal TmpSongType As Integer, Optional ByVal TmpIsHaveDrop As Boolean = False) As String
        Dim TmpString As String = ""
        If (TmpSongType And 128) = 128 Then '1000 0000
            TmpString = TmpString & "SVC,"
        End If
        If (TmpSongType And 64) = 64 Then '0100 0000
            TmpString = TmpString & "MP4,"
        End If
        If (TmpSongType And 32) = 32 Then '0010 0000
            TmpString = TmpString & "MIDI,"
        End If
        If (TmpSongType And 16) = 16 Then '0001 0000
            TmpString = TmpString & "MP3,"
        End If
        If (TmpSongType And 8) = 8 Then ' 0000 1000
            TmpString = TmpString & "MPG,"
        End If
        If (TmpSongType And 4) = 4 Then ' 0000 0100
            TmpString = TmpString & "DVD,"
        End If
        If (TmpSongType And 2) = 2 Then ' 0000 0010
            TmpString = TmpString & "CDG,"
        End If
        If (TmpSongType And 1) = 1 Then ' 0000 0001
            TmpString = TmpString & "CD"
        End If
        Return TmpString
    End Function

    ''' <summary>
    ''' Maps a file extension in any letter case to its type label, each label accepting two
    ''' spellings: 'm3x' and 'MP3' give 'MP3', 'UBT' and 'UBX' give 'MIDI'. Unknown extensions give
    ''' an empty string, and with TmpIsHaveDrop a found label is prefixed with a dot, so 'm3x' gives
    ''' '.MP3'.
    ''' </summary>
    Public Function SonglistFileTypeToPrintStr(ByVal TmpFileType As String, Optional ByVal TmpIsHaveDrop As Boolean = False) As String
        Dim TmpFileTypeUpper As String
        SonglistFileTypeToPrintStr = ""
        TmpFileTypeUpper = TmpFileType.ToUpper
        If TmpFileTypeUpper = "MP3" OrElse TmpFileTypeUpper = "M3X" Then
            SonglistFileTypeToPrintStr = "MP3"
        ElseIf TmpFileTypeUpper = "DVD" OrElse TmpFileTypeUpper = "DVX" Then
            SonglistFileTypeToPrintStr = "DVD"
        ElseIf TmpFileTypeUpper = "UBT" OrElse TmpFileTypeUpper = "UBX" Then
            SonglistFileTypeToPrintStr = "MIDI"
        ElseIf TmpFileTypeUpper = "CDG" OrElse TmpFileTypeUpper = "CGX" Then
            SonglistFileTypeToPrintStr = "CDG"
        ElseIf TmpFileTypeUpper = "MPG" OrElse TmpFileTypeUpper = "MGX" Then
            SonglistFileTypeToPrintStr = "MPG"
        ElseIf TmpFileTypeUpper = "MP4" OrElse TmpFileTypeUpper = "M4X" Then
            SonglistFileTypeToPrintStr = "MP4"
        ElseIf TmpFileTypeUpper = "CD" OrElse TmpFileTypeUpper = "CDX" Then
            SonglistFileTypeToPrintStr = "CD"
        ElseIf TmpFileTypeUpper = "SVC" OrElse TmpFileTypeUpper = "SVX" Then
            SonglistFileTypeToPrintStr = "SVC"
        End If
        ' The empty Then branch leaves an unknown result, or any result without TmpIsHaveDrop,
        ' unchanged; only a found label with TmpIsHaveDrop gets the dot.
        If SonglistFileTypeToPrintStr = "" OrElse TmpIsHaveDrop = False Then
        Else
            SonglistFileTypeToPrintStr = "." & SonglistFileTypeToPrintStr
        End If
    End Function

End Class
