' Keeps a database table in memory column by column, with a separate list of source row numbers
' that decides which rows are shown and in what order. LoadDatabase builds a SELECT from the
' SetSql properties and reads it over a Jet OLE DB connection. It fills one ClassMdbViewDataBase
' per column and one ListViewItem per row. Add, AddColumn and the default property grow the table,
' and the Remove methods shrink it. Filtering, duplicate handling, sorting and the memory methods
' leave the data alone and only rewrite the shown list, which every read by view position goes
' through. Count changes made through the two count properties raise the count events, and
' BeginUpData holds back ShowAll during a batch of changes.
Option Explicit On
Imports System.Data.OleDb
Imports System.ComponentModel

Public Class ClassMdbViewData
    ''' <summary>
    ''' The four comparers are passed to Array.Sort by the sort routines. The two plain ones order
    ''' text keys and get their myComp from ClassSortType.GetCompareInfo whenever SortValue or
    ''' SortStr is set. The two Numeric ones order Double keys. The Reverser pair is used for any
    ''' order other than None and Ascending.
    ''' </summary>
    Private SortReverserIComparer As mySortReverserClass = New mySortReverserClass
    Private SortIComparer As mySortClass = New mySortClass
    Private SortReverserIComparerNumeric As mySortReverserClassNumeric = New mySortReverserClassNumeric
    Private SortIComparerNumeric As mySortClassNumeric = New mySortClassNumeric
    ''' <summary>
    ''' Besides naming the text comparison in use, SortType runs two-key sorts through Sort2, after
    ''' the sort routines set its SortMode and Sort2Mode.
    ''' </summary>
    Public SortType As New ClassSortType
    '存放原始資料
    Public SourceItem() As ClassMdbViewDataBase
    ''' <summary>
    ''' Public field; writing it directly skips OnSourceItemCountChange, which only the
    ''' SourceItemCount property raises.
    ''' </summary>
    Public _SourceItemCount As Integer = 0
    '顯示值編號 實體
    Private _ShowItemId() As Integer = New Integer() {}
    'listview要顯示的項目
    Public SourceItemListView As New List(Of ListViewItem)
    '顯示項目數量
    Public _ShowItemCount As Integer = 0
    ''' <summary>
    ''' True while a batch of updates runs, and ShowAll then leaves the shown list alone. Set it
    ''' through BeginUpData so that ending the batch rebuilds the list.
    ''' </summary>
    Private _BeginUpData As Boolean = False
    ''' <summary>
    ''' Column metadata is kept parallel to SourceItem: position c in Name, NameUpper, Text and
    ''' Width describes SourceItem(c).
    ''' </summary>
    Public Column As New ClassMdbViewDataColumnBase()
    ''' <summary>
    ''' -1 means no filter. Remove reads it to choose between running Filter again and showing every
    ''' row. ShowAll, RemoveAllItem and LoadDatabase reset it.
    ''' </summary>
    Public FilterColumnIndex As Integer = -1
    ''' <summary>
    ''' Pattern text for FilterColumnIndex; its syntax is read in FilterStr. The Sub pair below does
    ''' the same job for SubFilter, which narrows the current shown list instead of starting from
    ''' all rows.
    ''' </summary>
    Public FilterVar As Object = ""
    Public SubFilterColumnIndex As Integer = -1
    Public SubFilterVar As Object = ""
    ''' <summary>
    ''' Column of the last completed sort, or -1. Sort() without arguments, and Remove with an index
    ''' array, sort that column again in its stored DataSortOrder. ShowAll and reloads set it back
    ''' to -1.
    ''' </summary>
    Private LaseSortIndex As Integer = -1
    '尋找相關
    Private FindColumnIndex As Integer = -1
    ''' <summary>
    ''' FindIndex, FindValue and FindData hold one search at a time and are shared by the shown-list
    ''' finds and the source finds. A FindKeep call therefore continues whichever find ran last, in
    ''' that find's index space.
    ''' </summary>
    Private FindIndex As Integer = -1
    Private FindValue As Object = Nothing
    Private FindData As Object() = {}
    '記憶數據
    Private _ShowItemMemory() As Integer = Nothing

    ''' <summary>
    ''' OnShowItemCountChange fires from the ShowItemCount setter, which the ShowItemID setter
    ''' calls, so replacing the shown list notifies with its new length. OnSourceItemCountChange
    ''' fires from the SourceItemCount setter.
    ''' </summary>
    Public Event OnShowItemCountChange(ByVal Sender As Object, ByVal NewCount As Integer)
    Public Event OnSourceItemCountChange(ByVal Sender As Object, ByVal NewAllCount As Integer)


#Region "ClassMdbViewData MDB" '------------------------------------------
    ''' <summary>
    ''' One connection, command and reader serve every query; LoadDatabase opens and closes them
    ''' around each load. Each reader is closed before the next ExecuteReader runs on the same
    ''' connection.
    ''' </summary>
    Private SQLConnection As New OleDbConnection()
    Private SQLCommand As New OleDbCommand()
    Private SQLReader As OleDbDataReader
    ''' <summary>
    ''' Receives the text of the last row-count query built by SqlGetRowSum.
    ''' </summary>
    Public GetSqlStr As String = ""
#End Region '===============================================================

#Region "複製"
    ''' <summary>
    ''' Copies this table's rows, columns, shown list, filter, sort and find state into a new
    ''' object, or into TmpOldData when one is given, and returns the target. Each column is copied
    ''' with its own Clone. The shown-list and FindData arrays are copied with Array.Clone, so
    ''' reordering one object's shown list leaves the other's alone.
    ''' </summary>
    Function Clone(Optional ByRef TmpOldData As ClassMdbViewData = Nothing) As ClassMdbViewData
        Dim i As Integer
        Dim n As Integer
        Dim CloneData As ClassMdbViewData = New ClassMdbViewData
        ' With a target given, its existing state is overwritten field by field instead of a fresh
        ' object being made, so handlers already attached to the target's events stay attached.
        If (Not IsNothing(TmpOldData)) Then
            CloneData = TmpOldData
        End If
        CloneData.SortType.Type = Me.SortType.Type
        CloneData.SortIComparer.myComp = Me.SortIComparer.myComp
        CloneData.SortReverserIComparer.myComp = Me.SortReverserIComparer.myComp
        ' A Nothing SourceItem is carried over as Nothing; otherwise the target gets a new array
        ' of the same length holding a Clone of each column.
        If Not IsNothing(Me.SourceItem) Then
            n = Me.SourceItem.Length - 1
            ReDim CloneData.SourceItem(n)
            For i = 0 To n
                CloneData.SourceItem(i) = Me.SourceItem(i).Clone
            Next
        Else
            CloneData.SourceItem = Nothing
        End If
        ' These assignments go to the fields directly, so the target raises neither count event
        ' during the copy. The snapshot saved by ShowItemMemory is not part of the copy.
        CloneData._SourceItemCount = Me._SourceItemCount
        CloneData._ShowItemId = CType(Me._ShowItemId.Clone(), Integer())
        CloneData._ShowItemCount = Me._ShowItemCount
        CloneData.Column = Me.Column.Clone
        CloneData.FilterColumnIndex = Me.FilterColumnIndex
        ' FilterVar, SubFilterVar and FindValue are Object references, so both objects share the
        ' same instances after the copy.
        CloneData.FilterVar = Me.FilterVar
        CloneData.SubFilterColumnIndex = Me.SubFilterColumnIndex
        CloneData.SubFilterVar = Me.SubFilterVar
        CloneData.LaseSortIndex = Me.LaseSortIndex
        CloneData.FindColumnIndex = Me.FindColumnIndex
        CloneData.FindIndex = Me.FindIndex
        CloneData.FindValue = Me.FindValue
        CloneData.FindData = CType(Me.FindData.Clone(), Object())
        ' The target's cached list items belong to its old rows.
        CloneData.MakekListViewItems()
        Return CloneData
    End Function
#End Region

#Region "排序第一順序條件" '------------------------------------------
    ''' <summary>
    ''' Setting the primary sort kind stores it in SortType and refreshes both text comparers from
    ''' ClassSortType.GetCompareInfo, so the next text sort uses the new comparison; the numeric
    ''' comparers are not touched.
    ''' </summary>
    Property SortValue() As ClassSortType.TypeEnum
        Get
            Return Me.SortType.Type
        End Get
        Set(ByVal NewType As ClassSortType.TypeEnum)
            Me.SortType.Type = NewType
            SortReverserIComparer.myComp = ClassSortType.GetCompareInfo(CInt(SortType.Type))
            SortIComparer.myComp = ClassSortType.GetCompareInfo(CInt(SortType.Type))
        End Set
    End Property

    ''' <summary>
    ''' Setting the kind by caption stores it in SortType.TypeStr, then refreshes the text comparers
    ''' from SortType.Type as it stands after that assignment.
    ''' </summary>
    Property SortStr() As String
        Get
            Return Me.SortType.TypeStr
        End Get
        Set(ByVal NewCapt As String)
            Me.SortType.TypeStr = NewCapt
            SortReverserIComparer.myComp = ClassSortType.GetCompareInfo(CInt(SortType.Type))
            SortIComparer.myComp = ClassSortType.GetCompareInfo(CInt(SortType.Type))
        End Set
    End Property

    ReadOnly Property GetSortNames() As String()
        Get
            Return Me.SortType.TypeNames
        End Get
    End Property

    ReadOnly Property GetSortValues() As Integer()
        Get
            Return Me.SortType.TypeValues
        End Get
    End Property
#End Region '排序第一順序條件 =========================================================

#Region "所有項目數量"
    ''' <summary>
    ''' The setter raises OnSourceItemCountChange on every assignment, even an unchanged value, and
    ''' resizes no column array.
    ''' </summary>
    Property SourceItemCount() As Integer
        Get
            Return Me._SourceItemCount
        End Get
        Set(ByVal NewCouont As Integer)
            Me._SourceItemCount = NewCouont
            RaiseEvent OnSourceItemCountChange(Me, Me._SourceItemCount)
        End Set
    End Property
#End Region

#Region "目前顯示項目的編號位置"
    ''' <summary>
    ''' The getter returns the stored array itself, so a caller that edits it changes the shown list
    ''' without any event. The setter keeps the array it is given, not a copy.
    ''' </summary>
    Property ShowItemID() As Integer()
        Get
            Return Me._ShowItemId
        End Get
        Set(ByVal TmpShowItemId As Integer())
            Me._ShowItemId = TmpShowItemId
            ' Nothing and zero-length input both become a fresh empty array, so later code can
            ' read _ShowItemId.Length without a Nothing check.
            If Not IsNothing(Me._ShowItemId) Then
                If Me._ShowItemId.Length < 1 Then
                    Me._ShowItemId = New Integer() {}
                End If
            Else
                Me._ShowItemId = New Integer() {}
            End If
            ' Keeps the count equal to the array length and raises OnShowItemCountChange; this is
            ' the usual way the shown count changes.
            Me.ShowItemCount = Me._ShowItemId.Length
        End Set
    End Property
#End Region

#Region "顯示項目的數量"
    ''' <summary>
    ''' Only stores the number and raises OnShowItemCountChange. _ShowItemId is not resized, so
    ''' callers that set the count directly must resize the array themselves, as the Remove methods
    ''' do.
    ''' </summary>
    Property ShowItemCount() As Integer
        Get
            Return Me._ShowItemCount
        End Get
        Set(ByVal NewCouont As Integer)
            Me._ShowItemCount = NewCouont
            RaiseEvent OnShowItemCountChange(Me, Me._ShowItemCount)
        End Set
    End Property
#End Region

