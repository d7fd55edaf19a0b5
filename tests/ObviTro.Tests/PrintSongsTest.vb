''' <summary>
''' The print tool shows and pages the songs PrileZa's Setup > Print leaves in Print.mdb, the
''' database the build puts beside the tool.
''' </summary>
Public Class PrintSongsTest
    Implements IDisposable

    ''' <summary>
    ''' Print.mdb is the file beside the assembly that holds FormStyleEdit. Each test writes songs
    ''' into it, and Dispose empties Song afterwards.
    ''' </summary>
    Private ReadOnly MdbPath As String = Path.Combine(Path.GetDirectoryName(GetType(FormStyleEdit).Assembly.Location), "Print.mdb")
    Private Form As FormStyleEdit

    ''' <summary>
    ''' Runs one statement on a connection of its own. Each value fills the next ? placeholder, in
    ''' order.
    ''' </summary>
    Private Sub Sql(ByVal Text As String, ByVal ParamArray Values() As Object)
        Using Db As New SqliteConnection("Data Source=" & MdbPath)
            Db.Open()
            Using Cmd As New SqliteCommand(Text, Db)
                For Each Value As Object In Values
                    Cmd.Parameters.Add(New SqliteParameter With {.Value = Value})
                Next
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Shows the form and pumps messages once so its loading runs. It then reads the non-public
    ''' ViewPrint property through reflection.
    ''' </summary>
    Private Function OpenEditor() As ClassPrint
        Form = New FormStyleEdit
        Form.Show()
        Application.DoEvents()
        Return CType(GetType(FormStyleEdit).GetProperty("ViewPrint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form, Nothing), ClassPrint)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        ' Emptying Song matters because EmptySongTableKeepsTheSampleSongs needs an empty table.
        Sql("delete from Song")
    End Sub

    <Fact>
    Public Sub EditorLoadsTheSongTableAndPagesIt()
        ' Songs 1 to 30 go under "二字部" and songs 31 to 45 under "三字部".
        For I As Integer = 1 To 45
            Sql("INSERT INTO Song (Number, SongName, Singer, Lang, LangSort, Ndx, NdxSort, FileType, PinyinQuick, PinyinTwQuick, Suit, Lyric) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                I.ToString("00000"), "Song " & I, "Singer " & I, "國語", 1, If(I <= 30, "二字部", "三字部"), If(I <= 30, 2, 3), "DVD", "SS", "ㄙ", "", "")
        Next
        Dim View As ClassPrint = OpenEditor()
        Assert.Equal(45, View.SongData.Count)
        Assert.Equal("Song 1", View.SongData.IndexToSongTableDataType(0).SongNameValue)
        Assert.Equal("三字部", View.SongData.IndexToSongTableDataType(44).NdxValue)

        ' A song list on the page: 2 x 20 lines, each index opens with its heading line.
        Dim Table As New ClassPrintSongTable With {.Cols = 2, .Rows = 20}
        View.ControlsAdd(Table)
        View.GetPageInfo()
        Assert.Equal(2, View.PageCount)
        Assert.Equal("二字部", View.PageInfo(0).Data(0).SongNameValue)
        Assert.Equal(ClassPrintSongTableDataEnum.Classify, View.PageInfo(0).Data(0).DateTypeValue)
        Assert.Equal("Song 1", View.PageInfo(0).Data(1).SongNameValue)
        Assert.Equal("Song 30", View.PageInfo(0).Data(30).SongNameValue)
        Assert.Equal("三字部", View.PageInfo(0).Data(31).SongNameValue)
        Assert.Equal("Song 38", View.PageInfo(0).Data(39).SongNameValue)
        Assert.Equal("Song 39", View.PageInfo(1).Data(0).SongNameValue)

        ' A 1 x 1 list: each heading and each song fills a page of its own, and no blank page follows.
        CType(View.Controls(0), ClassPrintSongTable).Rows = 1
        CType(View.Controls(0), ClassPrintSongTable).Cols = 1
        View.GetPageInfo()
        ' At one line per page, the 47 lines fill 47 pages, and page 46 holds song 45.
        Assert.Equal(47, View.PageCount)
        Assert.Equal("Song 45", View.PageInfo(46).Data(0).SongNameValue)
    End Sub

    <Fact>
    Public Sub EmptySongTableKeepsTheSampleSongs()
        Dim View As ClassPrint = OpenEditor()
        ' With Song empty, the editor keeps 48 sample songs.
        Assert.Equal(48, View.SongData.Count)
    End Sub
End Class
