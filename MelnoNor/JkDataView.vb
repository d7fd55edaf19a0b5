' Presents table data in a WinForms ListView running in virtual mode, with the rows and columns
' held in the ClassMdbViewData stored in DataItem. DataItem keeps the source data column by
' column, a ShowItemID array that maps each displayed row to a source row, and one cached
' ListViewItem per source row, which RetrieveVirtualItem hands to the list. Most changing methods
' run in the same order: clear the selection, set VirtualListSize to 0, change DataItem, then size
' the list to the new ShowItemCount and refresh it through ReShowView. Cell accessors come in two
' forms, one by displayed row and one by source row, and each can be addressed by column index or
' by column name without regard to case. Values written through them are converted to the column's
' TypeCode.
Imports System.Threading
Public Class JkDataView

    ''' <summary>
    ''' When False, ReShowView resizes the list without calling Refresh, and the index-based cell
    ''' setter skips RedrawItems. ListLoad turns it off while it replaces every column and turns it
    ''' back on before its single rebuild.
    ''' </summary>
    Public IsAutoReShowItem As Boolean = True
    ''' <summary>
    ''' Holds -1 when no tooltip is shown. SetToolTipColumnIndex only stores indices that fall
    ''' inside the current column range.
    ''' </summary>
    Private _ToolTipColumnIndex As Integer = -1 '暫存 滑鼠停駐時，顯示對應Column數值為浮動文字 Column欄位索引
    ''' <summary>
    ''' ListView1_ColumnClick reads this flag only to decide whether to sort. The ColumnClick event
    ''' is raised either way.
    ''' </summary>
    Private _IsClickColumnSort As Boolean = True '取得或設定 在點擊標題欄時是否進行資料排序。

    ''' <summary>
    ''' Copies the flags, the data and the selected index into either TmpOldData or a new control
    ''' and returns that object. When TmpOldData is passed, it is filled in place and returned, so
    ''' the argument and the result are the same instance.
    ''' </summary>
    Public Function Clone(Optional ByRef TmpOldData As JkDataView = Nothing) As JkDataView

        Dim NewData As New JkDataView
        If Not IsNothing(TmpOldData) Then
            NewData = TmpOldData
        End If
        NewData.IsAutoReShowItem = IsAutoReShowItem
        NewData._ToolTipColumnIndex = _ToolTipColumnIndex
        NewData._IsClickColumnSort = _IsClickColumnSort
        ' DataItem.Clone receives the target's current DataItem, and its result replaces that
        ' DataItem.
        NewData.DataItem = Me.DataItem.Clone(NewData.DataItem)
        ' The field is written directly rather than through SelectIndex, so the copy raises no
        ' OnSelectChange event.
        NewData._SelectIndex = Me._SelectIndex
        Return NewData
    End Function
    Private _IsListViewUpData As Boolean = False
    ''' <summary>
    ''' Besides storing the flag, each set calls BeginUpdate or EndUpdate on the list, so True and
    ''' False are used in pairs. While the flag is True, the selection handlers stop rebuilding
    ''' SelectIndices row by row, and the caller rebuilds the snapshot once at the end.
    ''' </summary>
    Public Property IsListViewUpData() As Boolean
        Get
            Return _IsListViewUpData
        End Get
        Set(ByVal value As Boolean)
            _IsListViewUpData = value
            If _IsListViewUpData Then
                ListView1.BeginUpdate()
            Else
                ListView1.EndUpdate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds all table data. It is declared WithEvents so that its count-change events reach the
    ''' handlers below. ColumnRemoveAll replaces the instance, and assigning a WithEvents field
    ''' moves those handlers to the new object.
    ''' </summary>
    Public WithEvents DataItem As New ClassMdbViewData
    ''' <summary>
    ''' Index into the displayed rows, or -1 for none. It follows the row last clicked or set,
    ''' whereas the full multi-selection is kept in SelectIndices.
    ''' </summary>
    Private _SelectIndex As Integer = -1

    '取得或設定目前項目中選定項目的索引
    Public Property SelectIndex() As Integer
        Get
            Return _SelectIndex
        End Get
        Set(ByVal value As Integer)
            ' Both branches store the value and raise OnSelectChange, so listeners hear every
            ' assignment. That includes repeats of the same index and each reset to -1 made by the
            ' refresh and filter methods.
            If value <> _SelectIndex Then
                _SelectIndex = value
                Dim e As New System.EventArgs
                RaiseEvent OnSelectChange(Me, _SelectIndex)
            Else
                _SelectIndex = value
                RaiseEvent OnSelectChange(Me, _SelectIndex)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Snapshot of the display indices selected in the list. The selection handlers and
    ''' GetAllSelectIndices keep it current, and it is an empty array when nothing is selected.
    ''' </summary>
    Public SelectIndices() As Integer = {}
    ''' <summary>
    ''' Replaces SelectIndices with a new array filled from ListView1.SelectedIndices, in the order
    ''' the list enumerates them, and returns that same array. With no selection it returns a fresh
    ''' empty array. Example: rows 5 and 2 selected give {2, 5} when the list enumerates in
    ''' ascending order.
    ''' </summary>
    Private Function GetAllSelectIndices() As Integer()

        SelectIndices = New Integer() {}
        If ListView1.SelectedIndices.Count - 1 >= 0 Then
            Dim s, i As Integer
            s = -1
            ReDim SelectIndices(ListView1.SelectedIndices.Count - 1)
            s = -1
            For Each i In ListView1.SelectedIndices
                s += 1
                SelectIndices(s) = i
            Next
        End If
        Return SelectIndices
    End Function
    ''' <summary>
    ''' Reads the list's live selection, which can differ from SelectIndices while an
    ''' IsListViewUpData block is open.
    ''' </summary>
    Public ReadOnly Property SelectedCount() As Integer

        Get
            Return ListView1.SelectedIndices.Count
        End Get
    End Property
    ''' <summary>
    ''' Adds one row to the selection and leaves other selected rows as they are. An index outside
    ''' 0..Items.Count-1 is ignored.
    ''' </summary>
    Public Sub Selected(ByVal TmpIndex As Integer)

        If TmpIndex >= 0 AndAlso TmpIndex < ListView1.Items.Count Then
            ListView1.Items(TmpIndex).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Backed by DataItem.BeginUpData. Setting True also suspends list painting. Moving from True
    ''' to False resumes painting, refreshes SelectIndices and calls ReShowView, so changes made
    ''' during the batch appear at once. Setting False when no batch is open only clears both flags
    ''' and calls EndUpdate; it does not call ReShowView.
    ''' </summary>
    Public Property BeginUpdate() As Boolean

        Get
            Return DataItem.BeginUpData
        End Get
        Set(ByVal value As Boolean)
            ' The flag must be cleared before ReShowView runs, because ReShowView skips its resize
            ' and refresh while BeginUpdate reads True.
            If DataItem.BeginUpData AndAlso value = False Then
                IsListViewUpData = False
                DataItem.BeginUpData = False
                GetAllSelectIndices()
                ReShowView()
            Else
                DataItem.BeginUpData = value
                IsListViewUpData = DataItem.BeginUpData
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the cached ListViewItem of every source row from the stored data, then resizes and
    ''' refreshes the list. ListLoad calls it after writing whole columns, which leaves the cached
    ''' texts behind.
    ''' </summary>
    Public Sub ReMakeListview()

        DataItem.MakekListViewItems()
        ReShowView()
    End Sub

    Private Sub JkDataView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The list fills the whole control once it has loaded, whatever layout the designer gave
        ' it.
        ListView1.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' SortValue, SortStr, GetSortNames and GetSortValues read and write DataItem unchanged; this
    ''' control adds no logic of its own to them.
    ''' </summary>
    Public Property SortValue() As ClassSortType.TypeEnum
        Get
            Return DataItem.SortValue
        End Get
        Set(ByVal value As ClassSortType.TypeEnum)
            DataItem.SortValue = value
        End Set
    End Property

    Public Property SortStr() As String
        Get
            Return DataItem.SortStr
        End Get
        Set(ByVal value As String)
            DataItem.SortStr = value
        End Set
    End Property
    Public ReadOnly Property GetSortNames() As String()

        Get
            Return DataItem.GetSortNames
        End Get
    End Property
    Public ReadOnly Property GetSortValues() As Integer()

        Get
            Return DataItem.GetSortValues
        End Get
    End Property
    ''' <summary>
    ''' Does nothing while no rows are shown or no columns exist. After DataItem.Sort reorders the
    ''' display mapping, SelectIndex is reset to -1, because the old index would now point at a
    ''' different row. SubSortColumnIndex is passed on as given, with -1 as the default.
    ''' </summary>
    Public Sub Sort(ByVal TmpColumnIndex As Integer, Optional ByVal TmpSort As Windows.Forms.SortOrder = Windows.Forms.SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)

        If DataItem.ShowItemCount > 0 AndAlso DataItem.Column.Count > 0 Then
            DataItem.Sort(TmpColumnIndex, TmpSort, SubSortColumnIndex)

            SelectIndex = -1
            ReShowView()
        End If
    End Sub

    <System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.Description("滑鼠停駐時，顯示的浮動文字對應的Column欄位索引。值為 -1 的話則表示不顯示浮動文字"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetToolTipColumnIndex() As Integer

        Get
            Return _ToolTipColumnIndex
        End Get
        Set(ByVal value As Integer)

            ' A valid column index is stored, and that column's text is copied into the
            ' ToolTipText of every list item. Any value out of range, including any value set
            ' before columns exist, turns tooltips off by storing -1.
            If value >= 0 AndAlso value < DataItem.Column.Count Then
                _ToolTipColumnIndex = value
                If ListView1.Items.Count - 1 >= 0 Then
                    For IndexCount As Integer = 0 To ListView1.Items.Count - 1
                        ' In virtual mode Items(i) is served by RetrieveVirtualItem, so the text
                        ' lands on the cached item of the source row behind display row i.
                        ' IsChangeNull turns null cells into "" or 0 before they become tooltip
                        ' text.
                        ListView1.Items(IndexCount).ToolTipText = Me.Item(IndexCount, value, True, "")
                    Next
                End If
            Else
                _ToolTipColumnIndex = -1
            End If
        End Set
    End Property

    '取得資料表中所選擇的項目所顯示的第一個部分項目
    Public Property TopIndex() As Integer

        Get
            ' Returns -1 for an empty list rather than reading TopItem.
            If ListView1.Items.Count > 0 Then
                Return ListView1.TopItem.Index
            Else
                Return -1
            End If
        End Get
        Set(ByVal value As Integer)
            If value >= 0 AndAlso value < ListView1.Items.Count Then
                ' Scrolling to the last row first and then back to the target makes EnsureVisible
                ' stop with the target at the top of the view, rather than at the bottom edge.
                ' Example: with 100 rows, setting 40 scrolls to 99 and back, so row 40 becomes the
                ' first visible row, provided enough rows follow it to fill the view.
                ListView1.EnsureVisible(ListView1.Items.Count - 1)
                ListView1.EnsureVisible(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised for every header click, before any sorting is done, whether IsClickColumnSort is on
    ''' or off.
    ''' </summary>
    Public Event ColumnClick(ByVal Sender As Object, ByVal ColumnClickIndex As Integer)

    <System.ComponentModel.Description("取得或設定 在點擊標題欄時是否進行資料排序。"), _
    System.ComponentModel.Category("自定-資料排序"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property IsClickColumnSort() As Boolean

        Get
            Return _IsClickColumnSort
        End Get
        Set(ByVal value As Boolean)
            _IsClickColumnSort = value
        End Set
    End Property

    ''' <summary>
    ''' Raised on every SelectIndex assignment, carrying the new display index or -1.
    ''' </summary>
    Public Event OnSelectChange(ByVal Sender As Object, ByVal SelectIndex As Integer)
    ''' <summary>
    ''' Carries the displayed row count, after the virtual list has already been resized to it.
    ''' </summary>
    Public Event OnRowCountChange(ByVal Sender As Object, ByVal NewCount As Integer)
    ''' <summary>
    ''' Keeps the virtual list size in step with the displayed count whenever DataItem reports a
    ''' change, and then forwards that count to listeners.
    ''' </summary>
    Private Sub DataItem_OnShowItemChange(ByVal Sender As Object, ByVal TmpCount As Integer) Handles DataItem.OnShowItemCountChange

        ListView1.VirtualListSize = TmpCount
        ' A list shrunk while scrolled down keeps its old scroll position and shows no row.
        If TmpCount > 0 AndAlso ListView1.TopItem Is Nothing Then TopIndex = 0
        RaiseEvent OnRowCountChange(Me, TmpCount)
    End Sub

    Public Event OnRowAllCountChange(ByVal Sender As Object, ByVal NewAllCount As Integer)
    ''' <summary>
    ''' Forwards DataItem's total source-row count. The list is not resized here, because it only
    ''' holds displayed rows.
    ''' </summary>
    Private Sub DataItem_OnSourceItemCountChange(ByVal Sender As Object, ByVal TmpCount As Integer) Handles DataItem.OnSourceItemCountChange

        RaiseEvent OnRowAllCountChange(Me, TmpCount)
    End Sub
    Public Event OnVScrollChange(ByVal sender As Object, ByVal VscrollIndex As Integer)
    ''' <summary>
    ''' Raised from the CacheVirtualItems handler with the index of the first visible row.
    ''' </summary>
    Public Event OnTopIndexChange(ByVal sender As Object, ByVal TmpTopIndex As Integer)

    ''' <summary>
    ''' Raised after a width change from the list, once the new width has been stored for a visible
    ''' column.
    ''' </summary>
    Public Event OnChangeColumnWidth(ByVal sender As Object, ByVal ColumnIndex As Integer)

    ''' <summary>
    ''' FilterStr only stores the value on DataItem as FilterVar. Filter sets it together with the
    ''' column and then calls FilterAll, which rebuilds the list from it.
    ''' </summary>
    <System.ComponentModel.Category("自定-資料設定"), _
    System.ComponentModel.Description("全部的資料中，過濾後要顯示的包含字串"), _
    System.ComponentModel.DefaultValue(1)> _
    Public Property FilterStr() As Object
        Get
            Return DataItem.FilterVar
        End Get
        Set(ByVal value As Object)

            DataItem.FilterVar = value
        End Set
    End Property
    <System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.Description("顯示的資料中，過濾後要顯示的包含字串"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SubFilterStr() As Object
        Get
            Return DataItem.SubFilterVar
        End Get
        Set(ByVal value As Object)

            DataItem.SubFilterVar = value
        End Set
    End Property

    ''' <summary>
    ''' The setter is ignored while there are no source rows, so a filter column cannot be chosen
    ''' before data has been loaded or added.
    ''' </summary>
    <System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.Description("全部的資料中，過濾字串判斷的欄位"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property FilterColumnIndex() As Integer
        Get

            Return DataItem.FilterColumnIndex
        End Get
        Set(ByVal value As Integer)

            If DataItem.SourceItemCount > 0 Then
                DataItem.FilterColumnIndex = value
            End If
        End Set
    End Property
    <System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.Description("顯示的資料中，過濾字串判斷的欄位"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SubFilterColumnIndex() As Integer
        Get
            Return DataItem.SubFilterColumnIndex
        End Get
        Set(ByVal value As Integer)

            ' Ignored while there are no source rows, the same rule as FilterColumnIndex.
            If DataItem.SourceItemCount > 0 Then
                DataItem.SubFilterColumnIndex = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Clears the selection and empties the virtual list before DataItem.ShowAll changes the
    ''' display mapping. This way the list never asks for a row from a mapping that is being
    ''' replaced. It then sizes the list to the new count and redraws it.
    ''' </summary>
    Public Sub ShowAllItem()

        SelectIndex = -1
        ListView1.SelectedIndices.Clear()
        ListView1.VirtualListSize = 0
        ListView1.Left = 0
        DataItem.ShowAll()
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ListView1.Refresh()
    End Sub
    ''' <summary>
    ''' Only calls DataItem; the list's size and selection stay as they are.
    ''' </summary>
    Public Sub ShowItemMemory()

        DataItem.ShowItemMemory()
    End Sub
    ''' <summary>
    ''' Runs the same sequence as ShowAllItem, with DataItem.ShowItemReturnMemory deciding which
    ''' rows are shown.
    ''' </summary>
    Public Sub ShowItemReturnMemory()
        SelectIndex = -1
        ListView1.SelectedIndices.Clear()
        ListView1.VirtualListSize = 0
        ListView1.Left = 0
        DataItem.ShowItemReturnMemory()
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ListView1.Refresh()
    End Sub
    ''' <summary>
    ''' A negative column sets the main filter column to -1 and runs FilterAll. Otherwise the column
    ''' and text go either to the main filter, applied by FilterAll, or, when TmpIsSubFilter is
    ''' True, to the sub filter, applied by FilterSub. Both column setters ignore the value while no
    ''' source rows exist.
    ''' </summary>
    Public Sub Filter(ByVal TmpColumnIndex As Integer, _
                      ByVal TmpFilterStr As String, ByVal TmpIsSubFilter As Boolean)
        If TmpColumnIndex < 0 Then
            FilterColumnIndex = -1
            FilterAll()
        Else
            If TmpIsSubFilter = False Then
                FilterColumnIndex = TmpColumnIndex
                FilterStr = TmpFilterStr
                FilterAll()
            Else
                SubFilterColumnIndex = TmpColumnIndex
                SubFilterStr = TmpFilterStr
                FilterSub()
            End If
        End If
    End Sub
    Public Sub FilterAll()

        SelectIndex = -1 '取消選取
        ListView1.VirtualListSize = 0 ' A virtual list is emptied by its size; Items.Clear throws on Mono.
        ListView1.Left = 0
        DataItem.Filter()
        ' The list is sized from ShowItemCount only after DataItem.Filter has run, so it matches
        ' the filtered mapping.
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ListView1.Refresh()
    End Sub

    ''' <summary>
    ''' Takes the same steps as FilterAll, with DataItem.SubFilter choosing the rows, except that
    ''' the list is emptied before the selected index is reset.
    ''' </summary>
    Public Sub FilterSub()

        ListView1.VirtualListSize = 0
        ListView1.Left = 0
        SelectIndex = -1 '取消選取
        DataItem.SubFilter()
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ListView1.Refresh()
    End Sub
    ''' <summary>
    ''' Like the other SetSql properties, this one only stores its value on DataItem. LoadMdb
    ''' requires SetSqlTable and SetSqlSource to be non-blank before it loads anything.
    ''' </summary>
    <System.ComponentModel.Description("取得或設定 資料表名稱"), _
System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetSqlTable() As String
        Get
            Return DataItem.SetSqlTable
        End Get
        Set(ByVal value As String)

            DataItem.SetSqlTable = value
        End Set
    End Property
    <System.ComponentModel.Description("取得或設定 要取得資料之欄位名稱(若要取得數個欄位,則在欄位名稱間加 , 號)。"), _
System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetSqlColumn() As String
        Get
            Return DataItem.SetSqlColumn
        End Get
        Set(ByVal value As String)

            DataItem.SetSqlColumn = value
        End Set
    End Property
    <System.ComponentModel.Description("取得或設定 條件(欄位名稱 = 值)。多個欄位條件時須加 And 或 Or"), _
System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetSqlConditions() As String
        Get
            Return DataItem.SetSqlConditions
        End Get
        Set(ByVal value As String)

            DataItem.SetSqlConditions = value
        End Set
    End Property
    <System.ComponentModel.Description("取得或設定 排序欄位名稱(若須反向排多則在名稱後加空格再加 desc 。如:Id desc)"), _
System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetSqlSort() As String
        Get
            Return DataItem.SetSqlSort
        End Get
        Set(ByVal value As String)

            DataItem.SetSqlSort = value
        End Set
    End Property
    <System.ComponentModel.Description("Sql 的 Select命令"), _
System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetSqlCmdText() As String
        Get
            Return DataItem.SetSqlCmdText
        End Get
        Set(ByVal value As String)

            DataItem.SetSqlCmdText = value
        End Set
    End Property
    <System.ComponentModel.Description("取得或設定 資料庫完整路徑檔名"), _
System.ComponentModel.Category("自定-資料設定"), _
System.ComponentModel.DefaultValue(1)> _
    Public Property SetSqlSource() As String
        Get
            Return DataItem.SetSqlSource
        End Get
        Set(ByVal value As String)

            ' Stored trimmed, so any spaces around the path are dropped.
            DataItem.SetSqlSource = value.Trim
        End Set
    End Property

    ''' <summary>
    ''' Default property, so Me(i) maps display index i to its source row, and any index outside
    ''' 0..ShowItemCount-1 gives -1. Example: after a sort, Me(0) is 57 if source row 57 is now
    ''' shown first.
    ''' </summary>
    Default Public ReadOnly Property IndexToSourceItemId(ByVal TmpIndex As Integer) As Integer
        Get
            If TmpIndex >= 0 AndAlso TmpIndex < DataItem.ShowItemCount Then
                Return DataItem.ShowItemID(TmpIndex)
            Else
                Return -1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reverse lookup done by a linear search of ShowItemID. It returns -1 when the source row is
    ''' filtered out or hidden, and its cost grows with the number of shown rows.
    ''' </summary>
    Public ReadOnly Property SourceItemIdToIndex(ByVal TmpId As Integer) As Integer
        Get
            Return Array.IndexOf(DataItem.ShowItemID, TmpId)
        End Get
    End Property

    ''' <summary>
    ''' Does nothing unless both SetSqlTable and SetSqlSource are non-blank. The list and its
    ''' headers are emptied before DataItem.LoadDatabase replaces the data, so no stale row or
    ''' column is drawn against the new data. IsOnlyColumnName is passed through unchanged.
    ''' </summary>
    Public Sub LoadMdb(Optional ByVal IsOnlyColumnName As Boolean = False)

        If DataItem.SetSqlTable.Trim = "" OrElse DataItem.SetSqlSource.Trim = "" Then
        Else
            ListView1.VirtualListSize = 0
            ListView1.Columns.Clear()
            DataItem.LoadDatabase(IsOnlyColumnName)
            ' Input to the control is disabled while the headers and rows are rebuilt, and enabled
            ' again afterwards.
            Me.Enabled = False
            ShowColumns()
            ReShowView()
            Me.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Progress counters written by RemoveSelect and by RemoveAt with an array. ActMaxCount holds
    ''' the last index of the sorted list to remove, and ActIng holds how many rows were already
    ''' removed when the current one starts.
    ''' </summary>
    Public ActMaxCount As Integer = 0
    Public ActIng As Integer = 0
    ''' <summary>
    ''' RemoveSelect sets this bar's range and value. Nothing in this class places the bar on a form
    ''' or strip.
    ''' </summary>
    Public ShowProgressBar As New System.Windows.Forms.ToolStripProgressBar

    Public Sub RemoveSelectThread()

        Dim DemoThread As New System.Threading.Thread(AddressOf RemoveSelect)
        DemoThread.Start()
    End Sub

    ''' <summary>
    ''' Removes every selected row. The indices are sorted and removed from the highest down, so one
    ''' removal cannot shift the display index of a row still waiting its turn. Example: selection
    ''' {7, 2, 4} is sorted to {2, 4, 7} and rows 7, 4 and 2 are removed in that order. Only the
    ''' last removal, the lowest index, passes True, so ReShowView runs once.
    ''' </summary>
    Public Sub RemoveSelect()
        Dim SelectIndices() As Integer = Me.GetAllSelectIndices

        If SelectIndices.Length > 0 Then

            Array.Sort(SelectIndices)
            Dim MaxIndex As Integer = SelectIndices.Length - 1
            ActMaxCount = MaxIndex

            Dim I As Integer
            Dim nowCount As Integer = 0
            ShowProgressBar.Minimum = 0
            ShowProgressBar.Maximum = MaxIndex
            ShowProgressBar.Value = 0
            ListView1.SelectedIndices.Clear()

            For I = MaxIndex To 0 Step -1
                If (I - nowCount) > 99 Then
                    ShowProgressBar.Value = I
                    nowCount = I
                End If
                ActIng = MaxIndex - I

                If I = 0 Then
                    RemoveAt(SelectIndices(I), True)
                Else
                    RemoveAt(SelectIndices(I), False)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same descending removal as RemoveSelect, but for a caller-supplied list of display
    ''' indices. The input is cloned before sorting, so the caller's array keeps its order.
    ''' Out-of-range entries are skipped by the single-row RemoveAt.
    ''' </summary>
    Public Sub RemoveAt(ByVal TmpIndex() As Integer)

        Dim SelectIndices() As Integer = TmpIndex.Clone
        If SelectIndices.Length > 0 Then
            Array.Sort(SelectIndices)
            Dim MaxIndex As Integer = SelectIndices.Length - 1
            ActMaxCount = MaxIndex

            ListView1.SelectedIndices.Clear()
            For I As Integer = MaxIndex To 0 Step -1

                ActIng = MaxIndex - I

                If I = 0 Then
                    RemoveAt(SelectIndices(I), True)
                Else
                    RemoveAt(SelectIndices(I), False)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes one displayed row through DataItem.Remove and shrinks the virtual list to the new
    ''' ShowItemID length straight away, so the list never asks for an index past the end. Batch
    ''' callers pass IsReShow False for every row but the last, which postpones the ReShowView
    ''' refresh until the end.
    ''' </summary>
    Public Sub RemoveAt(ByVal TmpIndex As Integer, Optional ByVal IsReShow As Boolean = True)

        If TmpIndex >= 0 AndAlso TmpIndex < DataItem.ShowItemCount Then
            ListView1.SelectedIndices.Clear()
            DataItem.Remove(TmpIndex)
            ' ShowItemCount is resynced from the mapping's length right after the removal, before
            ' it is used for the list size.
            DataItem.ShowItemCount = DataItem.ShowItemID.Length
            ListView1.VirtualListSize = DataItem.ShowItemCount
            If IsReShow Then
                ReShowView()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Takes a source row id rather than a display index. If that row is currently shown, it is
    ''' removed through its display index and the list shrinks by one before a refresh. Otherwise
    ''' DataItem.RemoveInAll removes it from the source data alone. Ids outside 0..SourceItemCount-1
    ''' are ignored.
    ''' </summary>
    Public Sub RemoveAtInAll(ByVal TmpID As Integer, Optional ByVal IsReShow As Boolean = True)

        If TmpID > -1 AndAlso TmpID < DataItem.SourceItemCount Then
            Dim TmpIndex As Integer = Array.IndexOf(DataItem.ShowItemID, TmpID)
            If TmpIndex >= 0 AndAlso TmpIndex < DataItem.ShowItemCount Then
                DataItem.Remove(TmpIndex)
                ListView1.VirtualListSize -= 1
                ReShowView()
            Else
                DataItem.RemoveInAll(TmpID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops columns and rows together by replacing DataItem with a new, empty instance. The list
    ''' is emptied first so it asks for no rows from the old data. Settings stored on the old
    ''' DataItem, such as the SetSql values, filters and sort settings, go with it.
    ''' </summary>
    Public Sub ColumnRemoveAll()

        ListView1.SelectedIndices.Clear()
        ListView1.VirtualListSize = 0
        DataItem = New ClassMdbViewData
        ReShowView()
        SelectIndex = -1
    End Sub

    '刪除所有原始與顯示項目 ( 欄位設定不刪除 )
    Public Sub RemoveAllItem()

        ListView1.SelectedIndices.Clear()
        ListView1.VirtualListSize = 0
        ' Columns stay in DataItem, so the headers need no rebuild. ReShowView then finds no
        ' cached items and leaves the list at size 0.
        DataItem.RemoveAllItem()
        ReShowView()
        SelectIndex = -1
    End Sub

    ''' <summary>
    ''' Shows an error box and changes nothing when the column is out of range. Otherwise it empties
    ''' the list, lets DataItem.HideDuplicate decide which rows stay shown, and sizes the list to
    ''' the new count before refreshing.
    ''' </summary>
    Public Sub HideDuplicate(ByVal TmpColumnIndex As Integer)

        Dim IsError As Boolean = False
        If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then
            IsError = True
            MessageBox.Show _
                ("ColumnIndex surpasses the biggest upper limit", "Error", _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        If IsError = False Then
            SelectIndex = -1
            ListView1.SelectedIndices.Clear()
            ListView1.VirtualListSize = 0
            DataItem.HideDuplicate(TmpColumnIndex)
            ListView1.VirtualListSize = DataItem.ShowItemCount
            ReShowView()
        End If
    End Sub
    ''' <summary>
    ''' The name is trimmed and matched without regard to case through Column.NameUpper. An unknown
    ''' name gives -1, which shows the same error box as a bad index.
    ''' </summary>
    Public Sub HideDuplicate(ByVal TmpColumnName As String)

        Dim IsError As Boolean = False
        Dim TmpIndex As Integer
        TmpColumnName = TmpColumnName.Trim
        If TmpColumnName <> "" Then
            TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
        End If
        If TmpIndex > DataItem.Column.Count - 1 OrElse TmpIndex < 0 Then
            IsError = True
            MessageBox.Show _
                ("ColumnIndex surpasses the biggest upper limit", "Error", _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        If IsError = False Then
            SelectIndex = -1
            ListView1.SelectedIndices.Clear()
            ListView1.VirtualListSize = 0
            DataItem.HideDuplicate(TmpIndex)
            ListView1.VirtualListSize = DataItem.ShowItemCount
            ReShowView()
        End If
    End Sub

    '顯示被清除的重複項目
    Public Sub ShowDuplicate(ByVal TmpColumnIndex As Integer)

        Dim IsError As Boolean = False
        If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then
            IsError = True
            MessageBox.Show _
                ("ColumnIndex surpasses the biggest upper limit", "Error", _
                  MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        If IsError = False Then

            ListView1.SelectedIndices.Clear()
            ListView1.VirtualListSize = 0
            ' Unlike in HideDuplicate, the list size is not set here. ReShowView restores it from
            ' ShowItemID's length and also resets SelectIndex.
            DataItem.ShowDuplicate(TmpColumnIndex)

            ReShowView(True)
        End If
    End Sub

    ''' <summary>
    ''' Central refresh called after almost every change. First it rebuilds the cached items when
    ''' their count differs from the source row count; for example, 10 cached items against 12
    ''' source rows after an add. When cached items exist and no BeginUpdate batch is open, it
    ''' clears SelectIndex, resyncs ShowItemCount, sizes the list and, if IsAutoReShowItem is on,
    ''' redraws it. With zero source rows it leaves the list size as the caller set it.
    ''' </summary>
    Public Sub ReShowView(Optional ByVal TmpIsReId As Boolean = False)

        ' Changes that replace whole columns or rows leave the cached items behind; they are
        ' built again here, before the list is resized.
        If DataItem.SourceItemListView.Count <> DataItem.SourceItemCount Then DataItem.MakekListViewItems()
        If DataItem.SourceItemListView.Count > 0 Then
            ' Inside a BeginUpdate batch nothing is resized; ending the batch calls this method
            ' again.
            If Me.BeginUpdate = False Then
                SelectIndex = -1
                ' ShowItemCount is taken from the mapping's length, so the two cannot drift apart
                ' after removals, adds or filters.
                DataItem.ShowItemCount = DataItem.ShowItemID.Length
                ListView1.VirtualListSize = DataItem.ShowItemCount
                If IsAutoReShowItem Then
                    ListView1.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the list's selection, the current index and the SelectIndices snapshot.
    ''' GetAllSelectIndices leaves the snapshot empty because nothing is selected any more.
    ''' </summary>
    Public Sub SelectedClear()

        If ListView1.Items.Count - 1 >= 0 Then
            ListView1.SelectedIndices.Clear()
        End If
        SelectIndex = -1
        GetAllSelectIndices()
    End Sub
    ''' <summary>
    ''' Selects each row one by one inside an IsListViewUpData block. The block suspends painting
    ''' and stops the selection handlers from rebuilding SelectIndices on every row; the snapshot is
    ''' built once at the end. The cost grows with the number of shown rows.
    ''' </summary>
    Public Sub SelectedAll()
        Dim I As Integer

        If ListView1.Items.Count - 1 >= 0 Then
            IsListViewUpData = True

            For I = 0 To ListView1.Items.Count - 1
                ListView1.Items(I).Selected = True
            Next
            IsListViewUpData = False
        End If
        SelectIndex = -1
        GetAllSelectIndices()
    End Sub

    ''' <summary>
    ''' Flips each row's selection inside the same update block and then rebuilds the snapshot once.
    ''' Example: with rows {0, 2} selected out of 4, the result is {1, 3}.
    ''' </summary>
    Public Sub SelectedReverse(ByVal TmpIsReShow As Boolean)
        Dim I As Integer

        If ListView1.Items.Count - 1 >= 0 Then
            IsListViewUpData = True
            For I = 0 To ListView1.Items.Count - 1

                If ListView1.Items(I).Selected Then
                    ListView1.Items(I).Selected = False
                Else

                    ListView1.Items(I).Selected = True
                End If
            Next
            IsListViewUpData = False
        End If
        SelectIndex = -1
        GetAllSelectIndices()
    End Sub
    ''' <summary>
    ''' Row view by display index. The getter wraps the source row behind that index in a new
    ''' ClassJkDataViewItem, and an index at or beyond ShowItemCount gives an empty item. The setter
    ''' copies value.Items into the mapped source row and refreshes the list when the value has
    ''' columns.
    ''' </summary>
    Public Shadows Property Item(ByVal TmpIndex As Integer) As ClassJkDataViewItem

        Get
            If TmpIndex < DataItem.ShowItemCount Then
                Return New ClassJkDataViewItem(Me, Me.IndexToSourceItemId(TmpIndex))
            Else
                Return New ClassJkDataViewItem
            End If
        End Get
        Set(ByVal value As ClassJkDataViewItem)

            ' Me(TmpIndex) calls the default property, so this is the source row id rather than
            ' the display index.
            Dim TmpShowItemID As Integer = Me(TmpIndex)

            If value.ColumnCount > 0 Then

                ' Values are written by position from 0 to value.Ubound, so value has to list them
                ' in the control's column order.
                For I As Integer = 0 To value.Ubound

                    DataItem.SourceItem(I).Data(TmpShowItemID) = value.Items(I)
                Next

                ReShowView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads a cell by display row and column index; out-of-range arguments show an error box and
    ''' return Nothing. With IsChangeNull, a DBNull or Nothing cell becomes IsChangeValue when one
    ''' is given. Otherwise it becomes "" for text, char, object and date columns, or 0 for numeric
    ''' ones. Type codes not listed, such as Boolean, keep the null.
    ''' </summary>
    Public Shadows Property Item(ByVal TmpRow As Integer,
                                 ByVal TmpColumn As Integer,
                                 Optional ByVal IsChangeNull As Boolean = False,
                                 Optional ByVal IsChangeValue As Object = Nothing) As Object
        Get
            Dim IsError As Boolean = False
            If TmpRow > DataItem.ShowItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpColumn > DataItem.Column.Count - 1 OrElse TmpColumn < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If IsError = False Then
                ' The display row is mapped to its source row first, because every column's Data
                ' array is indexed by source row.
                Dim SourceRow As Integer = DataItem.ShowItemID(TmpRow)
                Dim TmpValue As Object = DataItem.SourceItem(TmpColumn).Data(SourceRow)
                If IsChangeNull Then
                    If IsDBNull(TmpValue) OrElse IsNothing(TmpValue) Then
                        If IsNothing(IsChangeValue) Then
                            Select Case DataItem.SourceItem(TmpColumn).DataType
                                Case TypeCode.Object, TypeCode.Char, TypeCode.DateTime, TypeCode.String
                                    TmpValue = ""
                                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                    TmpValue = 0
                            End Select
                        Else
                            TmpValue = IsChangeValue
                        End If
                    End If
                End If
                Return TmpValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)

            Dim IsError As Boolean = False
            If TmpRow > DataItem.ShowItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpColumn > DataItem.Column.Count - 1 OrElse TmpColumn < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' Nothing and DBNull are stored as they are. A non-empty value is converted with
            ' Convert.ChangeType to the column's TypeCode, and a failed conversion shows the
            ' exception and leaves the cell unchanged. An empty string becomes Nothing for dates,
            ' "" for text and 0 for numbers. Example: "12" written to an Int32 column is stored as
            ' 12, while "abc" brings up the error box instead.
            If IsError = False Then
                Dim SourceIndex As Integer = DataItem.ShowItemID(TmpRow)
                Dim TmpValueNew As Object = Nothing
                If (IsNothing(value) OrElse IsDBNull(value)) Then
                    TmpValueNew = value
                Else
                    If value.ToString <> "" Then
                        Try
                            TmpValueNew = Convert.ChangeType(value, DataItem.SourceItem(TmpColumn).DataType)
                        Catch ex As Exception
                            IsError = True
                            MessageBox.Show(
                                ex.Message & vbCrLf & ex.StackTrace, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        Select Case DataItem.SourceItem(TmpColumn).DataType
                            Case TypeCode.DateTime
                                TmpValueNew = Nothing
                            Case TypeCode.Object, TypeCode.String, TypeCode.Char
                                TmpValueNew = ""
                            Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.Single, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                                TmpValueNew = 0
                        End Select
                    End If
                End If
                If IsError = False Then
                    DataItem.SourceItem(TmpColumn).Data(SourceIndex) = TmpValueNew
                    ' The cached ListViewItem of that source row also gets the new text, because
                    ' RetrieveVirtualItem hands out those cached items and would otherwise show
                    ' the old value. DBNull is shown as an empty string.
                    DataItem.SourceItemListView(SourceIndex).SubItems(TmpColumn).Text = If(IsDBNull(TmpValueNew), "", CType(TmpValueNew, String))
                    If IsAutoReShowItem Then

                        ' Only the edited row is redrawn, and only when IsAutoReShowItem is on.
                        ListView1.RedrawItems(TmpRow, TmpRow, False)

                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like the index form, but the column is found by its trimmed name, without regard to
    ''' case. A blank or unknown name is reported as an out-of-range column.
    ''' </summary>
    Public Shadows Property Item(ByVal TmpRow As Integer,
                                 ByVal TmpColumnName As String,
                                 Optional ByVal IsChangeNull As Boolean = False,
                                 Optional ByVal IsChangeValue As Object = Nothing) As Object

        Get
            Dim IsError As Boolean = False
            Dim TmpIndex As Integer = -1
            TmpColumnName = TmpColumnName.Trim
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If
            If TmpRow > DataItem.ShowItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpIndex > DataItem.Column.Count - 1 OrElse TmpIndex < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            If IsError = False Then
                Dim SourceRow As Integer = DataItem.ShowItemID(TmpRow)
                Dim TmpValue As Object = DataItem.SourceItem(TmpIndex).Data(SourceRow)
                If IsChangeNull Then
                    If IsDBNull(TmpValue) OrElse IsNothing(TmpValue) Then
                        If IsNothing(IsChangeValue) Then
                            Select Case DataItem.SourceItem(TmpIndex).DataType
                                Case TypeCode.Object, TypeCode.Char, TypeCode.DateTime, TypeCode.String
                                    TmpValue = ""
                                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                    TmpValue = 0
                            End Select
                        Else
                            TmpValue = IsChangeValue
                        End If
                    End If
                End If
                Return TmpValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            Dim IsError As Boolean = False
            Dim TmpIndex As Integer = -1
            TmpColumnName = TmpColumnName.Trim
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If
            If TmpRow > DataItem.ShowItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpIndex > DataItem.Column.Count - 1 OrElse TmpIndex < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If IsError = False Then
                Dim SourceIndex As Integer = DataItem.ShowItemID(TmpRow)
                Dim TmpValueNew As Object = Nothing
                If (IsNothing(value) OrElse IsDBNull(value)) Then
                    TmpValueNew = value
                Else
                    If value.ToString <> "" Then
                        Try
                            TmpValueNew = Convert.ChangeType(value, DataItem.SourceItem(TmpIndex).DataType)
                        Catch ex As Exception
                            IsError = True
                            MessageBox.Show(
                                ex.Message & vbCrLf & ex.StackTrace, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        Select Case DataItem.SourceItem(TmpIndex).DataType
                            Case TypeCode.DateTime
                                TmpValueNew = Nothing
                            Case TypeCode.Object, TypeCode.String, TypeCode.Char
                                TmpValueNew = ""
                            Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.Single, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                                TmpValueNew = 0
                        End Select
                    End If
                End If
                If IsError = False Then
                    DataItem.SourceItem(TmpIndex).Data(SourceIndex) = TmpValueNew
                    DataItem.SourceItemListView(SourceIndex).SubItems(TmpIndex).Text = If(IsDBNull(TmpValueNew), "", CType(TmpValueNew, String))

                    ' Unlike the index form, this setter redraws the row whether or not
                    ' IsAutoReShowItem is on.
                    ListView1.RedrawItems(TmpRow, TmpRow, False)

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rewrites the cached item's cell texts for one display row from the stored data and redraws
    ''' that row. It is the way to show values written through a setter that leaves the cached texts
    ''' alone. Cells holding Nothing keep their old text, and DBNull turns into its ToString, an
    ''' empty string.
    ''' </summary>
    Public Sub ReShowItem(ByVal TmpIndex As Integer)

        If TmpIndex < ListView1.Items.Count AndAlso TmpIndex >= 0 AndAlso Me.ColumnCount > 0 Then
            Dim I, SourceIndex As Integer
            SourceIndex = DataItem.ShowItemID(TmpIndex)
            For I = 0 To Me.ColumnCount - 1
                If IsNothing(DataItem.SourceItem(I).Data(SourceIndex)) = False Then
                    DataItem.SourceItemListView(SourceIndex).SubItems(I).Text = DataItem.SourceItem(I).Data(SourceIndex).ToString
                End If
            Next
            ListView1.RedrawItems(TmpIndex, TmpIndex, False)
        End If
    End Sub

    '原始
    Public Shadows Property SourceItem(ByVal TmpRow As Integer) As ClassJkDataViewItem

        Get
            ' Row view by source row, unaffected by filters or sort. A row at or past
            ' SourceItemCount gives an empty item.
            If TmpRow < DataItem.SourceItemCount Then
                Return New ClassJkDataViewItem(Me, TmpRow)
            Else
                Return New ClassJkDataViewItem
            End If
        End Get
        Set(ByVal value As ClassJkDataViewItem)

            ' Writes the row's values by column position into the source data only. The cached
            ' item texts and the list are left alone, so ReMakeListview is needed before the
            ' change is shown.
            If value.ColumnCount > 0 AndAlso TmpRow < DataItem.SourceItemCount Then

                For I As Integer = 0 To value.Ubound

                    DataItem.SourceItem(I).Data(TmpRow) = value.Items(I)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same null handling and conversion as the display-row Item, but TmpRow is a source
    ''' row used as it is, so it is checked against SourceItemCount instead of ShowItemCount.
    ''' </summary>
    Public Shadows Property SourceItem(ByVal TmpRow As Integer,
                             ByVal TmpColumn As Integer,
                             Optional ByVal IsChangeNull As Boolean = False,
                             Optional ByVal IsChangeValue As Object = Nothing) As Object
        Get
            Dim IsError As Boolean = False
            If TmpRow > DataItem.SourceItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpColumn > DataItem.Column.Count - 1 OrElse TmpColumn < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            If IsError = False Then
                Dim SourceRow As Integer = TmpRow
                Dim TmpValue As Object = DataItem.SourceItem(TmpColumn).Data(SourceRow)
                If IsChangeNull Then
                    If IsDBNull(TmpValue) OrElse IsNothing(TmpValue) Then
                        If IsNothing(IsChangeValue) Then
                            Select Case DataItem.SourceItem(TmpColumn).DataType
                                Case TypeCode.Object, TypeCode.Char, TypeCode.DateTime, TypeCode.String
                                    TmpValue = ""
                                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                    TmpValue = 0
                            End Select
                        Else
                            TmpValue = IsChangeValue
                        End If
                    End If
                End If
                Return TmpValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)

            Dim IsError As Boolean = False
            If TmpRow > DataItem.SourceItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpColumn > DataItem.Column.Count - 1 OrElse TmpColumn < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If IsError = False Then
                Dim SourceRow As Integer = TmpRow
                Dim TmpValueNew As Object = Nothing
                If (IsNothing(value) OrElse IsDBNull(value)) Then
                    TmpValueNew = value
                Else
                    If value.ToString <> "" Then
                        Try
                            TmpValueNew = Convert.ChangeType(value, DataItem.SourceItem(TmpColumn).DataType)
                        Catch ex As Exception
                            IsError = True
                            MessageBox.Show(
                                ex.Message & vbCrLf & ex.StackTrace, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        Select Case DataItem.SourceItem(TmpColumn).DataType
                            Case TypeCode.DateTime
                                TmpValueNew = Nothing
                            Case TypeCode.Object, TypeCode.String, TypeCode.Char
                                TmpValueNew = ""
                            Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.Single, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                                TmpValueNew = 0
                        End Select
                    End If
                End If
                If IsError = False Then
                    DataItem.SourceItem(TmpColumn).Data(SourceRow) = TmpValueNew
                    ' The cached text is updated but no redraw is made, because this source row
                    ' may be hidden or shown at another display index.
                    DataItem.SourceItemListView(SourceRow).SubItems(TmpColumn).Text = If(IsDBNull(TmpValueNew), "", CType(TmpValueNew, String))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks the column up by trimmed name without regard to case, then behaves like the index form
    ''' for reading.
    ''' </summary>
    Public Shadows Property SourceItem(ByVal TmpRow As Integer,
                                 ByVal TmpColumnName As String,
                                 Optional ByVal IsChangeNull As Boolean = False,
                                 Optional ByVal IsChangeValue As Object = Nothing) As Object
        Get
            Dim IsError As Boolean = False
            Dim TmpIndex As Integer = -1
            TmpColumnName = TmpColumnName.Trim
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If
            If TmpRow > DataItem.SourceItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpIndex > DataItem.Column.Count - 1 OrElse TmpIndex < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            If IsError = False Then
                Dim SourceRow As Integer = TmpRow
                Dim TmpValue As Object = DataItem.SourceItem(TmpIndex).Data(SourceRow)
                If IsChangeNull Then
                    If IsDBNull(TmpValue) OrElse IsNothing(TmpValue) Then
                        If IsNothing(IsChangeValue) Then
                            Select Case DataItem.SourceItem(TmpIndex).DataType
                                Case TypeCode.Object, TypeCode.Char, TypeCode.DateTime, TypeCode.String
                                    TmpValue = ""
                                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                                    TmpValue = 0
                            End Select
                        Else
                            TmpValue = IsChangeValue
                        End If
                    End If
                End If
                Return TmpValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            Dim IsError As Boolean = False
            Dim TmpIndex As Integer = -1
            TmpColumnName = TmpColumnName.Trim
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If
            If TmpRow > DataItem.SourceItemCount - 1 OrElse TmpRow < 0 Then
                IsError = True
                MessageBox.Show(
                    "RowIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf TmpIndex > DataItem.Column.Count - 1 OrElse TmpIndex < 0 Then
                IsError = True
                MessageBox.Show(
                    "ColumnIndex surpasses the biggest upper limit", "Error",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            If IsError = False Then
                Dim SourceIndex As Integer = TmpRow
                Dim TmpValueNew As Object = Nothing
                If (IsNothing(value) OrElse IsDBNull(value)) Then
                    TmpValueNew = value
                Else
                    If value.ToString <> "" Then
                        Try
                            TmpValueNew = Convert.ChangeType(value, DataItem.SourceItem(TmpIndex).DataType)
                        Catch ex As Exception
                            IsError = True
                            MessageBox.Show(
                                ex.Message & vbCrLf & ex.StackTrace, "Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    Else
                        Select Case DataItem.SourceItem(TmpIndex).DataType
                            Case TypeCode.DateTime
                                TmpValueNew = Nothing
                            Case TypeCode.Object, TypeCode.String, TypeCode.Char
                                TmpValueNew = ""
                            Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.Single, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64
                                TmpValueNew = 0
                        End Select
                    End If
                End If
                If IsError = False Then
                    ' This form stores only the data. The cached item's text stays as it was until
                    ' ReShowItem or ReMakeListview rebuilds it from the data.
                    DataItem.SourceItem(TmpIndex).Data(SourceIndex) = TmpValueNew
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sizes the list to DataItem's new displayed count before refreshing, and returns
    ''' DataItem.RemoveLast's result unchanged.
    ''' </summary>
    Public Function ItemRemoveLast(Optional ByVal TmpRemoveCount As Integer = 1) As Integer

        Dim RemoveCount As Integer = DataItem.RemoveLast(TmpRemoveCount)
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ReShowView()
        Return RemoveCount
    End Function
    Public Function ItemAdd(Optional ByVal TmpAddCount As Integer = 1) As Integer

        ' If DataItem.Add leaves fewer cached items than source rows, ReShowView sees the mismatch
        ' and rebuilds the cache.
        Dim ReturnValue As Integer = DataItem.Add(TmpAddCount)
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ReShowView()
        Return ReturnValue
    End Function

    Public ReadOnly Property ColumnCount() As Integer
        Get
            Return DataItem.Column.Count
        End Get
    End Property
    ''' <summary>
    ''' The setter keeps Name and NameUpper in step. Name lookups in this control search NameUpper,
    ''' so writing Column.Name alone would leave the column unreachable under its new name. The
    ''' header text comes from Column.Text, not from Name.
    ''' </summary>
    Public Shadows Property ColumnName(ByVal TmpIndex As Integer) As String
        Get
            Return DataItem.Column.Name(TmpIndex)
        End Get
        Set(ByVal value As String)

            DataItem.Column.Name(TmpIndex) = value
            DataItem.Column.NameUpper(TmpIndex) = value.ToUpper
        End Set
    End Property

    ''' <summary>
    ''' Finds the column with DataItem.Column.NameToIndex and then renames it the same way as the
    ''' index form.
    ''' </summary>
    Public Shadows Property ColumnName(ByVal TmpName As String) As String
        Get
            Return DataItem.Column.Name(DataItem.Column.NameToIndex(TmpName))
        End Get
        Set(ByVal value As String)

            Dim TmpIndex As Integer = DataItem.Column.NameToIndex(TmpName)
            DataItem.Column.Name(TmpIndex) = value
            DataItem.Column.NameUpper(TmpIndex) = value.ToUpper
        End Set
    End Property
    ''' <summary>
    ''' Matches without regard to case but does not trim the name. A blank or unknown name gives -1.
    ''' Example: "id" finds a column named "ID".
    ''' </summary>
    Public ReadOnly Property ColumnIndex(ByVal TmpColumnName As String) As Integer

        Get
            Dim TmpIndex As Integer = -1
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If

            Return TmpIndex
        End Get
    End Property

    ''' <summary>
    ''' The getter returns TypeCode.Empty for a blank or unknown name, and the setter ignores such
    ''' names. The cell setters convert incoming values to this type code.
    ''' </summary>
    Public Shadows Property ColumnTypeCode(ByVal TmpColumnName As String) As TypeCode
        Get
            Dim ReturnValue As TypeCode = TypeCode.Empty

            Dim TmpIndex As Integer = -1
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
                If TmpIndex > -1 Then
                    ReturnValue = DataItem.SourceItem(TmpIndex).DataType
                End If
            End If
            Return ReturnValue
        End Get
        Set(ByVal value As TypeCode)
            Dim TmpIndex As Integer = -1
            If TmpColumnName <> "" Then
                TmpIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
                If TmpIndex > -1 Then
                    DataItem.SourceItem(TmpIndex).DataType = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same rules as the name form, using a range check on the index in place of the
    ''' name lookup.
    ''' </summary>
    Public Shadows Property ColumnTypeCode(ByVal TmpColumnIndex As Integer) As TypeCode
        Get
            Dim ReturnValue As TypeCode = TypeCode.Empty
            If TmpColumnIndex > -1 AndAlso TmpColumnIndex < DataItem.Column.Count Then
                ReturnValue = DataItem.SourceItem(TmpColumnIndex).DataType
            End If
            Return ReturnValue
        End Get
        Set(ByVal value As TypeCode)

            If TmpColumnIndex > -1 AndAlso TmpColumnIndex < DataItem.Column.Count Then
                DataItem.SourceItem(TmpColumnIndex).DataType = value
            End If
        End Set
    End Property


    Public ReadOnly Property ColumnNames() As String()

        Get
            Return DataItem.Column.Name
        End Get
    End Property
    Public ReadOnly Property ColumnTexts() As String()

        Get
            Return DataItem.Column.Text
        End Get
    End Property
    ''' <summary>
    ''' The getter gives "" while no columns exist. The setter stores the text and updates the
    ''' matching header if it exists; ShowColumns also rebuilds every header from these stored
    ''' texts.
    ''' </summary>
    Public Shadows Property ColumnText(ByVal TmpIndex As Integer) As String
        Get
            Dim TmpValue As String = ""
            If DataItem.Column.Count > 0 Then
                TmpValue = DataItem.Column.Text(TmpIndex)
            End If
            Return TmpValue
        End Get
        Set(ByVal value As String)

            DataItem.Column.Text(TmpIndex) = value
            If TmpIndex <= ListView1.Columns.Count - 1 Then
                ListView1.Columns.Item(TmpIndex).Text = value
            End If
        End Set
    End Property

    Public Shadows Property ColumnText(ByVal TmpName As String) As String
        Get
            Return DataItem.Column.Text(DataItem.Column.NameToIndex(TmpName))
        End Get
        Set(ByVal value As String)
            Dim TmpIndex As Integer = DataItem.Column.NameToIndex(TmpName)
            DataItem.Column.Text(TmpIndex) = value
            If TmpIndex <= ListView1.Columns.Count - 1 Then
                ListView1.Columns.Item(TmpIndex).Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the width and applies it to the header when one exists at that index. ShowColumns
    ''' applies the stored widths again whenever it rebuilds the headers.
    ''' </summary>
    Public Shadows Property ColumnWidth(ByVal TmpIndex As Integer) As Integer
        Get
            Return DataItem.Column.Width(TmpIndex)
        End Get
        Set(ByVal value As Integer)

            DataItem.Column.Width(TmpIndex) = value
            If TmpIndex <= ListView1.Columns.Count - 1 Then
                ListView1.Columns.Item(TmpIndex).Width = value
            End If
        End Set
    End Property

    Public Shadows Property ColumnWidth(ByVal TmpName As String) As Integer
        Get
            Return DataItem.Column.Width(DataItem.Column.NameToIndex(TmpName))
        End Get
        Set(ByVal value As Integer)

            Dim TmpIndex As Integer = DataItem.Column.NameToIndex(TmpName)
            DataItem.Column.Width(TmpIndex) = value
            If TmpIndex <= ListView1.Columns.Count - 1 Then
                ListView1.Columns.Item(TmpIndex).Width = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Column widths as comma-separated text, for example "80,120,0" for three columns. The setter
    ''' applies entries by position. It ignores entries beyond the column count and entries that are
    ''' not numeric, and it leaves columns without an entry unchanged. Example: "50, x" on three
    ''' columns sets column 0 to 50 and changes nothing else.
    ''' </summary>
    Public Property ColumnWidthAllStr() As String
        Get
            Dim TmpReturn As String = ""
            If Me.ColumnCount > 0 Then
                For I As Integer = 0 To ColumnCount - 1

                    If TmpReturn <> "" Then
                        TmpReturn += ","
                    End If
                    TmpReturn += Me.ColumnWidth(I).ToString
                Next
            End If
            Return TmpReturn
        End Get
        Set(ByVal value As String)
            Dim TmpValue As String = value.Trim
            If Me.ColumnCount > 0 AndAlso TmpValue <> "" Then
                Dim ArrayStr As String() = TmpValue.Split(","c)
                Dim Ubound As Integer = ArrayStr.Length - 1
                If Ubound > ColumnCount - 1 Then
                    Ubound = ColumnCount - 1
                End If
                For I As Integer = 0 To Ubound
                    ArrayStr(I) = ArrayStr(I).Trim
                    If IsNumeric(ArrayStr(I)) Then
                        ColumnWidth(I) = Convert.ToInt32(ArrayStr(I), 10)
                    End If
                Next
            End If

        End Set
    End Property

    ''' <summary>
    ''' Counts displayed rows after filtering; RowAllCount counts every source row.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Return DataItem.ShowItemCount
        End Get
    End Property
    Public ReadOnly Property RowAllCount() As Integer
        Get
            Return DataItem.SourceItemCount
        End Get
    End Property

    ''' <summary>
    ''' TmpValue may hold an array of initial values, a single value or Nothing. It is turned into
    ''' an Object array, or Nothing, before DataItem.AddColumn is called. Example: 5 becomes {5},
    ''' and {1, 2} is copied element by element. Afterwards the headers are rebuilt and the list is
    ''' resized, and AddColumn's result is returned.
    ''' </summary>
    Public Function ColumnAdd(ByVal TmpName As String, _
                              ByVal TmpValType As TypeCode, _
                              Optional ByVal TmpText As String = "", _
                              Optional ByVal TmpValue As Object = Nothing) As Object

        Dim TmpUbound As Integer
        Dim TmpValueArray() As Object
        Dim I As Integer
        If IsArray(TmpValue) Then
            TmpUbound = UBound(TmpValue)
            ReDim TmpValueArray(TmpUbound)
            For I = 0 To TmpUbound
                TmpValueArray(I) = TmpValue(I)
            Next
        ElseIf IsNothing(TmpValue) Then
            TmpValueArray = Nothing
        Else
            ReDim TmpValueArray(0)
            TmpValueArray(0) = TmpValue
        End If

        Dim ReturnValue As Integer = DataItem.AddColumn(TmpName, TmpValType, TmpText, TmpValueArray)
        Me.ShowColumns()
        ListView1.VirtualListSize = DataItem.ShowItemCount
        ReShowView()
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Converts the search value to the column's TypeCode before passing it to DataItem, so it
    ''' arrives in the column's type. A value that cannot be converted makes Convert.ChangeType
    ''' throw. TmpStarIndex is passed through as the starting point.
    ''' </summary>
    Public Shadows Function FindShowItem(ByVal TmpColumnIndex As Integer, _
                                 ByVal TmpVal As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer
        Return DataItem.FindShowItem(TmpColumnIndex, _
                                     Convert.ChangeType(TmpVal, DataItem.SourceItem(TmpColumnIndex).DataType), _
                                     TmpStarIndex)
    End Function
    ''' <summary>
    ''' The column name is matched without regard to case and is not trimmed.
    ''' </summary>
    Public Shadows Function FindShowItem(ByVal TmpColumnName As String, _
                                         ByVal TmpVal As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer
        Dim TmpColumnIndex As Integer = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
        Return DataItem.FindShowItem(TmpColumnIndex, _
                                     Convert.ChangeType(TmpVal, DataItem.SourceItem(TmpColumnIndex).DataType), _
                                     TmpStarIndex)
    End Function
    Public Function FindKeepShowItem() As Integer

        Return DataItem.FindKeepShowItem()
    End Function

    ''' <summary>
    ''' Converts the value the same way as FindShowItem, but searches DataItem's source rows through
    ''' FindSourceItem.
    ''' </summary>
    Public Function FindAllItem(ByVal TmpColumnIndex As Integer, _
           ByVal TmpVal As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer


        Return DataItem.FindSourceItem(TmpColumnIndex, _
                                     Convert.ChangeType(TmpVal, DataItem.SourceItem(TmpColumnIndex).DataType), _
                                     TmpStarIndex)
    End Function
    Public Function FindAllItem(ByVal TmpColumnName As String, _
           ByVal TmpVal As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer

        Dim TmpColumnIndex As Integer = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)

        Return DataItem.FindSourceItem(TmpColumnIndex, _
                                     Convert.ChangeType(TmpVal, DataItem.SourceItem(TmpColumnIndex).DataType), _
                                     TmpStarIndex)
    End Function

    Public Function FindKeepSourceItem() As Integer

        Return DataItem.FindKeepSourceItem()
    End Function

    ''' <summary>
    ''' Collects one column's values for the displayed rows, in display order, by mapping each
    ''' display index through ShowItemID. Example: ShowItemID {4, 1} returns {Data(4), Data(1)}. A
    ''' bad column shows an error box; both that case and an empty view return an empty array.
    ''' </summary>
    Public Shadows ReadOnly Property ColumnShowItemS(ByVal TmpColumnIndex As Integer) As Object()

        Get
            If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then

                MessageBox.Show _
                    ("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return {}
            Else
                If DataItem.ShowItemCount < 1 Then
                    Return {}
                Else
                    Dim Ubound As Integer = DataItem.ShowItemCount - 1
                    Dim I, SourceID As Integer
                    Dim ReturnValue(Ubound) As Object

                    For I = 0 To Ubound
                        SourceID = DataItem.ShowItemID(I)
                        ReturnValue(I) = DataItem.SourceItem(TmpColumnIndex).Data(SourceID)
                    Next
                    Return ReturnValue
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same as the index form, with the column found by an untrimmed name, without regard to case.
    ''' </summary>
    Public Shadows ReadOnly Property ColumnShowItemS(ByVal TmpColumnName As String) As Object()

        Get
            Dim TmpColumnIndex As Integer = -1
            If TmpColumnName <> "" Then
                TmpColumnIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If
            If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then

                MessageBox.Show _
                    ("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return {}
            Else
                If DataItem.ShowItemCount < 1 Then
                    Return {}
                Else
                    Dim Ubound As Integer = DataItem.ShowItemCount - 1
                    Dim I, SourceID As Integer
                    Dim ReturnValue(Ubound) As Object

                    For I = 0 To Ubound
                        SourceID = DataItem.ShowItemID(I)
                        ReturnValue(I) = DataItem.SourceItem(TmpColumnIndex).Data(SourceID)
                    Next
                    Return ReturnValue
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The getter returns Data.Clone for the column rather than the stored object itself, and an
    ''' empty array when there are no source rows. The setter passes the value to DataItem's default
    ''' property for that column, then resizes and refreshes the list. ListLoad uses it to replace
    ''' whole columns.
    ''' </summary>
    Public Shadows Property ColumnAllItemS(ByVal TmpColumnIndex As Integer) As Object

        Get
            If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then

                MessageBox.Show _
                    ("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return New Object() {}
            Else
                If DataItem.SourceItemCount > 0 Then
                    Return DataItem.SourceItem(TmpColumnIndex).Data.Clone
                Else
                    Return New Object() {}
                End If
            End If
        End Get
        Set(ByVal value As Object)

            If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then

                MessageBox.Show _
                    ("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                DataItem(TmpColumnIndex) = value
                ListView1.VirtualListSize = DataItem.ShowItemCount
                ReShowView()
            End If

        End Set
    End Property
    Public Shadows Property ColumnAllItemS(ByVal TmpColumnName As String) As Object

        Get
            Dim TmpColumnIndex As Integer = -1
            If TmpColumnName <> "" Then
                TmpColumnIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If

            If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then

                MessageBox.Show _
                    ("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return New Object() {}
            Else
                If DataItem.SourceItemCount > 0 Then
                    Return DataItem.SourceItem(TmpColumnIndex).Data.Clone
                Else
                    Return New Object() {}
                End If
            End If
        End Get
        Set(ByVal value As Object)

            Dim TmpColumnIndex As Integer = -1
            If TmpColumnName <> "" Then
                TmpColumnIndex = Array.IndexOf(DataItem.Column.NameUpper, TmpColumnName.ToUpper)
            End If
            If TmpColumnIndex > DataItem.Column.Count - 1 OrElse TmpColumnIndex < 0 Then

                MessageBox.Show _
                    ("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                DataItem(TmpColumnIndex) = value
                ListView1.VirtualListSize = DataItem.ShowItemCount
                ReShowView()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stays False while ShowColumns rebuilds the headers. During that time the width events it
    ''' causes are neither saved into DataItem nor raised, and width changes are cancelled.
    ''' </summary>
    Private IsChangeWidth As Boolean = True

    ''' <summary>
    ''' The headers take the stored column widths again, e.g. after the list's panel was resized.
    ''' </summary>
    Public Sub ReCheckColumnWidth(ByVal TmpSender As Object)
        ShowColumns()
    End Sub

    ''' <summary>
    ''' Rebuilds every header from DataItem.Column. Hidden columns get width 0, and a stored width
    ''' above -1 is applied. A stored width of -1 means none is set yet, so the header's default
    ''' width is written back as the stored width. Example: stored widths {100, -1} for visible
    ''' columns give headers of 100 and the default, which is then stored for column 1.
    ''' </summary>
    Private Sub ShowColumns()

        IsChangeWidth = False
        ListView1.Columns.Clear()

        If DataItem.Column.Count > 0 Then
            For I As Integer = 0 To DataItem.Column.Count - 1
                ListView1.Columns.Add(DataItem.Column.Name(I), DataItem.Column.Text(I))

                If DataItem.Column.IsHide(I) Then
                    ListView1.Columns(I).Width = 0
                ElseIf DataItem.Column.Width(I) > -1 Then
                    ListView1.Columns(I).Width = DataItem.Column.Width(I)
                Else
                    DataItem.Column.Width(I) = ListView1.Columns(I).Width
                End If
            Next
        End If
        IsChangeWidth = True
    End Sub

    ''' <summary>
    ''' Keeps SelectIndices in step with the user's selection, with shortcuts for zero and one
    ''' selected row. It is skipped inside IsListViewUpData blocks, where the caller rebuilds the
    ''' snapshot once at the end.
    ''' </summary>
    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged

        If Not IsListViewUpData Then
            Select Case ListView1.SelectedIndices.Count
                Case 0

                    SelectIndices = {}
                Case 1
                    Me.SelectIndices = {ListView1.SelectedIndices(0)}
                Case Else
                    GetAllSelectIndices()
            End Select
        End If
    End Sub

    Private Sub ListView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.MouseEnter
    End Sub
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' A virtual list reports range selections, such as a shift-click, through this event rather
    ''' than per item, so the same update runs here.
    ''' </summary>
    Private Sub ListView1_VirtualItemsSelectionRangeChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewVirtualItemsSelectionRangeChangedEventArgs) Handles ListView1.VirtualItemsSelectionRangeChanged
        If Not IsListViewUpData Then
            Select Case ListView1.SelectedIndices.Count
                Case 0

                    SelectIndices = {}
                Case 1
                    Me.SelectIndices = {ListView1.SelectedIndices(0)}
                Case Else
                    GetAllSelectIndices()
            End Select
        End If
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        Dim SortIndex As Integer = e.Column
        RaiseEvent ColumnClick(Me, SortIndex) '讓使用繼承者可以根據此事件得知此欄位索引

        If _IsClickColumnSort Then
            If DataItem.ShowItemCount > 0 AndAlso DataItem.Column.Count > 0 Then

                ' The selection is cleared first, because after the sort the display indices point
                ' at different rows.
                SelectedClear()

                Dim SelectRowID, TopIndex As Integer
                SelectRowID = -1
                TopIndex = -1
                If SelectIndex > -1 Then
                    SelectRowID = DataItem.ShowItemID(SelectIndex)
                End If

                Dim TmpSortOrder As Windows.Forms.SortOrder
                ' Sorting cycles per column, starting from the clicked column's DataSortOrder: an
                ' unsorted column sorts ascending, ascending turns to descending, and descending
                ' turns back to ascending.
                Select Case DataItem.SourceItem(SortIndex).DataSortOrder
                    Case Windows.Forms.SortOrder.None
                        TmpSortOrder = Windows.Forms.SortOrder.Ascending
                    Case Windows.Forms.SortOrder.Ascending
                        TmpSortOrder = Windows.Forms.SortOrder.Descending
                    Case Else '.Descending
                        TmpSortOrder = Windows.Forms.SortOrder.Ascending
                End Select

                DataItem.Sort(SortIndex, TmpSortOrder)

                ReShowView()
            End If
        End If
    End Sub

    Private Sub ListView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles ListView1.ColumnWidthChanged

        ' Saves width changes into DataItem so that ShowColumns can restore them later. A hidden
        ' column keeps its stored width, so showing it again brings back its old size, but the
        ' event is still raised for it.
        If IsChangeWidth AndAlso Not IsNothing(e) Then
            If DataItem.Column.IsHide(e.ColumnIndex) = False Then
                DataItem.Column.Width(e.ColumnIndex) = ListView1.Columns(e.ColumnIndex).Width
            End If
            RaiseEvent OnChangeColumnWidth(Me, e.ColumnIndex)
        End If
    End Sub
    Private Sub ListView1_ColumnWidthChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs) Handles ListView1.ColumnWidthChanging
        ' A hidden column has its width change cancelled and held at 0, so it cannot be dragged
        ' open. While IsChangeWidth is False, every width change is cancelled.
        If IsChangeWidth AndAlso Not IsNothing(e) Then
            If DataItem.Column.IsHide(e.ColumnIndex) = True Then
                e.NewWidth = 0
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Hiding sets the header width to 0 but keeps the stored width, so showing the column again
    ''' restores it. A header is only touched when one exists at that index.
    ''' </summary>
    Public Property ColumnIsHide(ByVal TmpIndex As Integer) As Boolean
        Get
            Return DataItem.Column.IsHide(TmpIndex)
        End Get
        Set(ByVal value As Boolean)
            DataItem.Column.IsHide(TmpIndex) = value
            If TmpIndex <= ListView1.Columns.Count - 1 Then
                If value = False Then
                    ListView1.Columns.Item(TmpIndex).Width = DataItem.Column.Width(TmpIndex)
                Else
                    ListView1.Columns.Item(TmpIndex).Width = 0
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised with the list itself as sender, not this control, together with the clicked display
    ''' index.
    ''' </summary>
    Public Event OnItemMouseClick(ByVal Sender As Object, ByVal ItemIndex As Integer, ByVal e As System.Windows.Forms.MouseEventArgs)
    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick

        ' The clicked row becomes SelectIndex, so OnSelectChange is raised before
        ' OnItemMouseClick.
        Dim TmpItem As ListViewItem = ListView1.GetItemAt(e.X, e.Y)
        SelectIndex = TmpItem.Index

        Dim TmpIndex As Integer = DataItem.ShowItemID(SelectIndex)
        RaiseEvent OnItemMouseClick(sender, SelectIndex, e)

    End Sub

    Public Sub ListViewFocus()

        ListView1.Focus()
    End Sub
    ''' <summary>
    ''' Writes every source row, ignoring filters and sort, as one line of UTF-16 text. Cell values
    ''' are joined by the separator literal that ListLoad splits on, and null cells are written as
    ''' "" or 0 through IsChangeNull. Nothing is written when there are no rows, no columns or no
    ''' path. Cell text must not contain the separator or a line break, or ListLoad will split it
    ''' differently.
    ''' </summary>
    Public Sub ListSave(ByVal TmpFilePath As String)

        If Me.RowAllCount > 0 AndAlso Me.ColumnCount > 0 AndAlso TmpFilePath <> "" Then

            Dim TmpString As New System.Text.StringBuilder("")
            Dim LineString As String = ""
            Dim I As Integer
            Dim J As Integer
            For I = 0 To Me.RowAllCount - 1
                LineString = ""
                For J = 0 To Me.ColumnCount - 1
                    If LineString <> "" Then
                        LineString += "\~@$^*&%#!\"
                    End If
                    LineString += Me.SourceItem(I, J, True).ToString
                Next
                TmpString.Append(LineString & vbCrLf)
            Next


            Dim ReportFile As New IO.StreamWriter(TmpFilePath, False, System.Text.Encoding.Unicode)
            ' The whole text is trimmed before writing, so the file ends without a final line
            ' break.
            ReportFile.Write(TmpString.ToString.Trim)
            ReportFile.Close()
        End If

    End Sub

    ''' <summary>
    ''' Reads a file written by ListSave into the columns that already exist, since the column count
    ''' comes from the control, not the file. Each non-blank line becomes one row split on the same
    ''' separator. Missing cells become "" and extra cells are dropped. Values arrive as strings and
    ''' are written one column at a time through ColumnAllItemS, and ReMakeListview rebuilds the
    ''' cached items once at the end.
    ''' </summary>
    Public Sub ListLoad(ByVal TmpFilePath As String)

        If IO.File.Exists(TmpFilePath) Then
            Dim ReportFile As New IO.StreamReader(TmpFilePath, System.Text.Encoding.Unicode)
            Dim TmpString As String = ReportFile.ReadToEnd.Trim
            ReportFile.Close()
            If TmpString <> "" Then
                Dim ArrayCommnets() As String = Split(TmpString, vbCrLf)
                Dim UBoundRows As Integer = ArrayCommnets.Length - 1
                Dim UBoundColumns As Integer = Me.ColumnCount - 1
                Dim TmpArray(UBoundRows) As String
                Dim i, j As Integer
                Dim TmpArrayColumn(UBoundColumns) As Object
                For j = 0 To ColumnCount - 1
                    ' Each column gets its own string array sized for every line, blank ones
                    ' included; ReDim Preserve below trims it to the rows actually read. Example:
                    ' 5 lines with one blank give arrays of 5 entries, trimmed to 4.
                    TmpArrayColumn(j) = CType(TmpArray.Clone, Object)
                Next

                Dim RowCount As Integer = -1
                For i = 0 To UBoundRows
                    ArrayCommnets(i) = ArrayCommnets(i).Trim
                    If ArrayCommnets(i) <> "" Then
                        TmpArray = Split(ArrayCommnets(i), "\~@$^*&%#!\")
                        RowCount += 1
                        For j = 0 To UBoundColumns
                            If j < TmpArray.Length Then

                                ' Late-bound indexing writes into the string array held as an
                                ' Object for column j.
                                TmpArrayColumn(j)(RowCount) = TmpArray(j)
                            Else
                                TmpArrayColumn(j)(RowCount) = ""
                            End If
                        Next
                    End If
                Next
                If RowCount > -1 Then

                    ' Auto refresh is turned off so that the ReShowView run by each column
                    ' assignment skips Refresh. The full rebuild happens once in ReMakeListview.
                    IsAutoReShowItem = False
                    For j = 0 To UBoundColumns
                        TmpArray = TmpArrayColumn(j)
                        ' ReDim Preserve reallocates the local array to RowCount + 1 entries
                        ' before a clone of it is handed to the column.
                        ReDim Preserve TmpArray(RowCount)
                        Me.ColumnAllItemS(j) = TmpArray.Clone
                    Next
                    IsAutoReShowItem = True
                    Me.ReMakeListview()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves each requested display row with the cached ListViewItem of its source row, so items
    ''' are shared rather than built per request; this is why the cell setters edit those cached
    ''' items directly. Requests outside the displayed range leave e.Item unset.
    ''' </summary>
    Private Sub ListView1_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs) Handles ListView1.RetrieveVirtualItem
        If DataItem.ShowItemCount > 0 Then
            If e.ItemIndex >= 0 AndAlso e.ItemIndex < DataItem.ShowItemCount Then
                Dim SourceIndex As Object = DataItem.ShowItemID(e.ItemIndex)
                ' CInt turns the Object-typed id back into an index into the cached items.
                e.Item = DataItem.SourceItemListView(CInt(SourceIndex))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list asks for a new range of rows when it scrolls, so this event is used to report the
    ''' new top row. Mono asks before it has laid out a top row, so there may be none yet.
    ''' </summary>
    Private Sub ClassMelnoNor_CacheVirtualItems(ByVal sender As Object, ByVal e As System.Windows.Forms.CacheVirtualItemsEventArgs) Handles ListView1.CacheVirtualItems
        If ListView1.Items.Count > 0 AndAlso ListView1.TopItem IsNot Nothing Then
            RaiseEvent OnTopIndexChange(Me, ListView1.TopItem.Index)
        End If
    End Sub

End Class