#Region "更新資料操作開始或結束時設定,避免不必要更新"
    ''' <summary>
    ''' Brackets a batch: set True before many changes and False afterwards. Only the change from
    ''' True to False triggers a ShowAll. Setting False while already False, or True again, only
    ''' stores the value.
    ''' </summary>
    Public Property BeginUpData() As Boolean
        Get
            Return Me._BeginUpData
        End Get
        Set(ByVal NewVal As Boolean)
            If Me._BeginUpData = True Then
                If NewVal = False Then '操作完結
                    ' The flag is cleared before ShowAll because ShowAll rebuilds the shown list
                    ' only when _BeginUpData is False.
                    Me._BeginUpData = NewVal
                    Me.ShowAll()
                End If
            End If
            Me._BeginUpData = NewVal
        End Set
    End Property
#End Region

#Region "產生ListViewItem"
    ''' <summary>
    ''' Rebuilds SourceItemListView with one ListViewItem per source row, in source order, so
    ''' position r matches source row r. The first column's text becomes the item text and each
    ''' further column adds a subitem; DBNull and Nothing become empty text. With no rows the list
    ''' is simply left empty.
    ''' </summary>
    Sub MakekListViewItems()
        SourceItemListView.Clear()
        Dim i As Integer = Me.SourceItemCount - 1
        If i >= 0 Then
            If Me.SourceItemCount > 0 Then
                Dim TmpAddItems(i) As ListViewItem
                Dim i2 As Integer
                Dim y As Integer
                y = Me.Column.Count - 1
                For i2 = 0 To i
                    ' Values are turned into text with ToString. For example, a row holding 12 and
                    ' "ab" in two columns gives an item "12" with one subitem "ab".
                    If IsDBNull(Me.SourceItem(0).Data(i2)) OrElse IsNothing(SourceItem(0).Data(i2)) Then
                        TmpAddItems(i2) = New ListViewItem("")
                    Else
                        TmpAddItems(i2) = New ListViewItem(Me.SourceItem(0).Data(i2).ToString)
                    End If
                    If Me.Column.Count > 1 Then
                        For j As Integer = 1 To y
                            If IsDBNull(Me.SourceItem(j).Data(i2)) OrElse IsNothing(Me.SourceItem(j).Data(i2)) Then
                                TmpAddItems(i2).SubItems.Add("")
                            Else
                                TmpAddItems(i2).SubItems.Add(Me.SourceItem(j).Data(i2).ToString)
                            End If
                        Next
                    End If

                Next
                SourceItemListView.AddRange(TmpAddItems)
            End If
        End If
    End Sub
#End Region

#Region "移去所有項目"
    ''' <summary>
    ''' Empties the data and the shown list but keeps the columns, and clears the filter and sort
    ''' marks. OnShowItemCountChange fires twice, once through ShowItemID and once when the count is
    ''' set to 0 below.
    ''' </summary>
    Sub RemoveAllItem()
        Me.FilterColumnIndex = -1
        Me.LaseSortIndex = -1
        Dim i As Integer
        ' Expects SourceItem to have at least Column.Count entries. Each column's Data becomes a
        ' zero-length array, not Nothing.
        For i = 0 To Me.Column.Count - 1
            Me.SourceItem(i).Data = New Object() {}
        Next
        Me.ShowItemID = New Integer() {}
        Me.SourceItemCount = 0
        Me.ShowItemCount = 0
        Me.SourceItemListView.Clear()
    End Sub

#End Region

#Region "讀取資料庫數據"
    ''' <summary>
    ''' Reloads columns and rows from the database and returns "" on success or an error message.
    ''' Captions and widths given to the old columns are kept for new columns whose upper-case name
    ''' sits at the same position. With IsOnlyColumnName True, only the column layout is read and no
    ''' rows.
    ''' </summary>
    Function LoadDatabase(Optional ByVal IsOnlyColumnName As Boolean = False) As String
        Dim i As Integer
        Dim TmpStr As String = ""
        ' The old names, captions and widths are copied out first because SqlGetAllData clears
        ' Column before refilling it.
        Dim TmpCount As Integer = Me.Column.Count
        Dim TmpNameUpper As String() = New String() {}
        Dim TmpText As String() = New String() {}
        Dim TmpWidth As Integer() = New Integer() {}
        If TmpCount > 0 Then
            ReDim TmpNameUpper(TmpCount - 1)
            ReDim TmpText(TmpCount - 1)
            ReDim TmpWidth(TmpCount - 1)
            For i = 0 To TmpCount - 1
                TmpNameUpper(i) = Me.Column.NameUpper(i)
                TmpText(i) = Me.Column.Text(i)
                TmpWidth(i) = Me.Column.Width(i)
            Next
        End If
        ' Counts are reset before connecting, so a load that fails still reports zero rows and
        ' zero shown rows.
        Me.Column.Count = 0
        Me.ShowItemCount = 0
        Me.SourceItemCount = 0
        Me.FilterColumnIndex = -1

        ' Without both a database path and a table name, nothing is read and a fixed message is
        ' returned.
        If Me.SetSqlSource <> "" AndAlso Me.SetSqlTable <> "" Then
            TmpStr = SqlOpen()

            If TmpStr = "" Then
                Dim TMPSQLCount As Integer = 1
                Try
                    TMPSQLCount = Me.SqlGetAllData(IsOnlyColumnName)
                Catch e As Exception
                    ' An error while running the queries or reading rows is returned as its
                    ' message; the connection is still closed below.
                    TmpStr = e.Message
                End Try
            End If
            SqlClose()
            ' Restoring is by position. If the old columns were ID, NAME and the new read returns
            ' ID, AGE, NAME, only ID gets its old caption and width back, because NAME moved from
            ' position 1 to 2.
            If TmpCount > 0 AndAlso Me.Column.Count > 0 Then
                For i = 0 To Me.Column.Count - 1
                    If i < TmpCount Then
                        If Me.Column.NameUpper(i) = TmpNameUpper(i) Then
                            Me.Column.Text(i) = TmpText(i)
                            Me.Column.Width(i) = TmpWidth(i)
                        End If
                    End If
                Next
            End If
        Else
            TmpStr = "Don't Have SourceStr Or TableStr"
        End If
        Return TmpStr
    End Function
#End Region

#Region "瀏覽取值"

#Region "1.取值"
#Region "1.1.傳入所有行編號(目前值)及欄名"
    ''' <summary>
    ''' Reads a cell by source row number and column name. The name is upper-cased and matched
    ''' against Column.NameUpper, so letter case does not matter but surrounding spaces do. An
    ''' unknown name shows a message box and returns an empty string instead of throwing.
    ''' </summary>
    Function GetSourceItemValue(ByVal TmpRow As Integer, ByVal TmpColumnName As String) As Object
        Dim TmpIndex As Integer = Array.IndexOf(Column.NameUpper, TmpColumnName.ToUpper)
        If TmpIndex > -1 Then
            Return SourceItem(TmpIndex).Data(TmpRow)
        Else
            MsgBox("ColumnName Error")
            Return ""
        End If
    End Function
#End Region
#End Region

#End Region

#Region "顯示項目"
#Region "取得瀏覽"
#Region "1.傳入瀏覽行號及欄名"
    ''' <summary>
    ''' Same lookup as GetSourceItemValue, but TmpRow is a position in the shown list and is first
    ''' turned into its source row through _ShowItemId. With shown list {5, 2}, row 1 reads source
    ''' row 2.
    ''' </summary>
    Function GetShowItemView(ByVal TmpRow As Integer, ByVal TmpColumnName As String) As Object
        Dim TmpIndex As Integer = Array.IndexOf(Column.NameUpper, TmpColumnName.ToUpper)
        If TmpIndex > -1 Then
            Dim TmpID As Integer = Me._ShowItemId(TmpRow)
            Return SourceItem(TmpIndex).Data(TmpID)
        Else
            MsgBox("ColumnName Error")
            Return ""
        End If
    End Function
#End Region
#Region "2.傳入瀏覽行號及欄編號"
    ''' <summary>
    ''' The column is given by index. An index outside 0 to Column.Count - 1 shows a message box and
    ''' returns an empty string. TmpRow is not range-checked against the shown count.
    ''' </summary>
    Function GetShowItemView(ByVal TmpRow As Integer, ByVal TmpColumnIndex As Integer) As Object
        If TmpColumnIndex > -1 AndAlso TmpColumnIndex < Column.Count Then
            Dim TmpID As Integer = Me._ShowItemId(TmpRow)
            Return SourceItem(TmpColumnIndex).Data(TmpID)
        Else
            MsgBox("ColumnIndex Error")
            Return ""
        End If
    End Function
#End Region
#End Region
#End Region

