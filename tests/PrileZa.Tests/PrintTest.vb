''' <summary>
''' Setup > Print: each of the four song books fills the print tool's Song table (PrintTools\Print.mdb,
''' made here from the tool's Print.sql as the build makes it) with the grid's songs, then runs
''' PrintTools\EVMETOR Print.exe and waits for it. In the tool's place stands a short script that
''' notes its arguments and ends a second later, so no editor opens; the tool's side is tested in
''' ObviTro.Tests.
''' </summary>
Public Class PrintTest

    <Theory>
    <InlineData(0, "國語", 1, "兩字部", 2, "愛情", "鄧麗君")>
    <InlineData(1, "国语", 1, "两字部", 2, "爱情", "邓丽君")>
    <InlineData(2, "懷舊金曲", 3, "對唱", 4, "愛情", "鄧麗君")>
    <InlineData(3, "怀旧金曲", 3, "对唱", 4, "爱情", "邓丽君")>
    Public Sub EachSongBookFillsTheSongTableAndWaitsForTheTool(ByVal Item As Integer, ByVal Lang As String, ByVal LangSort As Integer, ByVal Ndx As String, ByVal NdxSort As Integer, ByVal SongName As String, ByVal Singer As String)
        Dim TmpMain As Form1Main = Program.Main
        Dim Dir As String = Path.Combine(App.Path, "PrintTools")
        Dim Tool As String = Path.Combine(Dir, "EVMETOR Print.exe")
        ' One database for all four runs, so each later run starts its IDs at 1 again.
        If Not File.Exists(Path.Combine(Dir, "Print.mdb")) Then
            Using Db As New SqliteConnection("Data Source=" & Path.Combine(Dir, "Print.mdb")), Cmd As New SqliteCommand(File.ReadAllText(Path.Combine(Dir, "Print.sql")), Db)
                Db.Open()
                Cmd.ExecuteNonQuery()
            End Using
        End If
        File.WriteAllText(Tool, "#!/bin/sh" & vbLf & "echo ""$@"" > ""$0.args""; sleep 1; echo waited >> ""$0.args""" & vbLf)
        Process.Start("chmod", "+x """ & Tool & """").WaitForExit()
        File.Delete(Tool & ".args")

        ' Two songs in the grid, column by column as the song list loader fills it.
        With TmpMain.JkDataView1
            .RemoveAllItem()
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number) = New String() {"00001", "00002"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Lang) = New Int16() {1, 1}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.LangStr) = New String() {"國語", "國語"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Ndx) = New Int16() {2, 2}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.NdxStr) = New String() {"兩字部", "兩字部"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Name) = New String() {"愛情", "月亮"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PinYin) = New String() {"ㄞㄑ", "ㄩㄌ"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer) = New String() {"鄧麗君", "鄧麗君"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FileTypeIdStr) = New String() {"DVD", "MP3"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Groups) = New Byte() {3, 3}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.GroupsStr) = New String() {"懷舊金曲", "懷舊金曲"}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Party) = New Byte() {4, 4}
            .ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PartyStr) = New String() {"對唱", "對唱"}
        End With

        ' Nothing is selected, so the book takes every song.
        Dim Items() As ToolStripMenuItem = {TmpMain.MenuItemPrintSongPaperLang, TmpMain.MenuItemPrintSongPaperLangCN, TmpMain.MenuItemPrintSongPaperGroup, TmpMain.MenuItemPrintSongPaperGroupCN}
        Items(Item).PerformClick()

        Assert.Equal("/lang=EN-English /nokey" & vbLf & "waited" & vbLf, File.ReadAllText(Tool & ".args"))
        Dim Rows As New List(Of String)
        Using Db As New SqliteConnection("Data Source=" & Path.Combine(Dir, "Print.mdb")), Cmd As New SqliteCommand("SELECT ID, Number, Lang, LangSort, Ndx, NdxSort, SongName, Singer, FileType, Pinyin, PinyinQuick, PinyinTw, PinyinTwQuick, PinyinNdx, PinyinTwNdx FROM Song ORDER BY ID", Db)
            Db.Open()
            Using Reader As SqliteDataReader = Cmd.ExecuteReader
                While Reader.Read
                    Rows.Add(String.Join("|", Enumerable.Range(0, Reader.FieldCount).Select(Function(I) Reader(I).ToString)))
                End While
            End Using
        End Using
        ' The pinyin comes from the traditional names in every book.
        Dim Song As String = Lang & "|" & LangSort & "|" & Ndx & "|" & NdxSort & "|"
        Assert.Equal({"1|00001|" & Song & SongName & "|" & Singer & "|DVD|AiQing|AQ|ㄞㄑ|ㄞㄑ|A|ㄞ",
                      "2|00002|" & Song & "月亮" & "|" & Singer & "|MP3|YueLiang|YL|ㄩㄌ|ㄩㄌ|Y|ㄩ"}, Rows.ToArray)
    End Sub
End Class
