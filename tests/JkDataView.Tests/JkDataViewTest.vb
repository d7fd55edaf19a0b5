Imports Mono.Data.Sqlite

''' <summary>
''' The list control's jobs, driven as PrileZa drives it: columns by ColumnAdd, whole columns by
''' ColumnAllItemS, then the control's own filter, sort, find, select and remove.
''' </summary>
Public Class JkDataViewTest

    ''' <summary>
    ''' Builds a view with column 0 "Number" and column 1 "Name", one row per array entry. ColumnAdd
    ''' must come first so that the indices 0 and 1 given to ColumnAllItemS refer to these two
    ''' columns. The tests always pass arrays of equal length.
    ''' </summary>
    Private Shared Function MakeView(ByVal Numbers As String(), ByVal Names As String()) As JkDataView
        Dim View As New JkDataView
        View.ColumnAdd("Number", TypeCode.String, "", Nothing)
        View.ColumnAdd("Name", TypeCode.String, "", Nothing)
        View.ColumnAllItemS(0) = Numbers
        View.ColumnAllItemS(1) = Names
        ' The list keeps a selection once its window exists, as it does on the main form.
        View.CreateControl()
        Return View
    End Function

    ''' <summary>
    ''' Joins the texts the list now displays in one column, so a filtered or sorted result compares
    ''' as a single string. RowCount counts the shown rows, not the source rows. An empty cell gives
    ''' an empty piece: rows "" and "x" read ",x".
    ''' </summary>
    Private Shared Function Shown(ByVal View As JkDataView, Optional ByVal Column As Integer = 1) As String
        Dim Texts As New List(Of String)
        For I As Integer = 0 To View.RowCount - 1
            Texts.Add(View.ListView1.Items(I).SubItems(Column).Text)
        Next
        Return String.Join(",", Texts)
    End Function

    <Fact>
    Public Sub FilledColumnsShowInTheListAndReadBack()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "c"})
        Assert.Equal(3, View.RowAllCount)
        Assert.Equal(New String() {"Number", "Name"}, View.ColumnNames)
        Assert.Equal("a,b,c", Shown(View))
        ' With no filter, shown row 1 is source row 1, so the write is visible both in the source
        ' and in the list item.
        View.Item(1, 1) = "B"
        Assert.Equal("B", View.SourceItem(1, 1))
        Assert.Equal("B", View.ListView1.Items(1).SubItems(1).Text)
        ' Replacing a whole column of the same rows changes what the list shows.
        View.ColumnAllItemS(1) = New String() {"x", "y", "z"}
        Assert.Equal("x,y,z", Shown(View))
    End Sub

    ''' <summary>
    ''' The expected rows show the pattern rules. Commas separate alternatives, and matching ignores
    ''' case ("CD" keeps "cd"). A * matches any run, including none ("ab*" keeps "ab"). Each ?
    ''' matches exactly one character ("???" keeps "abc" and "xab"). "4-12" keeps "12" and "5" but
    ''' not "Hey Jude". "*ab,*e" keeps the names ending in ab, and "Hey Jude" for its final e.
    ''' </summary>
    <Theory>
    <InlineData("ab,CD", "ab,cd")>
    <InlineData("*", "ab,abc,cd,xab,12,5,Hey Jude")>
    <InlineData("ab*", "ab,abc")>
    <InlineData("*ab,*e", "ab,xab,Hey Jude")>
    <InlineData("*b*", "ab,abc,xab")>
    <InlineData("???", "abc,xab")>
    <InlineData("4-12", "12,5")>
    Public Sub FilterTermsFollowTheirPatternRules(ByVal Terms As String, ByVal Expected As String)
        Dim View As JkDataView = MakeView({"1", "2", "3", "4", "5", "6", "7"}, {"ab", "abc", "cd", "xab", "12", "5", "Hey Jude"})
        ' FilterColumnIndex and FilterStr only store the column and terms. FilterAll then applies
        ' them to every source row.
        View.FilterColumnIndex = 1
        View.FilterStr = Terms
        View.FilterAll()
        Assert.Equal(Expected, Shown(View))
    End Sub

    <Fact>
    Public Sub SubFilterNarrowsTheShownRowsAndShowAllClears()
        Dim View As JkDataView = MakeView({"10", "11", "202"}, {"ab", "cd", "ab"})
        View.FilterColumnIndex = 1
        View.FilterStr = "ab"
        View.FilterAll()
        ' The sub filter works only on the rows the main filter left, which are 10 and 202. "*2"
        ' on column 0 keeps only 202. ShowAllItem then clears both filters, so all three rows
        ' return.
        View.SubFilterColumnIndex = 0
        View.SubFilterStr = "*2"
        View.FilterSub()
        Assert.Equal("202", Shown(View, 0))
        View.ShowAllItem()
        Assert.Equal(3, View.RowCount)
    End Sub

    <Fact>
    Public Sub AFilterOfFewerRowsScrolledDownShowsItsFirstRowAtTheTop()
        ' Sixty rows, named "few" for 0 to 9 and "many" for 10 to 59. The shown host form gives
        ' the list a window that can hold a scroll position.
        Dim Numbers As String() = Enumerable.Range(0, 60).Select(Function(I) CStr(I)).ToArray
        Dim View As JkDataView = MakeView(Numbers, Numbers.Select(Function(N) If(N.Length = 1, "few", "many")).ToArray)
        Dim Host As New Form
        Host.Controls.Add(View)
        Host.Show()
        View.TopIndex = 30
        ' The list is scrolled to row 30, but the filter leaves only ten rows. TopIndex is
        ' expected to fall back to 0.
        View.Filter(1, "few", False)
        Assert.Equal(0, View.TopIndex)
        Host.Dispose()
    End Sub

    <Fact>
    Public Sub SortOrdersTheShownRows()
        Dim View As JkDataView = MakeView({"3", "1", "2"}, {"c", "a", "b"})
        Assert.Equal("TW_STROKE", View.SortStr)
        ' The third argument gives a second sort column, and -1 gives none.
        View.Sort(1, SortOrder.Ascending, -1)
        Assert.Equal("a,b,c", Shown(View))
        View.Sort(1, SortOrder.Descending, -1)
        Assert.Equal("c,b,a", Shown(View))
        ' A text column first, then a number column.
        View.ColumnAllItemS(1) = New String() {"b", "a", "b"}
        View.ColumnAdd("Count", TypeCode.Int32, "", Nothing)
        View.ColumnAllItemS(2) = New Object() {2, 5, 1}
        View.Sort(1, SortOrder.Ascending, 2)
        Assert.Equal("5,1,2", Shown(View, 2))
    End Sub

    <Fact>
    Public Sub RenamedAndHiddenColumnsKeepThatWhenTheHeadersAreRebuilt()
        Dim View As JkDataView = MakeView({"1"}, {"a"})
        ' After the rename, ColumnIndex finds the new name, and the old name gives -1.
        View.ColumnName(1) = "Title"
        Assert.Equal(1, View.ColumnIndex("Title"))
        Assert.Equal(-1, View.ColumnIndex("Name"))
        View.ColumnIsHide(1) = True
        ' ColumnAdd rebuilds the headers. Column 1 is still expected to be hidden, shown with
        ' width 0.
        View.ColumnAdd("Singer", TypeCode.String, "", Nothing)
        Assert.Equal(0, View.ListView1.Columns(1).Width)
    End Sub

    <Fact>
    Public Sub FindAllItemReturnsTheSourceRowFromTheStart()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "a"})
        ' The third argument is the source row where the search starts. Starting at 1 skips row 0
        ' and finds row 2, and no match gives -1.
        Assert.Equal(0, View.FindAllItem(1, "a", 0))
        Assert.Equal(2, View.FindAllItem(1, "a", 1))
        Assert.Equal(-1, View.FindAllItem(1, "q", 0))
    End Sub

    <Fact>
    Public Sub SelectAllClearAndReverse()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "c"})
        View.SelectedAll()
        Assert.Equal(3, View.SelectedCount)
        View.SelectedClear()
        Assert.Equal(0, View.SelectedCount)
        ' Row 1 is selected, so reversing the selection leaves rows 0 and 2.
        View.Selected(1)
        View.SelectedReverse(True)
        Assert.Equal(New Integer() {0, 2}, View.SelectIndices)
    End Sub

    <Fact>
    Public Sub RemoveSelectedRowsThenAll()
        Dim View As JkDataView = MakeView({"1", "2", "3", "4"}, {"a", "b", "c", "d"})
        View.Selected(1)
        View.Selected(3)
        ' Rows b and d are removed from the source, not only from the list, so RowAllCount drops
        ' to 2. RemoveAllItem then removes the rows but keeps both columns.
        View.RemoveSelect()
        Assert.Equal("a,c", Shown(View))
        Assert.Equal(2, View.RowAllCount)
        View.RemoveAllItem()
        Assert.Equal(0, View.RowAllCount)
        Assert.Equal(2, View.ColumnCount)
    End Sub

    <Fact>
    Public Sub RemoveSelectThreadRemovesTheSelectedRows()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "c"})
        View.Selected(1)
        ' The removal finishes on its own, so the test polls every 50 ms, for up to 5 s, until the
        ' row count leaves 3.
        View.RemoveSelectThread()
        Dim Waited As Integer = 0
        While View.RowAllCount = 3 AndAlso Waited < 5000
            Threading.Thread.Sleep(50)
            Waited += 50
        End While
        Assert.Equal(2, View.RowAllCount)
    End Sub

    <Fact>
    Public Sub RemoveAtInAllRemovesAHiddenLastRow()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "c"})
        View.FilterColumnIndex = 1
        View.FilterStr = "a"
        View.FilterAll()
        ' RemoveAtInAll takes a source index. Index 2 is the hidden "c" row, and the shown "a" row
        ' stays.
        View.RemoveAtInAll(2)
        Assert.Equal(2, View.RowAllCount)
        Assert.Equal("a", Shown(View))
    End Sub

    <Fact>
    Public Sub RemoveAtInAllOfAHiddenRowKeepsTheShownRows()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "c"})
        View.Filter(1, "c", False)
        ' Only "c" (source row 2) is shown. Removing source row 1 moves "c" to source row 1, yet
        ' Item(0, 1) still reads it, because Item is indexed by shown row.
        View.RemoveAtInAll(1)
        Assert.Equal("c", Shown(View))
        Assert.Equal("c", View.Item(0, 1))
    End Sub

    <Fact>
    Public Sub ItemRemoveLastReturnsTheLastRemainingIndex()
        Dim View As JkDataView = MakeView({"1", "2", "3", "4", "5"}, {"a", "b", "c", "d", "e"})
        ' Five rows become four, and the returned 3 is the index of the new last row.
        Assert.Equal(3, View.ItemRemoveLast(1))
        Assert.Equal("a,b,c,d", Shown(View))
    End Sub

    <Fact>
    Public Sub MemoryRestoresTheRememberedView()
        Dim View As JkDataView = MakeView({"1", "2", "3"}, {"a", "b", "a"})
        View.FilterColumnIndex = 1
        View.FilterStr = "a"
        View.FilterAll()
        ' The view remembers the shown rows 0 and 2. ShowAllItem shows all three, and
        ' ShowItemReturnMemory brings back only the remembered two.
        View.ShowItemMemory()
        View.ShowAllItem()
        Assert.Equal(3, View.RowCount)
        View.ShowItemReturnMemory()
        Assert.Equal("a,a", Shown(View))
    End Sub

    <Fact>
    Public Sub HideAndShowDuplicates()
        Dim View As JkDataView = MakeView({"1", "2", "3", "4"}, {"a", "b", "a", "c"})
        ' "a" appears at rows 0 and 2, so ShowDuplicate shows numbers 1 and 3. HideDuplicate keeps
        ' only the first "a", giving a,b,c.
        View.ShowDuplicate(1)
        Assert.Equal("1,3", Shown(View, 0))
        View.ShowAllItem()
        View.HideDuplicate(1)
        Assert.Equal("a,b,c", Shown(View))
    End Sub

    <Fact>
    Public Sub ListSaveThenListLoadGivesTheRowsBack()
        ' GetTempFileName creates the file that ListSave then writes.
        Dim Path As String = IO.Path.GetTempFileName
        Dim Saved As JkDataView = MakeView({"1", "2"}, {"a", "b"})
        ' A filter on the view does not limit what is saved.
        Saved.Filter(1, "b", False)
        Saved.ListSave(Path)
        ' The empty view has the same two columns, so the loaded cells line up under Number and
        ' Name.
        Dim View As JkDataView = MakeView({}, {})
        View.ListLoad(Path)
        IO.File.Delete(Path)
        Assert.Equal("1,2", Shown(View, 0))
        Assert.Equal("a,b", Shown(View))
    End Sub

    <Fact>
    Public Sub LoadMdbReadsTheTableThroughOleDb()
        ' The file is written as a SQLite database under an .mdb name. SetSqlSource and
        ' SetSqlTable point the view at it.
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".mdb")
        Using Connection As New SqliteConnection("Data Source=" & Path)
            Connection.Open()
            ' ID becomes column 0. The second row's SongName is NULL and is expected to show as an
            ' empty cell, so the column reads "x,".
            Using Command As New SqliteCommand("CREATE TABLE Song (ID INTEGER PRIMARY KEY AUTOINCREMENT, Number TEXT, SongName TEXT); INSERT INTO Song (Number, SongName) VALUES ('7', 'x'), ('8', NULL)", Connection)
                Command.ExecuteNonQuery()
            End Using
        End Using
        Dim View As New JkDataView
        Dim Host As New Form
        Host.Controls.Add(View)
        Host.Show()
        View.SetSqlSource = Path
        View.SetSqlTable = "Song"
        View.LoadMdb()
        IO.File.Delete(Path)
        Assert.Equal(New String() {"ID", "Number", "SongName"}, View.ColumnNames)
        Assert.Equal("7,8", Shown(View, 1))
        Assert.Equal("x,", Shown(View, 2))
        ' A database NULL sorts as an empty text.
        View.Sort(2, SortOrder.Descending, -1)
        Assert.Equal("x,", Shown(View, 2))
        View.Sort(2, SortOrder.Ascending, -1)
        Assert.Equal(",x", Shown(View, 2))
        ' A database null written back shows as an empty cell.
        View.Item(1, 2) = DBNull.Value
        Assert.Equal(",", Shown(View, 2))
        Host.Dispose()
    End Sub

    <Fact>
    Public Sub LoadMdbOfADistinctCommandKeepsOnlyItsRows()
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".mdb")
        Using Connection As New SqliteConnection("Data Source=" & Path)
            Connection.Open()
            Using Command As New SqliteCommand("CREATE TABLE Song (Number TEXT); INSERT INTO Song (Number) VALUES ('7'), ('7'), ('8')", Connection)
                Command.ExecuteNonQuery()
            End Using
        End Using
        Dim View As New JkDataView
        View.SetSqlSource = Path
        ' A command text takes the place of the table. DISTINCT merges the two '7' rows, leaving
        ' two rows.
        View.SetSqlCmdText = "SELECT DISTINCT Number FROM Song"
        View.LoadMdb()
        IO.File.Delete(Path)
        Assert.Equal(2, View.RowAllCount)
        Assert.Equal("8", View.SourceItem(1, 0))
    End Sub
End Class