#Region "SHOW尋找相關"
#Region "傳入 欄別索引,尋找的值,從瀏覽的第幾項開始,傳回瀏覽項目找到的值目,沒找到回傳-1"
    ''' <summary>
    ''' Searches one column over the shown rows and returns the shown position of the first match at
    ''' or after TmpStarIndex, or -1. Matching uses Array.IndexOf, so values are compared with
    ''' Equals, and a boxed Integer 5 does not match a Double 5. A DBNull value, an empty view, a
    ''' bad column or a start past the end gives -1, though the column and value are still recorded.
    ''' </summary>
    Function FindShowItem(ByVal TmpColumnIndex As Integer, ByVal TmpValue As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer
        Me.FindIndex = -1
        Me.FindColumnIndex = TmpColumnIndex
        Me.FindValue = TmpValue
        If Me.ShowItemCount > 0 AndAlso TmpColumnIndex > -1 AndAlso TmpColumnIndex < Me.Column.Count AndAlso IsDBNull(TmpValue) = False AndAlso TmpStarIndex < ShowItemCount Then
            Dim i As Integer = Me._ShowItemId.Length - 1
            Dim x As Integer
            Dim y As Integer
            ' FindData gets one slot per shown position. Slots before the start index stay Nothing
            ' and are never searched, because IndexOf starts at the same index. Example: shown
            ' list {4, 1, 7} with values A, B, A gives FindData {A, B, A} and a result of 0;
            ' FindKeepShowItem then returns 2, then -1.
            ReDim Me.FindData(i)
            For x = TmpStarIndex To i
                y = Me._ShowItemId(x)
                Me.FindData(x) = Me.SourceItem(TmpColumnIndex).Data(y)
            Next
            Me.FindIndex = Array.IndexOf(FindData, TmpValue, TmpStarIndex)
        End If
        Return Me.FindIndex
    End Function
#End Region

#Region "傳入 繼續從目前項目中尋找的值目,傳回瀏覽項目找到的值目,沒找到回傳-1"
    ''' <summary>
    ''' Continues the last search from the slot after FindIndex in the saved FindData snapshot, so
    ''' rows changed, filtered or sorted since the find are not seen. Once a search returns -1, it
    ''' stays -1 until a new Find call.
    ''' </summary>
    Function FindKeepShowItem() As Integer
        If Me.FindData.Length > 0 AndAlso Me.FindIndex > -1 Then
            Me.FindIndex = Array.IndexOf(Me.FindData, Me.FindValue, Me.FindIndex + 1)
        End If
        Return Me.FindIndex
    End Function
#End Region
#End Region

#Region "顯示所有原始項目相關"
#Region "傳入 欄別索引,尋找的值,從原始資料的第幾項開始,傳回瀏覽項目找到的值目,沒找到回傳-1"
    ''' <summary>
    ''' Like FindShowItem, but over every source row regardless of the shown list, and the result is
    ''' a source row number. The whole column is copied into FindData, and FindKeepSourceItem
    ''' searches that copy.
    ''' </summary>
    Function FindSourceItem(ByVal TmpColumnIndex As Integer, ByVal TmpValue As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer
        Me.FindIndex = -1
        Me.FindColumnIndex = TmpColumnIndex
        Me.FindValue = TmpValue
        If Me.SourceItemCount > 0 AndAlso TmpColumnIndex > -1 AndAlso TmpColumnIndex < Me.Column.Count AndAlso IsDBNull(TmpValue) = False Then
            Me.FindData = CType(Me.SourceItem(TmpColumnIndex).Data.Clone, Object())
            Me.FindIndex = Array.IndexOf(FindData, TmpValue, TmpStarIndex)
        End If
        Return Me.FindIndex
    End Function
#End Region

#Region "傳入 繼續從原始項目中尋找的值目,傳回瀏覽項目找到的值目,沒找到回傳-1"
    ''' <summary>
    ''' Same continuation as FindKeepShowItem. Both read the same FindData and FindIndex, so the
    ''' result is a shown position or a source row number depending on which Find ran last.
    ''' </summary>
    Function FindKeepSourceItem() As Integer
        If Me.FindData.Length > 0 AndAlso Me.FindIndex > -1 Then
            Me.FindIndex = Array.IndexOf(Me.FindData, Me.FindValue, Me.FindIndex + 1)
        End If
        Return Me.FindIndex
    End Function
#End Region
#End Region

#Region "記憶相關"
    ''' <summary>
    ''' Saves a copy of the shown list so that ShowItemReturnMemory can later bring back this filter
    ''' and order. The saved entries are source row numbers; rows removed after saving renumber
    ''' later rows, and the saved numbers are not adjusted.
    ''' </summary>
    Sub ShowItemMemory()
        _ShowItemMemory = CType(Me._ShowItemId.Clone, Integer())
    End Sub
    ''' <summary>
    ''' Restores a copy of the snapshot, so the same snapshot can be restored again; nothing happens
    ''' if nothing was saved. The restore goes through ShowItemID and so raises the shown-count
    ''' event.
    ''' </summary>
    Sub ShowItemReturnMemory()
        If Not IsNothing(Me._ShowItemMemory) Then
            Me.ShowItemID = CType(Me._ShowItemMemory.Clone, Integer())
        End If
    End Sub
#End Region

#Region "顯示所有項目"
    ''' <summary>
    ''' Shows every source row in source order and clears the filter and sort marks. During a
    ''' BeginUpData batch only the marks are cleared, and the shown list is rebuilt when the batch
    ''' ends.
    ''' </summary>
    Sub ShowAll()
        Me.FilterColumnIndex = -1
        Me.LaseSortIndex = -1
        If Me._BeginUpData = False Then
            Me.ShowItemID = Me.GetSourceAllID()
        End If
    End Sub

    ''' <summary>
    ''' Returns {0, 1, ..., SourceItemCount - 1}. With three rows that is {0, 1, 2}; with none the
    ''' upper bound is -1, which gives a zero-length array.
    ''' </summary>
    Private Function GetSourceAllID() As Integer()
        Dim i As Integer = Me.SourceItemCount - 1
        Dim x As Integer
        Dim RetInt(i) As Integer
        For x = 0 To i
            RetInt(x) = x
        Next
        Return RetInt
    End Function
#End Region

#Region "過濾資料庫"
    ''' <summary>
    ''' Applies FilterVar to FilterColumnIndex over all source rows. With no rows the shown list is
    ''' emptied, and with index -1 every row is shown. An index outside the columns leaves the shown
    ''' list as it was.
    ''' </summary>
    Sub Filter()
        If Me.SourceItemCount > 0 Then
            If Me.FilterColumnIndex = -1 Then
                Me.ShowAll()
            Else
                If Me.FilterColumnIndex >= 0 AndAlso Me.FilterColumnIndex < Me.Column.Count AndAlso Me.Column.Count > 0 Then
                    ' Both cases pass the same text to FilterStr, which detects ranges itself for
                    ' each comma-separated term, so "5-10" is read as a numeric range either way.
                    Dim TmpTypeStr As String = Me.FilterVar.GetType.ToString
                    Dim TmpArray() As String, TmpFilterStr As String
                    TmpFilterStr = CStr(FilterVar)
                    TmpArray = TmpFilterStr.Split(New Char() {CType("-", Char)})
                    If TmpArray.Length = 2 Then
                        If IsNumeric(TmpArray(0)) AndAlso IsNumeric(TmpArray(1)) Then
                            TmpTypeStr = "NumericRegin"
                        End If
                    End If
                    Select Case TmpTypeStr
                        Case "NumericRegin"
                            FilterStr(Me.FilterColumnIndex, Me.FilterVar.ToString)
                        Case Else
                            FilterStr(Me.FilterColumnIndex, Me.FilterVar.ToString)

                    End Select
                End If
            End If
        Else
            Me.ShowItemID = New Integer() {}
        End If
    End Sub

    ''' <summary>
    ''' Builds the shown list by testing every source row of one column against a pattern. The
    ''' pattern is upper-cased and split on commas, and a row is kept when any term matches, so
    ''' "A*,*Z" keeps values starting with A or ending with Z. Both sides are upper-cased, so
    ''' matching ignores case; the cell text is not trimmed. The result lists source rows in source
    ''' order, so an earlier sort order is lost.
    ''' </summary>
    Private Sub FilterStr(ByVal TmpColumnIndex As Integer, ByVal TmpFilterStr As String)
        TmpFilterStr = TmpFilterStr.ToUpper
        Dim TmpTextUpper As String = ""
        Dim TmpArray() As String = TmpFilterStr.Split(New Char() {CType(",", Char)})
        Dim ArrayNum As Integer = TmpArray.Length - 1
        Dim SearchTypeList() As Integer
        Dim TmpShowItemId() As Integer
        Dim TmpIsFind As Boolean = False
        Dim TmpIsOutAllShow As Boolean = False
        Dim TmpMaxID As Integer = -1
        Dim v As Integer
        Dim x As Integer
        ' The filter starts from all source rows, not from the current shown list; SubFilterStr is
        ' the variant that narrows the shown list.
        Dim NowShowItemMax As Integer = Me.SourceItemCount - 1
        ReDim TmpShowItemId(NowShowItemMax)
        ReDim SearchTypeList(ArrayNum)
        Dim TmpDoubleMax() As Double = New Double(ArrayNum) {}
        Dim TmpDoubleMin() As Double = New Double(ArrayNum) {}
        '全面處理TmpArray
        For v = 0 To ArrayNum
            ' Term kinds: 0 exact, 1 starts with, 2 ends with, 3 contains (matched by Case Else
            ' below), 4 same length, 5 numeric range. An empty term stays exact and so matches
            ' empty cells. The pattern "A," keeps cells equal to A or empty, and an empty pattern
            ' keeps only empty cells.
            TmpArray(v) = TmpArray(v).Trim
            SearchTypeList(v) = 0
            ' A lone * as any term shows every row, whatever the other terms say.
            If TmpArray(v) = "*" Then
                TmpIsOutAllShow = True
            ElseIf TmpArray(v) = "" Then
                '空值
            ElseIf TmpArray(v).Substring(0, 1) = "?" OrElse TmpArray(v).Substring(0, 1) = "？" Then
                ' A term starting with ? or the full-width ？ keeps values of the same length as
                ' the whole term. The term's characters are not compared at all, so "???" and
                ' "?AB" both keep every three-character value.
                SearchTypeList(v) = 4
            ElseIf TmpArray(v).Length > 1 Then
                ' "a-b" with two numeric parts becomes an inclusive range. A bound with its own
                ' minus sign, as in "-5-3", splits into three parts and is not treated as a range.
                Dim RegionArray() As String = TmpArray(v).Split(New Char() {CType("-", Char)})
                If RegionArray.Length = 2 Then
                    If IsNumeric(RegionArray(0)) AndAlso IsNumeric(RegionArray(1)) Then
                        SearchTypeList(v) = 5
                        TmpDoubleMin(v) = Convert.ToDouble(RegionArray(0))
                        TmpDoubleMax(v) = Convert.ToDouble(RegionArray(1))
                        ' Reversed bounds are swapped, so "10-5" keeps values from 5 to 10.
                        If TmpDoubleMin(v) > TmpDoubleMax(v) Then
                            TmpDoubleMax(v) = TmpDoubleMin(v)
                            TmpDoubleMin(v) = Convert.ToDouble(RegionArray(1))
                        End If
                    End If
                End If
                ' Only longer terms that are not ranges get star handling; the stars are stripped
                ' so that only the remaining text is compared.
                If SearchTypeList(v) = 0 Then
                    If TmpArray(v).Substring(0, 1) = "*" AndAlso TmpArray(v).Substring(TmpArray(v).Length - 1, 1) = "*" Then
                        SearchTypeList(v) = 3
                        ' "**" leaves nothing between the stars and, like a lone *, shows every
                        ' row.
                        If TmpArray(v).Length = 2 Then
                            TmpIsOutAllShow = True
                        Else
                            TmpArray(v) = TmpArray(v).Substring(1, TmpArray(v).Length - 2)
                        End If

                    ElseIf TmpArray(v).Substring(0, 1) = "*" Then
                        SearchTypeList(v) = 2
                        TmpArray(v) = TmpArray(v).Substring(1, TmpArray(v).Length - 1)
                    ElseIf TmpArray(v).Substring(TmpArray(v).Length - 1, 1) = "*" Then
                        SearchTypeList(v) = 1
                        TmpArray(v) = TmpArray(v).Substring(0, TmpArray(v).Length - 1)
                    End If
                End If
            End If

        Next
        ' Show-all goes through ShowAll, which also clears FilterColumnIndex and the sort mark, so
        ' the next Remove will not run this filter again.
        If TmpIsOutAllShow = True Then
            Me.ShowAll()
        Else
            Dim TmpFirstIndex As Integer = -1
            Dim TmpDoubleValue As Double = 0
            For x = 0 To NowShowItemMax
                TmpIsFind = False
                ' Nothing becomes empty text, and DBNull.ToString also gives empty text, so both
                ' match an empty term.
                If Not IsNothing(Me.SourceItem(TmpColumnIndex).Data(x)) Then
                    TmpTextUpper = Me.SourceItem(TmpColumnIndex).Data(x).ToString.ToUpper
                Else
                    TmpTextUpper = ""
                End If
                For v = 0 To ArrayNum
                    Select Case SearchTypeList(v)
                        Case 0 '完全相同
                            If TmpTextUpper = TmpArray(v) Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case 1 'HEAD
                            If TmpTextUpper.IndexOf(TmpArray(v)) = 0 Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case 2 'TAIL
                            ' The last occurrence must sit at the very end. With value "ABCBC" and
                            ' term "BC", LastIndexOf gives 3, and 5 - 2 = 3, so the row matches.
                            TmpFirstIndex = TmpTextUpper.LastIndexOf(TmpArray(v))
                            If TmpFirstIndex > -1 Then
                                If TmpFirstIndex = TmpTextUpper.Length - TmpArray(v).Length Then
                                    TmpIsFind = True
                                    GoTo GoEndIsFind
                                End If
                            End If
                        Case 4 '字數相同
                            If TmpTextUpper.Length = TmpArray(v).Length Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case 5 '數字範圍
                            ' Non-numeric cells count as 0 in a range, so "0-10" also keeps text
                            ' and empty cells while "1-10" does not.
                            If IsNumeric(TmpTextUpper) Then
                                TmpDoubleValue = Convert.ToDouble(TmpTextUpper)
                            Else
                                TmpDoubleValue = 0
                            End If
                            If TmpDoubleValue >= TmpDoubleMin(v) AndAlso TmpDoubleValue <= TmpDoubleMax(v) Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case Else '包含
                            If TmpTextUpper.IndexOf(TmpArray(v)) >= 0 Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If


                    End Select
                Next
' The first matching term jumps here, so the remaining terms for that row are skipped.
GoEndIsFind:
                If TmpIsFind = True Then
                    TmpMaxID += 1
                    TmpShowItemId(TmpMaxID) = x
                End If
            Next
            ' The work array was sized for every row. It is cut to the matches, or to zero length
            ' when none matched, before being stored.
            If TmpMaxID > -1 Then
                ReDim Preserve TmpShowItemId(TmpMaxID)
            Else
                ReDim TmpShowItemId(-1)
            End If
            Me.ShowItemID = TmpShowItemId
        End If
    End Sub
#End Region

#Region "次過濾目前項目"
    ''' <summary>
    ''' Narrows the current shown list using SubFilterVar on SubFilterColumnIndex. An empty shown
    ''' list is set empty again, which still raises the shown-count event. A column index out of
    ''' range leaves the list unchanged.
    ''' </summary>
    Sub SubFilter()
        If Me.ShowItemCount > 0 Then
            If Me.SubFilterColumnIndex >= 0 AndAlso Me.SubFilterColumnIndex < Me.Column.Count AndAlso Me.Column.Count > 0 Then
                Dim TmpTypeStr As String = Me.SubFilterVar.GetType.ToString
                Select Case TmpTypeStr
                    Case Else
                        SubFilterStr(Me.SubFilterColumnIndex, Me.SubFilterVar.ToString)

                End Select
            End If
        Else
            Me.ShowItemID = New Integer() {}
        End If
    End Sub

    ''' <summary>
    ''' Parses terms the same way as FilterStr, but tests only the rows in the current shown list
    ''' and keeps them in their current order, so a sorted view stays sorted after narrowing.
    ''' </summary>
    Private Sub SubFilterStr(ByVal TmpColumnIndex As Integer, ByVal TmpFilterStr As String)
        TmpFilterStr = TmpFilterStr.ToUpper
        Dim TmpTextUpper As String = ""
        Dim TmpArray() As String = TmpFilterStr.Split(New Char() {CType(",", Char)})
        Dim ArrayNum As Integer = TmpArray.Length - 1
        Dim SearchTypeList() As Integer
        Dim TmpShowItemId() As Integer
        Dim TmpIsFind As Boolean = False
        Dim TmpIsOutAllShow As Boolean = False
        Dim TmpMaxID As Integer = -1
        Dim v As Integer
        Dim x As Integer
        ' The scan runs over shown positions 0 to ShowItemCount - 1 and keeps the source row
        ' numbers taken from _ShowItemId.
        Dim NowShowItemMax As Integer = Me.ShowItemCount - 1
        ReDim TmpShowItemId(NowShowItemMax)
        Dim TmpDoubleMax() As Double = New Double(ArrayNum) {}
        Dim TmpDoubleMin() As Double = New Double(ArrayNum) {}
        ReDim SearchTypeList(ArrayNum)
        '全面處理TmpArray
        For v = 0 To ArrayNum
            TmpArray(v) = TmpArray(v).Trim
            SearchTypeList(v) = 0
            If TmpArray(v) = "*" Then
                TmpIsOutAllShow = True
            ElseIf TmpArray(v) = "" Then
                '空值
            ElseIf TmpArray(v).Substring(0, 1) = "?" OrElse TmpArray(v).Substring(0, 1) = "？" Then
                SearchTypeList(v) = 4
            ElseIf TmpArray(v).Length > 1 Then
                Dim RegionArray() As String = TmpArray(v).Split(New Char() {CType("-", Char)})
                If RegionArray.Length = 2 Then
                    If IsNumeric(RegionArray(0)) AndAlso IsNumeric(RegionArray(1)) Then
                        SearchTypeList(v) = 5
                        TmpDoubleMin(v) = Convert.ToDouble(RegionArray(0))
                        TmpDoubleMax(v) = Convert.ToDouble(RegionArray(1))
                        If TmpDoubleMin(v) > TmpDoubleMax(v) Then
                            TmpDoubleMax(v) = TmpDoubleMin(v)
                            TmpDoubleMin(v) = Convert.ToDouble(RegionArray(1))
                        End If
                    End If
                End If
                If TmpArray(v).Substring(0, 1) = "*" AndAlso TmpArray(v).Substring(TmpArray(v).Length - 1, 1) = "*" Then
                    SearchTypeList(v) = 3
                    If TmpArray(v).Length = 2 Then
                        TmpIsOutAllShow = True
                    Else
                        TmpArray(v) = TmpArray(v).Substring(1, TmpArray(v).Length - 2)
                    End If

                ElseIf TmpArray(v).Substring(0, 1) = "*" Then
                    SearchTypeList(v) = 2
                    TmpArray(v) = TmpArray(v).Substring(1, TmpArray(v).Length - 1)
                ElseIf TmpArray(v).Substring(TmpArray(v).Length - 1, 1) = "*" Then
                    SearchTypeList(v) = 1
                    TmpArray(v) = TmpArray(v).Substring(0, TmpArray(v).Length - 1)
                End If

            End If
        Next
        ' A show-all term (* or **) leaves the shown list untouched here, unlike FilterStr, which
        ' resets to all rows.
        If Me.ShowItemCount > 0 AndAlso TmpIsOutAllShow = False Then
            Dim TmpFirstIndex As Integer = -1
            Dim TmpItemIndex As Integer = 0
            Dim TmpDoubleValue As Double = 0
            For x = 0 To NowShowItemMax
                ' Example: shown list {7, 2, 9} with values AB, X, ABC and pattern "AB*" keeps {7,
                ' 9} in that order.
                TmpItemIndex = Me._ShowItemId(x)
                TmpIsFind = False
                If Not IsNothing(Me.SourceItem(TmpColumnIndex).Data(TmpItemIndex)) Then
                    TmpTextUpper = Me.SourceItem(TmpColumnIndex).Data(TmpItemIndex).ToString.ToUpper
                Else
                    TmpTextUpper = ""
                End If
                For v = 0 To ArrayNum
                    Select Case SearchTypeList(v)
                        Case 0 '完全相同
                            If TmpTextUpper = TmpArray(v) Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case 1 'HEAD
                            If TmpTextUpper.IndexOf(TmpArray(v)) = 0 Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case 2 'TAIL
                            TmpFirstIndex = TmpTextUpper.LastIndexOf(TmpArray(v))
                            If TmpFirstIndex > -1 Then
                                If TmpFirstIndex = TmpTextUpper.Length - TmpArray(v).Length Then
                                    TmpIsFind = True
                                    GoTo GoEndIsFind
                                End If
                            End If
                        Case 4 '字數相同
                            If TmpTextUpper.Length = TmpArray(v).Length Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case 5 '數字範圍
                            If IsNumeric(TmpTextUpper) Then
                                TmpDoubleValue = Convert.ToDouble(TmpTextUpper)
                            Else
                                TmpDoubleValue = 0
                            End If
                            If TmpDoubleValue >= TmpDoubleMin(v) AndAlso TmpDoubleValue <= TmpDoubleMax(v) Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If
                        Case Else '包含
                            If TmpTextUpper.IndexOf(TmpArray(v)) >= 0 Then
                                TmpIsFind = True
                                GoTo GoEndIsFind
                            End If


                    End Select
                Next
GoEndIsFind:
                If TmpIsFind = True Then
                    TmpMaxID += 1
                    TmpShowItemId(TmpMaxID) = TmpItemIndex
                End If
            Next
            If TmpMaxID > -1 Then
                ReDim Preserve TmpShowItemId(TmpMaxID)
            Else
                ReDim TmpShowItemId(-1)
            End If
            Me.ShowItemID = TmpShowItemId
        End If
    End Sub
#End Region


#Region "隱藏 目前項目 重複项"
    ''' <summary>
    ''' Keeps one shown row per distinct upper-cased value of a column and drops the rest. The
    ''' result is ordered by that value's text, not by the previous shown order. A bad column index
    ''' shows an error box, and with fewer than two shown rows nothing changes.
    ''' </summary>
    Sub HideDuplicate(ByVal TmpColumnIndex As Integer)
        If TmpColumnIndex > Me.Column.Count - 1 OrElse TmpColumnIndex < 0 Then
            MessageBox.Show("ColumnIndex surpasses the biggest upper limit", "Error", _
           MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If Me.ShowItemCount > 1 Then
                Dim TmpShowCnt As Integer = ShowItemCount - 1
                Dim x As Integer
                Dim TmpShowItemID(TmpShowCnt) As Integer
                Dim TmpShowStr(TmpShowCnt) As String
                ' Nothing becomes empty text, and upper-casing makes "abc" and "ABC" duplicates.
                ' Values compare as text, so the Integer 1 and the String "01" stay distinct.
                For x = 0 To TmpShowCnt
                    TmpShowItemID(x) = Me._ShowItemId(x)
                    If Not IsNothing(Me.SourceItem(TmpColumnIndex).Data(TmpShowItemID(x))) Then
                        TmpShowStr(x) = Me.SourceItem(TmpColumnIndex).Data(TmpShowItemID(x)).ToString.ToUpper
                    Else
                        TmpShowStr(x) = ""
                    End If
                Next
                ' Sorting the texts with the row numbers as a companion array puts equal values
                ' next to each other. Array.Sort is not stable, so which row of an equal group
                ' comes first, and therefore survives, does not follow the previous order.
                Array.Sort(TmpShowStr, TmpShowItemID)
                Dim OldValue As String = ""
                Dim TmpRetList(TmpShowCnt) As Integer
                Dim TmpRetID As Integer = 0
                TmpRetList(0) = TmpShowItemID(0)
                OldValue = TmpShowStr(0)
                ' Walks the sorted texts and records the row at the start of each new value.
                ' Example: texts sorted to A, A, B, C with rows {3, 0, 2, 1} keep {3, 2, 1}.
                For x = 0 To TmpShowCnt
                    If OldValue <> TmpShowStr(x) Then
                        TmpRetID += 1
                        OldValue = TmpShowStr(x)
                        TmpRetList(TmpRetID) = TmpShowItemID(x)
                    End If
                Next
                If TmpRetID >= 0 Then
                    ReDim Preserve TmpRetList(TmpRetID)
                    Me.ShowItemID = TmpRetList
                Else
                    Me.ShowItemID = New Integer() {}
                End If


            End If
        End If

    End Sub
#End Region

#Region "重複顯示目前項目"
    ''' <summary>
    ''' The opposite of HideDuplicate: keeps only the shown rows whose upper-cased column text
    ''' occurs at least twice. Every copy of each such value is kept, grouped and ordered by that
    ''' text. With no duplicates, the shown list becomes empty.
    ''' </summary>
    Sub ShowDuplicate(ByVal TmpColumnIndex As Integer)
        If TmpColumnIndex > Me.Column.Count - 1 OrElse TmpColumnIndex < 0 Then
            MessageBox.Show("ColumnIndex surpasses the biggest upper limit", "Error", _
           MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If Me.ShowItemCount > 1 Then
                Dim TmpShowCnt As Integer = ShowItemCount - 1
                Dim x As Integer
                Dim TmpShowItemID(TmpShowCnt) As Integer
                Dim TmpShowStr(TmpShowCnt) As String
                For x = 0 To TmpShowCnt
                    TmpShowItemID(x) = Me._ShowItemId(x)
                    If Not IsNothing(Me.SourceItem(TmpColumnIndex).Data(TmpShowItemID(x))) Then
                        TmpShowStr(x) = Me.SourceItem(TmpColumnIndex).Data(TmpShowItemID(x)).ToString.ToUpper
                    Else
                        TmpShowStr(x) = ""
                    End If
                Next
                Array.Sort(TmpShowStr, TmpShowItemID)
                Dim OldValue As String = ""
                Dim TmpRetList(TmpShowCnt) As Integer
                Dim TmpRetID As Integer = -1
                Dim IsOutIndex As Boolean = False
                OldValue = TmpShowStr(0)
                ' Each time a value repeats its predecessor, the group's first row is added once
                ' (IsOutIndex marks that), followed by the current row. Example: sorted A, A, B,
                ' C, C, C keeps the two A rows and the three C rows, five in all.
                For x = 1 To TmpShowCnt
                    If OldValue <> TmpShowStr(x) Then
                        OldValue = TmpShowStr(x)
                        IsOutIndex = False
                    Else
                        If IsOutIndex = False Then
                            TmpRetID += 1
                            TmpRetList(TmpRetID) = TmpShowItemID(x - 1)
                            IsOutIndex = True
                        End If
                        TmpRetID += 1
                        TmpRetList(TmpRetID) = TmpShowItemID(x)
                    End If

                Next
                If TmpRetID >= 0 Then
                    ReDim Preserve TmpRetList(TmpRetID)
                    Me.ShowItemID = TmpRetList
                Else
                    Me.ShowItemID = New Integer() {}
                End If

            End If

        End If
    End Sub
#End Region

#Region "增加"

#Region "移除項欄"
    ''' <summary>
    ''' Deletes from the table the rows at the given shown positions, then rebuilds the shown list.
    ''' It runs Filter again if a filter column is set, otherwise shows every row, and sorts again
    ''' if a sort column is recorded. Positions must be valid shown positions; a repeated position
    ''' does no harm because rows are only marked.
    ''' </summary>
    Sub Remove(ByVal TmpIndex As Integer())
        If Not IsNothing(TmpIndex) AndAlso Me.ShowItemCount > 0 Then
            Dim j As Integer
            Dim i As Integer
            Dim x As Integer
            Dim i2 As Integer = Me.SourceItemCount - 1
            Dim i3 As Integer = Me.Column.Count - 1
            Dim TmpData(i2) As Integer
            Dim RemoveCount As Integer = 0
            Dim TmpNewData() As ClassMdbViewDataBase
            Dim RealMaxId As Integer
            Dim TmpIndexMax As Integer = TmpIndex.Length - 1
            Dim TmpRemoveId(TmpIndexMax) As Integer
            ' TmpData marks source rows to delete with 1. Example: shown list {3, 1, 4} over five
            ' rows with positions {0, 2} marks rows 3 and 4.
            For x = 0 To TmpIndexMax
                TmpData(Me._ShowItemId(TmpIndex(x))) = 1
                TmpRemoveId(x) = Me._ShowItemId(TmpIndex(x))
            Next
            Array.Sort(TmpRemoveId)
            Array.Reverse(TmpRemoveId)
            ' New column holders keep each column's sort order and data type. The surviving rows
            ' are copied into them in source order, closing the gaps.
            ReDim TmpNewData(i3)
            For i = 0 To i3
                TmpNewData(i) = New ClassMdbViewDataBase(i2)
                TmpNewData(i).DataSortOrder = Me.SourceItem(i).DataSortOrder
                TmpNewData(i).DataType = Me.SourceItem(i).DataType
            Next
            RemoveCount = 0
            RealMaxId = -1
            ' RemoveCount counts the rows kept, and RealMaxId is the last filled slot. In the
            ' example rows 0, 1 and 2 survive, so the count becomes 3.
            For j = 0 To i2
                If TmpData(j) <> 1 Then
                    RemoveCount += 1
                    RealMaxId += 1
                    For i = 0 To i3
                        TmpNewData(i).Data(RealMaxId) = Me.SourceItem(i).Data(j)
                    Next
                End If
            Next
            ' Column arrays are cut to the kept rows and stored as copies. When no row survives,
            ' every column's Data becomes Nothing.
            Me.SourceItemCount = RemoveCount
            If Me.SourceItemCount > 0 Then
                For i = 0 To i3
                    ReDim Preserve TmpNewData(i).Data(RealMaxId)
                    Me.SourceItem(i).Data = CType(TmpNewData(i).Data.Clone, Object())
                Next
            Else
                For i = 0 To i3
                    Me.SourceItem(i).Data = Nothing
                Next
            End If
            If Me.FilterColumnIndex > -1 Then
                Me.Filter()
            Else
                Me.ShowItemID = Me.GetSourceAllID
            End If
            If Me.LaseSortIndex > -1 Then
                Me.Sort()
            End If

        End If
    End Sub
#End Region

#End Region

#Region "欄項操作"

#Region "移去目前顯示一項"
    ''' <summary>
    ''' Deletes the source row shown at position TmpIndex from the table and from the shown list.
    ''' Column values after it move down one slot, and every shown number above the deleted row
    ''' drops by one so it still names the same row. Example: shown list {2, 0, 3} and position 0
    ''' delete row 2; row 3 becomes row 2, and the list becomes {0, 2}.
    ''' </summary>
    Sub Remove(ByVal TmpIndex As Integer)
        If TmpIndex > -1 AndAlso TmpIndex < Me.ShowItemCount AndAlso Me.ShowItemCount > 0 Then
            Dim i As Integer
            Dim x As Integer
            Dim y As Integer
            Dim z As Integer = Me.Column.Count - 1
            Dim TmpMyId As Integer = Me._ShowItemId(TmpIndex)
            ' Rows after the deleted one move down through Array.Copy. The last row needs no move
            ' and is cut off by the resize at the end.
            If TmpMyId < Me.SourceItemCount - 1 Then
                For i = 0 To z
                    Array.Copy(Me.SourceItem(i).Data, TmpMyId + 1, Me.SourceItem(i).Data, TmpMyId, Me.SourceItemCount - TmpMyId - 1)
                Next
                Me.SourceItemListView.RemoveAt(TmpMyId)
            End If

            ' Closes the gap in the shown list before renumbering; the last slot is dropped by the
            ' ReDim Preserve below.
            If TmpIndex < Me.ShowItemCount - 1 Then
                Array.Copy(Me._ShowItemId, TmpIndex + 1, Me._ShowItemId, TmpIndex, Me.ShowItemCount - TmpIndex - 1)
            End If
            If Me.ShowItemCount < 2 Then
                Me.ShowItemCount = 0
                Me._ShowItemId = New Integer() {}
            Else
                y = Me.ShowItemCount - 1
                ' Renumbering keeps each remaining entry pointing at the same row after the shift
                ' in the columns.
                For x = 0 To y
                    If Me._ShowItemId(x) > TmpMyId Then
                        Me._ShowItemId(x) -= 1
                    End If
                Next
                Me.ShowItemCount -= 1
                ReDim Preserve Me._ShowItemId(Me.ShowItemCount - 1)
            End If
            ' The source count drops only after the shown list is settled. With no rows left,
            ' every column's Data becomes Nothing.
            Me.SourceItemCount -= 1
            If Me.SourceItemCount < 1 Then
                For i = 0 To z
                    Me.SourceItem(i).Data = Nothing
                Next
            Else
                For i = 0 To z
                    ReDim Preserve Me.SourceItem(i).Data(Me.SourceItemCount - 1)
                Next
            End If
        End If
    End Sub
#End Region

#Region "移去原始+顯示項目"
    ''' <summary>
    ''' Deletes a row by its source number, whether or not it is shown, and renumbers the shown list
    ''' to match. Example: five rows, shown list {4, 1} and TmpID 2 leave the shown list {3, 1},
    ''' since row 4 moves down to 3 and row 2 was not shown.
    ''' </summary>
    Sub RemoveInAll(ByVal TmpID As Integer)
        Dim x As Integer
        Dim i As Integer
        Dim y As Integer = Me.Column.Count - 1
        If TmpID > -1 AndAlso TmpID < Me.SourceItemCount Then
            For i = 0 To y
                Array.Copy(Me.SourceItem(i).Data, TmpID + 1, Me.SourceItem(i).Data, TmpID, Me.SourceItemCount - TmpID - 1)
            Next
            Me.SourceItemListView.RemoveAt(TmpID)

            ' When the row is shown, its entry is removed from the shown list as well, and then
            ' higher numbers are lowered by one.
            Dim TmpIndexView As Integer = Array.IndexOf(Me._ShowItemId, TmpID)
            If TmpIndexView > -1 AndAlso TmpIndexView < Me.ShowItemCount AndAlso Me.ShowItemCount > 0 Then
                If TmpIndexView < Me.ShowItemCount - 1 Then
                    Array.Copy(Me._ShowItemId, TmpIndexView + 1, Me._ShowItemId, TmpIndexView, Me.ShowItemCount - TmpIndexView - 1)
                End If
                If Me.ShowItemCount < 2 Then
                    Me.ShowItemCount = 0
                Else
                    ReDim Preserve Me._ShowItemId(Me.ShowItemCount - 2)
                    For x = 0 To Me.ShowItemCount - 2
                        If Me._ShowItemId(x) > TmpID Then
                            Me._ShowItemId(x) -= 1
                        End If
                    Next
                    Me.ShowItemCount -= 1
                End If
            Else
                For x = 0 To Me.ShowItemCount - 1
                    If Me._ShowItemId(x) > TmpID Then
                        Me._ShowItemId(x) -= 1
                    End If
                Next
            End If
            Me.SourceItemCount -= 1
            If Me.SourceItemCount < 1 Then
                For i = 0 To y
                    Me.SourceItem(i).Data = Nothing
                Next
            Else
                For i = 0 To y
                    ReDim Preserve Me.SourceItem(i).Data(Me.SourceItemCount - 1)
                Next
            End If
        End If


    End Sub
#End Region
#Region "移去最後"
    ''' <summary>
    ''' Deletes the last TmpRemoveCount source rows and drops them from the shown list, keeping the
    ''' order of the rest. Returns the last shown position afterwards, or -1 when nothing is left
    ''' shown, the count is out of range, or every row went. Example: ten rows shown as {8, 2, 6,
    ''' 9}; removing three keeps rows 0 to 6, leaves {2, 6} and returns 1.
    ''' </summary>
    Function RemoveLast(Optional ByVal TmpRemoveCount As Integer = 1) As Integer
        Dim TmpLastIndex As Object = -1
        If TmpRemoveCount > 0 AndAlso TmpRemoveCount <= Me.SourceItemCount Then
            ' Removing every row goes through RemoveAllItem, which keeps the columns and clears
            ' the filter and sort marks.
            If TmpRemoveCount = Me.SourceItemCount Then
                Me.RemoveAllItem()
            Else
                Dim y As Integer
                Dim i As Integer
                Dim z As Integer
                Dim SourceLastId As Integer = Me.SourceItemCount - TmpRemoveCount
                Dim TmpShowData() As Integer
                Dim TmpShowNumber As Integer
                y = SourceLastId - 1
                i = Me.Column.Count - 1
                For z = 0 To i
                    ReDim Preserve Me.SourceItem(z).Data(y)
                Next
                Me.SourceItemListView.RemoveAt(Me.SourceItemListView.Count - 1)
                i = Me.ShowItemCount - 1
                ReDim TmpShowData(i)
                TmpShowNumber = -1
                ' Shown entries that point at a removed row are skipped. Only trailing rows go, so
                ' the rest need no renumbering.
                For z = 0 To i
                    If Me._ShowItemId(z) < SourceLastId Then
                        TmpShowNumber += 1
                        TmpShowData(TmpShowNumber) = Me._ShowItemId(z)
                    End If
                Next
                If TmpShowNumber > -1 Then
                    ReDim Preserve TmpShowData(TmpShowNumber)
                    Me.ShowItemID = TmpShowData
                    TmpLastIndex = Me.ShowItemCount - 1
                Else
                    Me.ShowItemID = New Integer() {}
                    TmpLastIndex = -1
                End If
                ' The source count is set last, so OnShowItemCountChange fires before
                ' OnSourceItemCountChange.
                Me.SourceItemCount = SourceLastId
            End If
        End If
        Return TmpLastIndex
    End Function
#End Region

#Region "增加項目"
    ''' <summary>
    ''' Appends TmpAddCount blank rows to every column and to the end of the shown list, each with
    ''' an empty ListViewItem carrying one subitem per further column. Returns the shown position of
    ''' the first new row, or -1 for a count below 1. Example: five rows with three shown; Add(2)
    ''' creates rows 5 and 6 at shown positions 3 and 4 and returns 3.
    ''' </summary>
    Function Add(Optional ByVal TmpAddCount As Integer = 1) As Integer
        Dim TmpRet As Integer = -1
        If TmpAddCount > 0 Then
            Dim i As Integer
            Dim x As Integer
            Dim z As Integer = Me.Column.Count - 1
            Dim TmpBignumber As Integer = Me.SourceItemCount + TmpAddCount - 1
            Dim TmpShowEndNumber As Integer = Me.ShowItemCount + TmpAddCount - 1
            Dim TmpAddItems() As ListViewItem
            Dim j As Integer
            For i = 0 To z
                ReDim Preserve Me.SourceItem(i).Data(TmpBignumber)
            Next
            ReDim Preserve Me._ShowItemId(TmpShowEndNumber)
            ReDim TmpAddItems(TmpAddCount - 1)
            ' The loop reads the old counts to compute row numbers and positions, which is why
            ' both counts are raised only afterwards.
            For x = Me.ShowItemCount To TmpShowEndNumber
                Me._ShowItemId(x) = Me.SourceItemCount + (x - Me.ShowItemCount)
                TmpAddItems(x - Me.ShowItemCount) = New ListViewItem("")
                If z > 0 Then
                    For j = 1 To z
                        TmpAddItems(x - Me.ShowItemCount).SubItems.Add("")
                    Next
                End If
            Next
            Me.SourceItemListView.AddRange(TmpAddItems)
            TmpRet = Me.ShowItemCount
            Me.SourceItemCount += TmpAddCount
            Me.ShowItemCount += TmpAddCount
        End If
        Return TmpRet
    End Function
#End Region


#Region "增加欄位"
    ''' <summary>
    ''' Appends a column named TmpName with caption TmpText (the name when blank) and returns its
    ''' index, the old column count. TmpValue gives the column's values. Missing values are padded
    ''' with Nothing up to the row count, while a longer array grows every existing column, and the
    ''' row count, to its length. ShowAll runs at the end.
    ''' </summary>
    Function AddColumn(ByVal TmpName As String, ByVal TmpValType As System.TypeCode, Optional ByVal TmpText As String = "", Optional ByVal TmpValue As Object() = Nothing) As Object
        TmpName = TmpName.Trim
        TmpText = TmpText.Trim
        If TmpText = "" Then TmpText = TmpName
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer = Me.Column.Count
        x = Me.Column.Count
        y = Me.SourceItemCount
        ' Without values, the new column gets one empty slot per existing row.
        If IsNothing(TmpValue) Then
            If y > 0 Then
                ReDim TmpValue(y - 1)
            End If
        Else
            ' A shorter or equal array is sized to the row count; three rows and values {1} give
            ' {1, Nothing, Nothing}.
            If Me.SourceItemCount >= TmpValue.Length Then
                ReDim Preserve TmpValue(y - 1)
            Else
                y = TmpValue.Length
                Dim i2 As Integer = x - 1
                For i = 0 To i2
                    ReDim Preserve Me.SourceItem(i).Data(y - 1)
                Next
            End If
        End If
        ' The column is appended at index x, the old count, so existing column indexes and the
        ' shown list stay valid.
        ReDim Preserve Me.SourceItem(x)
        Me.SourceItem(x) = New ClassMdbViewDataBase
        Me.SourceItem(x).DataSortOrder = SortOrder.None
        Me.SourceItem(x).DataType = TmpValType
        If y > 0 Then
            Me.SourceItem(x).Data = CType(TmpValue.Clone, Object())
        End If
        Me.Column.Add(TmpName, TmpText, -1)
        ' The cached list items lack the new column.
        Me.MakekListViewItems()
        ' SourceItemCount is set after the list items are rebuilt. ShowAll then clears the filter
        ' and sort marks and shows every row.
        Me.SourceItemCount = y
        Me.ShowAll()
        Return z
    End Function
#End Region

#Region "增加欄值"
    ''' <summary>
    ''' Default property: data(c) = array replaces the values of column c. Arrays of the listed
    ''' numeric types are copied element by element into an Object array, because a value-type array
    ''' cannot be cast to Object(); other arrays are cloned and cast. Shorter columns are padded
    ''' with Nothing, the row count grows to match but never shrinks, and ShowAll runs at the end.
    ''' </summary>
    Default WriteOnly Property ColumnSetItem(ByVal TmpColumnIndex As Integer) As Object
        Set(ByVal Value As Object)
            Dim x As Integer
            Dim y As Integer
            Dim TmpLongestRow As Integer
            Dim TmpType As String = Value.GetType.ToString()
            Select Case TmpType
                ' Example: an Integer() {1, 2} becomes an Object() holding the boxed values 1 and
                ' 2.
                Case "System.Int32[]", "System.Int16[]", "System.Int64[]", "System.UInt32[]", "System.UInt16[]", "System.UInt64[]", "System.Double[]", "System.Single[]", "System.Byte[]"
                    y = UBound(Value)
                    Dim tmpSelect(y) As Object
                    For x = 0 To y
                        tmpSelect(x) = Value(x)
                    Next
                    Me.SourceItem(TmpColumnIndex).Data = CType(tmpSelect.Clone, Object())
                Case Else
                    Me.SourceItem(TmpColumnIndex).Data = CType(Value.Clone, Object())
            End Select
            TmpLongestRow = Me.SourceItem(TmpColumnIndex).Data.Length - 1
            y = Me.Column.Count - 1
            ' Other columns shorter than the new one are padded, so a five-value array on a
            ' three-row table adds two rows whose other cells are Nothing.
            For x = 0 To y
                If x <> TmpColumnIndex AndAlso Me.SourceItem(x).Data.Length - 1 < TmpLongestRow Then
                    ReDim Preserve Me.SourceItem(x).Data(TmpLongestRow)
                End If
            Next
            If Me.SourceItemCount < TmpLongestRow + 1 Then
                Me.SourceItemCount = TmpLongestRow + 1
            End If
            ' The cached list items take the column's new texts while they still match the rows;
            ' otherwise they are built again.
            If Me.SourceItemListView.Count = Me.SourceItemCount Then
                For x = 0 To Me.SourceItemCount - 1
                    Me.SourceItemListView(x).SubItems(TmpColumnIndex).Text = If(IsDBNull(Me.SourceItem(TmpColumnIndex).Data(x)) OrElse IsNothing(Me.SourceItem(TmpColumnIndex).Data(x)), "", Me.SourceItem(TmpColumnIndex).Data(x).ToString)
                Next
            Else
                Me.MakekListViewItems()
            End If
            Me.ShowAll()
        End Set
    End Property
#End Region

#End Region


#Region "排序相關"

    ''' <summary>
    ''' Repeats the last sort on its column, using the order stored on that column and no second
    ''' key. It does nothing when the shown list is empty or no sort is recorded.
    ''' </summary>
    Sub Sort()
        If Me.ShowItemCount > 0 Then
            If LaseSortIndex < Me.Column.Count AndAlso LaseSortIndex > -1 Then
                Sort(LaseSortIndex, Me.SourceItem(LaseSortIndex).DataSortOrder, -1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the shown list, not the data, by one column, and within equal values by
    ''' SubSortColumnIndex when that is not -1. All of the work happens in SortTypeIsNumeric.
    ''' SortOrder.None is treated as Ascending and stored as Ascending.
    ''' </summary>
    Sub Sort(ByVal SortColumnIndex As Integer, Optional ByVal TmpSortType As SortOrder = Windows.Forms.SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)
        SortTypeIsNumeric(SortColumnIndex, TmpSortType, SubSortColumnIndex)
    End Sub

#Region "依資料類別排序"
    ''' <summary>
    ''' Sorts the shown list by the raw values of a column, replacing DBNull or Nothing with False,
    ''' 0 or an empty string according to the column's type code. Numeric columns use the numeric
    ''' comparers and other columns the text comparers. With a second column, both key arrays go to
    ''' SortType.Sort2.
    ''' </summary>
    Private Sub SortTypeIsStr(ByVal SortColumnIndex As Integer, Optional ByVal TmpSortType As SortOrder = Windows.Forms.SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)
        Dim TmpIndex As Integer = SortColumnIndex
        Static LastIndexAddress As Integer = -1
        If Me.ShowItemCount > 0 Then
            If SortColumnIndex < Me.Column.Count AndAlso SortColumnIndex > -1 Then

                Dim NowShowItemMax As Integer = Me.ShowItemCount - 1
                Dim x As Integer
                Dim TmpValueNumberShow As Integer
                Dim TmpValue(NowShowItemMax) As Object
                Dim TmpSubValue(NowShowItemMax) As Object
                Dim TmpNowVT As Object = Nothing
                Dim TmpSubNowValue As Object = Nothing
                Dim TmpIsDoubleValue As Boolean = False
                Dim TmpIsSubDoubleValue As Boolean = False

                Select Case Me.SourceItem(TmpIndex).DataType
                    Case TypeCode.Boolean
                        TmpNowVT = False
                    Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        TmpNowVT = 0
                        TmpIsDoubleValue = True
                    Case TypeCode.Char, TypeCode.String, TypeCode.DateTime, TypeCode.Object
                        TmpNowVT = ""
                End Select
                If SubSortColumnIndex > -1 Then
                    Select Case Me.SourceItem(SubSortColumnIndex).DataType
                        Case TypeCode.Boolean
                            TmpSubNowValue = False
                        Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                            TmpSubNowValue = 0
                            TmpIsSubDoubleValue = True
                        Case TypeCode.Char, TypeCode.String, TypeCode.DateTime, TypeCode.Object
                            TmpSubNowValue = ""

                    End Select
                End If

                For x = 0 To NowShowItemMax
                    TmpValueNumberShow = Me._ShowItemId(x)
                    Dim TmpNowObj As Object = Me.SourceItem(TmpIndex).Data(TmpValueNumberShow)
                    If IsDBNull(TmpNowObj) OrElse IsNothing(TmpNowObj) Then
                        TmpValue(x) = TmpNowVT
                    Else
                        TmpValue(x) = TmpNowObj
                    End If
                    If SubSortColumnIndex > -1 Then
                        Dim TmpSubObj As Object = Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow)
                        If IsDBNull(TmpSubObj) OrElse IsNothing(TmpSubObj) Then
                            TmpSubValue(x) = TmpSubNowValue
                        Else
                            TmpSubValue(x) = TmpSubObj
                        End If
                    End If
                Next

                ' Array.Sort reorders _ShowItemId in place along with the key array, so the keys
                ' serve only to order the row numbers.
                If SubSortColumnIndex = -1 Then
                    If TmpIsDoubleValue = True Then
                        Select Case TmpSortType
                            Case Windows.Forms.SortOrder.None
                                TmpSortType = Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpValue, Me._ShowItemId, SortIComparerNumeric)
                            Case Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpValue, Me._ShowItemId, SortIComparerNumeric)
                            Case Else
                                Array.Sort(TmpValue, Me._ShowItemId, SortReverserIComparerNumeric)
                        End Select
                    Else
                        Select Case TmpSortType
                            Case Windows.Forms.SortOrder.None
                                TmpSortType = Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpValue, Me._ShowItemId, SortIComparer)
                            Case Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpValue, Me._ShowItemId, SortIComparer)
                            Case Else
                                Array.Sort(TmpValue, Me._ShowItemId, SortReverserIComparer)
                        End Select
                    End If


                Else
                    ' For two-key sorts, both keys get the same direction through SortMode and
                    ' Sort2Mode. Sort2 receives both key arrays and the shown list to reorder.
                    Select Case TmpSortType
                        Case Windows.Forms.SortOrder.None
                            TmpSortType = Windows.Forms.SortOrder.Ascending
                            Me.SortType.SortMode = ClassSortType.SortModeEnum.Add
                            Me.SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                        Case Windows.Forms.SortOrder.Ascending
                            Me.SortType.SortMode = ClassSortType.SortModeEnum.Add
                            Me.SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                        Case Else
                            Me.SortType.SortMode = ClassSortType.SortModeEnum.Decrease
                            Me.SortType.Sort2Mode = ClassSortType.SortModeEnum.Decrease
                    End Select
                    Me.SortType.Sort2(TmpValue, TmpSubValue, Me._ShowItemId)
                End If
                Me.SourceItem(TmpIndex).DataSortOrder = TmpSortType
                Me.LaseSortIndex = SortColumnIndex
            End If
        End If
    End Sub
#End Region

#Region "依數字排序"
    ''' <summary>
    ''' Builds one key per shown row and reorders _ShowItemId by those keys. Columns with a numeric
    ''' type code get Double keys, and other columns get string keys, so DateTime and Boolean values
    ''' are ordered by their text. A second column adds Double or string keys in the same way.
    ''' SubSortColumnIndex must be -1 or a valid column; only the primary index is range-checked.
    ''' </summary>
    Private Sub SortTypeIsNumeric(ByVal SortColumnIndex As Integer, Optional ByVal TmpSortType As SortOrder = Windows.Forms.SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)
        Dim TmpIndex As Integer = SortColumnIndex
        Static LastIndexAddress As Integer = -1
        If Me.ShowItemCount > 0 Then
            If SortColumnIndex < Me.Column.Count AndAlso SortColumnIndex > -1 Then

                Dim NowShowItemMax As Integer = Me.ShowItemCount - 1
                Dim x As Integer
                Dim TmpValueNumberShow As Integer
                Dim TmpNumber As Double
                Dim TmpStrValue() As String = New String(NowShowItemMax) {}
                Dim TmpNofinishvalue As Object
                Dim TmpSubNumber As Double
                Dim TmpTmpValue() As String = New String(NowShowItemMax) {}
                Dim TmpDoubleMax() As Double = New Double(NowShowItemMax) {}
                Dim TmpDoubleMin() As Double = New Double(NowShowItemMax) {}
                Dim TmpNowFinishValue As Object
                Dim TmpNowValue As Object = Nothing
                Dim TmpSubNowValue As Object = Nothing
                Dim TmpIsDoubleValue As Boolean = False
                Dim TmpIsSubDoubleValue As Boolean

                Select Case Me.SourceItem(TmpIndex).DataType
                    Case TypeCode.Boolean
                        TmpNowValue = False
                        TmpNowValue = CType(TmpNowValue, Boolean)
                    Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        ' Cells that are not numeric, including DBNull and Nothing, get this large
                        ' negative Double instead of 0, so they do not mix with real zeros.
                        TmpNowValue = -999999999999999999
                        TmpNowValue = CType(TmpNowValue, Double)
                        TmpIsDoubleValue = True
                    Case TypeCode.Char, TypeCode.String, TypeCode.DateTime, TypeCode.Object
                        TmpNowValue = ""
                        TmpNowValue = CType(TmpNowValue, String)
                End Select

                TmpIsSubDoubleValue = False
                If SubSortColumnIndex > -1 Then
                    Select Case Me.SourceItem(SubSortColumnIndex).DataType
                        Case TypeCode.Boolean
                            TmpSubNowValue = False
                            TmpSubNowValue = CType(TmpSubNowValue, Boolean)
                        Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                            TmpSubNowValue = -999999999999999999
                            TmpSubNowValue = CType(TmpSubNowValue, Double)
                            TmpIsSubDoubleValue = True
                        Case TypeCode.Char, TypeCode.String, TypeCode.DateTime, TypeCode.Object
                            TmpSubNowValue = ""
                            TmpSubNowValue = CType(TmpSubNowValue, String)

                    End Select
                End If
                ' TmpDoubleMax holds the primary numeric keys and TmpDoubleMin the secondary
                ' numeric ones; TmpStrValue and TmpTmpValue hold the primary and secondary text
                ' keys. Example: values 5, "x", 2 give keys 5, -999999999999999999, 2.
                If TmpIsDoubleValue = True Then
                    For x = 0 To NowShowItemMax
                        TmpValueNumberShow = Me._ShowItemId(x)
                        TmpNumber = 0
                        If IsNumeric(Me.SourceItem(TmpIndex).Data(TmpValueNumberShow)) Then
                            TmpNumber = CDbl(Me.SourceItem(TmpIndex).Data(TmpValueNumberShow))
                            TmpDoubleMax(x) = TmpNumber
                        Else
                            TmpDoubleMax(x) = CDbl(TmpNowValue)
                        End If
                        If SubSortColumnIndex > -1 Then
                            If TmpIsSubDoubleValue = True Then
                                TmpSubNumber = 0
                                If IsNumeric(Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow)) Then
                                    TmpSubNumber = CDbl(Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow))
                                    TmpDoubleMin(x) = TmpSubNumber
                                Else
                                    TmpDoubleMin(x) = CDbl(TmpSubNowValue)
                                End If
                            Else
                                TmpNowFinishValue = Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow)
                                If IsDBNull(TmpNowFinishValue) OrElse IsNothing(TmpNowFinishValue) Then
                                    TmpTmpValue(x) = CStr(TmpSubNowValue)
                                Else
                                    TmpTmpValue(x) = TmpNowFinishValue
                                End If
                            End If
                        End If
                    Next
                Else
                    For x = 0 To NowShowItemMax
                        TmpValueNumberShow = Me._ShowItemId(x)
                        TmpNofinishvalue = Me.SourceItem(TmpIndex).Data(TmpValueNumberShow)
                        If IsDBNull(TmpNofinishvalue) OrElse IsNothing(TmpNofinishvalue) Then
                            TmpStrValue(x) = CStr(TmpNowValue)
                        Else
                            ' A non-null value is converted to String on assignment, so a DateTime
                            ' key is its text form.
                            TmpStrValue(x) = TmpNofinishvalue
                        End If
                        If SubSortColumnIndex > -1 Then
                            If TmpIsSubDoubleValue = True Then
                                TmpSubNumber = 0
                                If IsNumeric(Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow)) Then
                                    TmpSubNumber = CDbl(Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow))
                                    TmpDoubleMin(x) = TmpSubNumber
                                Else
                                    TmpDoubleMin(x) = CDbl(TmpSubNowValue)
                                End If
                            Else
                                TmpNowFinishValue = Me.SourceItem(SubSortColumnIndex).Data(TmpValueNumberShow)
                                If IsDBNull(TmpNowFinishValue) OrElse IsNothing(TmpNowFinishValue) Then
                                    TmpTmpValue(x) = CStr(TmpSubNowValue)
                                Else
                                    TmpTmpValue(x) = TmpNowFinishValue
                                End If
                            End If
                        End If
                    Next
                End If

                ' Single-key sort: Array.Sort moves each _ShowItemId entry with its key. With keys
                ' 5, -999999999999999999, 2 over shown {0, 1, 2}, an ascending order gives {1, 2,
                ' 0}.
                If SubSortColumnIndex = -1 Then
                    If TmpIsDoubleValue = True Then
                        Select Case TmpSortType
                            Case Windows.Forms.SortOrder.None
                                TmpSortType = Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpDoubleMax, Me._ShowItemId, Me.SortIComparerNumeric)
                            Case Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpDoubleMax, Me._ShowItemId, SortIComparerNumeric)
                            Case Else
                                Array.Sort(TmpDoubleMax, Me._ShowItemId, SortReverserIComparerNumeric)

                        End Select
                    Else
                        Select Case TmpSortType
                            Case Windows.Forms.SortOrder.None
                                TmpSortType = Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpStrValue, Me._ShowItemId, SortIComparer)
                            Case Windows.Forms.SortOrder.Ascending
                                Array.Sort(TmpStrValue, Me._ShowItemId, SortIComparer)
                            Case Else
                                Array.Sort(TmpStrValue, Me._ShowItemId, SortReverserIComparer)

                        End Select
                    End If


                Else
                    Select Case TmpSortType
                        Case Windows.Forms.SortOrder.None
                            TmpSortType = Windows.Forms.SortOrder.Ascending
                            SortType.SortMode = ClassSortType.SortModeEnum.Add
                            SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                        Case Windows.Forms.SortOrder.Ascending
                            SortType.SortMode = ClassSortType.SortModeEnum.Add
                            SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                        Case Else
                            SortType.SortMode = ClassSortType.SortModeEnum.Decrease
                            SortType.Sort2Mode = ClassSortType.SortModeEnum.Decrease
                    End Select
                    ' The primary keys are passed as the Double array or the string array
                    ' according to the column type. The secondary keys are the Double array when
                    ' that column is numeric, and the string array otherwise.
                    If TmpIsSubDoubleValue = True Then
                        Me.SortType.Sort2(If(TmpIsDoubleValue, CObj(TmpDoubleMax), TmpStrValue), TmpDoubleMin, Me._ShowItemId)
                    Else
                        Me.SortType.Sort2(If(TmpIsDoubleValue, CObj(TmpDoubleMax), TmpStrValue), TmpTmpValue, Me._ShowItemId)
                    End If
                End If
                ' Recording the order and the column lets Sort() and Remove repeat this sort;
                ' Filter does not sort again.
                Me.SourceItem(TmpIndex).DataSortOrder = TmpSortType
                Me.LaseSortIndex = SortColumnIndex
            End If
        End If

    End Sub
#End Region

#End Region


#Region "進階 Sqlserver"

#Region "Sql setting"
    ''' <summary>
    ''' Each of the four query-part setters stores its part and then rebuilds SetSqlCmdText through
    ''' GetSqlCmdTxt.
    ''' </summary>
    Public Property SetSqlTable() As String
        Get
            Return Me._SetSqlTable
        End Get
        Set(ByVal NewTable As String)
            Me._SetSqlTable = NewTable
            Me.GetSqlCmdTxt()
        End Set
    End Property
    Public Property SetSqlColumn() As String
        Get
            Return Me._SetSqlColumn
        End Get
        Set(ByVal NewValue As String)
            Me._SetSqlColumn = NewValue
            Me.GetSqlCmdTxt()
        End Set
    End Property
    Public Property SetSqlConditions() As String
        Get
            Return Me._SetSqlConditions
        End Get
        Set(ByVal NewVal As String)
            Me._SetSqlConditions = NewVal
            Me.GetSqlCmdTxt()
        End Set
    End Property
    Public Property SetSqlSort() As String
        Get
            Return Me._SetSqlSort
        End Get
        Set(ByVal NewVal As String)
            Me._SetSqlSort = NewVal
            Me.GetSqlCmdTxt()
        End Set
    End Property
    ''' <summary>
    ''' Composes SELECT &lt;columns or *&gt; FROM &lt;table&gt;, adding Where and Order By only when
    ''' those parts are non-blank. Table T, columns a,b and condition x=1 give "SELECT a,b FROM T
    ''' Where x=1". Nothing is built without a table name, and the parts are inserted as written.
    ''' </summary>
    Private Sub GetSqlCmdTxt()
        If Me.IsChangeSqlCmdText = True Then
            Dim TmpText As String = ""
            If Me.SetSqlTable <> "" Then
                If Me.SetSqlColumn <> "" Then
                    TmpText = "SELECT " & Me.SetSqlColumn & " FROM " & Me.SetSqlTable
                Else
                    TmpText = "SELECT * FROM " & Me.SetSqlTable
                End If
                If Me.SetSqlConditions.Trim <> "" Then
                    TmpText &= " Where " & Me.SetSqlConditions
                End If
                If Me.SetSqlSort.Trim <> "" Then
                    TmpText &= " Order By " & Me.SetSqlSort
                End If
                ' The flag is lowered while the text is stored, so the SetSqlCmdText setter does
                ' not parse it back into the parts, which would in turn call back here.
                Me.IsChangeSqlCmdText = False
                Me.SetSqlCmdText = TmpText
                Me.IsChangeSqlCmdText = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Setting the full query text stores it with line breaks turned into spaces. Unless the call
    ''' comes from GetSqlCmdTxt, the setter splits the text back into columns, table, conditions and
    ''' sort. Blank text is ignored and the previous text kept; text that does not start with SELECT
    ''' is stored without changing the parts.
    ''' </summary>
    Public Property SetSqlCmdText() As String
        Get
            Return Me._SetSqlCmdText
        End Get
        Set(ByVal NewVal As String)
            NewVal = NewVal.Trim
            If NewVal <> "" Then
                NewVal = Replace(NewVal, vbCrLf, " ")
                Me._SetSqlCmdText = NewVal.Trim
                Dim NewTmp As String = NewVal.ToUpper
                If Me.IsChangeSqlCmdText = True Then
                    Me.IsChangeSqlCmdText = False
                    Dim tmpBeginFrom As Integer = -1
                    Dim tmpBeginSelect As Integer = -1
                    Dim tmpBeginWhere As Integer = -1
                    Dim tmpBeginOrderBy As Integer = -1
                    ' Keywords are searched in an upper-cased copy, but the parts are cut from the
                    ' stored text, so they keep their own letter case. Each keyword needs a space
                    ' on both sides.
                    If NewTmp.Length >= 7 AndAlso NewTmp.Substring(0, 7).ToUpper = "SELECT " Then
                        tmpBeginFrom = NewTmp.IndexOf(" FROM ")
                        If tmpBeginFrom > 6 Then
                            ' While the flag is down, setting the parts does not rebuild the text,
                            ' so the stored query stays as the caller wrote it. An empty column
                            ' list becomes *.
                            Me.SetSqlColumn = Me._SetSqlCmdText.Substring(7, tmpBeginFrom - 7).Trim
                            If Me.SetSqlColumn = "" Then
                                Me.SetSqlColumn = "*"
                            End If
                            tmpBeginFrom += 6
                            tmpBeginSelect = tmpBeginFrom
                            ' WHERE and ORDER BY are searched only after FROM, and the table name
                            ' runs up to whichever comes first. Example: "select a from T order by
                            ' a where x=1" gives table T, sort a and condition x=1.
                            tmpBeginWhere = NewTmp.IndexOf(" WHERE ", tmpBeginSelect)
                            tmpBeginOrderBy = NewTmp.IndexOf(" ORDER BY ", tmpBeginSelect)
                            If tmpBeginWhere > -1 AndAlso tmpBeginOrderBy > -1 Then
                                If tmpBeginWhere < tmpBeginOrderBy Then
                                    Me.SetSqlTable = Me._SetSqlCmdText.Substring(tmpBeginSelect, tmpBeginWhere - tmpBeginSelect)
                                    tmpBeginWhere += 7
                                    Me.SetSqlConditions = Me._SetSqlCmdText.Substring(tmpBeginWhere, tmpBeginOrderBy - tmpBeginWhere)
                                    tmpBeginOrderBy += 10
                                    Me.SetSqlSort = Me._SetSqlCmdText.Substring(tmpBeginOrderBy)
                                Else
                                    Me.SetSqlTable = Me._SetSqlCmdText.Substring(tmpBeginSelect, tmpBeginOrderBy - tmpBeginSelect)
                                    tmpBeginOrderBy += 10
                                    Me.SetSqlSort = Me._SetSqlCmdText.Substring(tmpBeginOrderBy, tmpBeginWhere - tmpBeginOrderBy)
                                    tmpBeginWhere += 7
                                    Me.SetSqlConditions = Me._SetSqlCmdText.Substring(tmpBeginWhere)
                                End If
                            ElseIf tmpBeginWhere > -1 AndAlso tmpBeginOrderBy = -1 Then
                                Me.SetSqlTable = Me._SetSqlCmdText.Substring(tmpBeginSelect, tmpBeginWhere - tmpBeginSelect)
                                tmpBeginWhere += 7
                                Me.SetSqlConditions = Me._SetSqlCmdText.Substring(tmpBeginWhere)
                                Me.SetSqlSort = ""
                            ElseIf tmpBeginWhere = -1 AndAlso tmpBeginOrderBy > -1 Then
                                Me.SetSqlTable = Me._SetSqlCmdText.Substring(tmpBeginSelect, tmpBeginOrderBy - tmpBeginSelect)
                                tmpBeginOrderBy += 10
                                Me.SetSqlSort = Me._SetSqlCmdText.Substring(tmpBeginOrderBy)
                                Me.SetSqlConditions = ""
                            ElseIf tmpBeginWhere = -1 AndAlso tmpBeginOrderBy = -1 Then
                                Me.SetSqlTable = Me._SetSqlCmdText.Substring(tmpBeginSelect)
                                Me.SetSqlConditions = ""
                                Me.SetSqlSort = ""
                            End If
                        End If

                    End If
                    Me.IsChangeSqlCmdText = True
                End If
            End If
        End Set
    End Property

    Dim _SetSqlColumn As String = "*"
    Dim _SetSqlConditions As String = ""
    Dim _SetSqlSort As String = ""
    ''' <summary>
    ''' Guards the two-way link between the query parts and SetSqlCmdText. While it is False,
    ''' neither direction runs, which stops each setter from calling the other without end.
    ''' </summary>
    Private IsChangeSqlCmdText As Boolean = True
    Private _SetSqlCmdText As String = ""
    Private _SetSqlTable As String = ""
    Private _SetSqlSource As String = ""
    '資料庫連結
    Private _SqlConnectionStr As String = ""
    ''' <summary>
    ''' Setting the database path closes any open connection. A path ending in .mdb or .ubt, in any
    ''' letter case, gets a Jet OLE DB 4.0 connection string. Any other extension keeps the previous
    ''' connection string, and an empty path clears it.
    ''' </summary>
    <DefaultValue(1), _
    CategoryAttribute("自定-資料設定"), _
    DescriptionAttribute("取得或設定 資料庫完整路徑檔名")> _
    Public Property SetSqlSource() As String
        Get
            Return Me._SetSqlSource
        End Get
        Set(ByVal NewVal As String)
            Me._SetSqlSource = NewVal.Trim
            If Me._SetSqlSource <> "" Then
                Dim MyFile As New IO.FileInfo(Me._SetSqlSource)
                Dim TmpExt As String = MyFile.Extension.ToUpper

                If TmpExt = ".MDB" OrElse TmpExt = ".UBT" Then
                    Me._SqlConnectionStr = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & Me._SetSqlSource
                End If
            Else
                Me._SqlConnectionStr = ""
            End If
            Me.SqlClose()
        End Set
    End Property
    ReadOnly Property SqlConnectionStr() As String
        Get
            Return Me._SqlConnectionStr
        End Get
    End Property

    ReadOnly Property IsSqlOpen() As Boolean
        Get
            If Me.SQLConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks up a column by name after trimming and upper-casing it; returns -1 when no column has
    ''' that name.
    ''' </summary>
    Private ReadOnly Property SqlColumnIndex(ByVal TmpColumnNameStr As String) As Integer
        Get
            TmpColumnNameStr = TmpColumnNameStr.Trim.ToUpper
            Return System.Array.IndexOf(Me.Column.NameUpper, TmpColumnNameStr)
        End Get
    End Property

    ''' <summary>
    ''' Opens the connection with the current connection string and binds the command to it. Returns
    ''' "" when the connection is open, and otherwise a fixed message without the exception's
    ''' details.
    ''' </summary>
    Private Function SqlOpen() As String
        Try
            ' The connection is closed first because OleDbConnection accepts a new
            ' ConnectionString only while closed.
            Me.SQLConnection.Close()
            Me.SQLConnection.ConnectionString = Me._SqlConnectionStr
            Me.SQLConnection.Open()
            Me.SQLCommand.Connection = Me.SQLConnection


            If Me.SQLConnection.State = ConnectionState.Open Then
                Return ""
            Else
                Return "Database Connection Error"
            End If
        Catch e As Exception
            Return "Database Connection Error"
        End Try
    End Function

    ''' <summary>
    ''' Closes the reader, if one was made, and then the connection. Errors are ignored, so it can
    ''' run after a failed open.
    ''' </summary>
    Private Sub SqlClose()
        Try

            If Me.SQLReader IsNot Nothing Then Me.SQLReader.Close()
            Me.SQLConnection.Close()
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows the main query will return, using the same table and condition, so that
    ''' SqlGetAllData can size its arrays. Returns -1 without an open connection and -2 on any
    ''' error, such as a bad table name.
    ''' </summary>
    Private Function SqlGetRowSum() As Integer
        Try
            If Me.IsSqlOpen = False Then Return -1
            Dim NowCmdText As String
            Dim DataCount As Long = 0
            NowCmdText = "SELECT count(*) as con FROM " & Me.SetSqlTable
            If Me.SetSqlConditions.Trim <> "" Then
                NowCmdText &= " Where " & Me.SetSqlConditions
            End If
            Me.GetSqlStr = NowCmdText
            Me.SQLCommand.CommandText = NowCmdText

            Me.SQLReader = Me.SQLCommand.ExecuteReader(CommandBehavior.Default)
            Me.SQLReader.Read()
            ' Val turns the count field into a number. A count beyond Integer range fails the
            ' conversion below, and the catch then returns -2.
            DataCount = CType(Val(Me.SQLReader("con")), Long)
            Me.SQLReader.Close()
            Return CType(DataCount, Integer)
        Catch e As Exception
            Return -2
        End Try

    End Function

    ''' <summary>
    ''' Reads the main query into SourceItem and fills Column from the reader's field names and
    ''' types. It then rebuilds the list items, shows every row in read order and returns the number
    ''' of rows read. Column is cleared before the open check, so a closed connection returns -1
    ''' with the columns already gone.
    ''' </summary>
    Private Function SqlGetAllData(Optional ByVal IsOnlyColumnName As Boolean = False) As Integer
        '清除資料
        Me.Column.DeleteAll()
        '清除顯示
        Me.ShowItemCount = 0
        Me.LaseSortIndex = -1
        Dim i As Integer
        Dim x As Integer
        Dim SqlRowSum As Integer
        Dim TmpValue As Object
        Dim TmpMaxSort As Integer
        Dim TmpShowItem() As Integer = New Integer() {}
        If Me.IsSqlOpen = False Then Return -1
        '取得資料數量
        SqlRowSum = Me.SqlGetRowSum()
        '讀取資料
        Me.SQLCommand.CommandText = Me.SetSqlCmdText
        Me.SQLReader = Me.SQLCommand.ExecuteReader(CommandBehavior.Default)
        ' With IsOnlyColumnName, or when the count query gave 0 or a negative error code, no row
        ' is read and only the columns are built.
        If IsOnlyColumnName = True Then
            SqlRowSum = 0
        End If
        '建立欄位
        Me.Column.Count = Me.SQLReader.FieldCount
        i = Me.Column.Count - 1
        ' Every column array is sized from the count, and resized below to the rows the data query
        ' returns.
        TmpMaxSort = SqlRowSum - 1
        ReDim Me.SourceItem(i)
        For x = 0 To i
            If SqlRowSum > 0 Then
                Me.SourceItem(x) = New ClassMdbViewDataBase(TmpMaxSort)
            Else
                Me.SourceItem(x) = New ClassMdbViewDataBase()
            End If
        Next
        ' TmpShowItem starts as the identity list sized by the count and ends as the shown list.
        If SqlRowSum > 0 Then
            ReDim TmpShowItem(TmpMaxSort)
        End If
        '建立資料
        If SqlRowSum > 0 Then
            x = -1
            Do While Me.SQLReader.Read()
                x += 1
                ' If more rows arrive than were counted, the capacity grows to x * 2. For example,
                ' with 3 rows counted, the fourth row (x = 3) raises the upper bound to 6.
                If x > TmpMaxSort Then
                    TmpMaxSort = x * 2
                    ReDim Preserve TmpShowItem(TmpMaxSort)
                    For i = 0 To Me.Column.Count - 1
                        ReDim Preserve Me.SourceItem(i).Data(TmpMaxSort)
                    Next
                End If
                TmpShowItem(x) = x
                For i = 0 To Me.Column.Count - 1
                    TmpValue = Me.SQLReader(i)
                    ' DBNull is kept as DBNull.Value rather than Nothing; MakekListViewItems and
                    ' the sorts treat both as empty.
                    If Not IsDBNull(TmpValue) Then
                        Me.SourceItem(i).Data(x) = TmpValue
                    Else
                        Me.SourceItem(i).Data(x) = DBNull.Value
                    End If
                Next
            Loop
            ' Unused capacity is cut off, so every column and the shown list end with exactly the
            ' rows read, such as 98 rows read against a count of 100.
            If x < TmpMaxSort Then
                TmpMaxSort = x
                ReDim Preserve TmpShowItem(TmpMaxSort)
                For i = 0 To Me.Column.Count - 1
                    ReDim Preserve Me.SourceItem(i).Data(TmpMaxSort)
                Next
            End If
            SqlRowSum = x + 1
        End If
        '欄位資料

        For x = 0 To Me.Column.Count - 1
            ' Names come from the reader, trimmed. The caption starts as the name, and
            ' LoadDatabase may put back an earlier caption afterwards.
            Me.Column.Name(x) = String.Concat(Me.SQLReader.GetName(x).ToString(), "").Trim
            Me.Column.Text(x) = Me.Column.Name(x)
            Me.Column.NameUpper(x) = Me.Column.Name(x).ToUpper
            ' DataType is the TypeCode of the field's .NET type, which the sorts use to choose
            ' numeric or text keys.
            Me.SourceItem(x).DataType = System.Type.GetTypeCode(Me.SQLReader.GetFieldType(x))
        Next
        Me.SQLReader.Close()
        ' The row count is set before MakekListViewItems, which builds one item per counted row,
        ' and before the shown list is stored.
        Me.SourceItemCount = SqlRowSum
        Me.MakekListViewItems()
        Me.ShowItemID = TmpShowItem
        Return SqlRowSum
    End Function

#End Region

#End Region


End Class
