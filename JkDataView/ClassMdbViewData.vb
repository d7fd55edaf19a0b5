' Holds a table in memory as column arrays and presents a filtered, sorted view of it without
' moving the cells. Each SourceItem entry is one column whose Data array is indexed by source row,
' SourceItemSelected holds one selection flag per source row, and ShowItemId lists source row
' numbers in display order, so view position x shows source row ShowItemId(x). LoadDatabase opens
' an OLE DB connection built from SetSqlSource, runs the SELECT held in SetSqlCmdText (kept in
' step with the SetSqlColumn, SetSqlTable, SetSqlConditions and SetSqlSort parts) and fills the
' columns, the view and the flags. Filter, SubFilter, HideDuplicate, ShowDuplicate and Sort then
' reorder or shorten ShowItemId without touching the cell data, while Add, the Remove variants,
' AddColumn and ColumnSetItem resize the source arrays and renumber or rebuild the view. Assigning
' SourceItemCount or ShowItemCount raises the matching change event.
Imports System.Globalization
Imports System.Data.OleDB
Imports System.ComponentModel

Public Class ClassMdbViewData

#Region "Sort Type"
    ':::排序器
    Private SortReverserIComparer As New mySortReverserClass()
    Private SortIComparer As New mySortClass()
    '數字排序器
    Private SortReverserIComparerNumeric As New mySortReverserClassNumeric()
    Private SortIComparerNumeric As New mySortClassNumeric()
#End Region

    ''' <summary>
    ''' Copies this view into a new instance, or into TmpOldData when one is passed; in that case
    ''' NewData is the same object as TmpOldData, so the caller's instance is overwritten in place
    ''' and also returned. Source columns are copied through each ClassMdbViewDataBase.Clone and the
    ''' index and flag arrays through Array.Clone, so re-sorting or filtering the copy does not
    ''' reorder this instance's ShowItemId. The SQL source, table, command text and connection are
    ''' not carried over.
    ''' </summary>
    Public Function Clone(Optional ByRef TmpOldData As ClassMdbViewData = Nothing) As ClassMdbViewData
        Dim NewData As New ClassMdbViewData

        If IsNothing(TmpOldData) = False Then
            NewData = TmpOldData
        End If

        ' Only the culture type is copied into the copy's own ClassSortType; the comparers'
        ' CompareInfo is then copied directly instead of going through the SortValue setter.
        NewData.SortType.Type = SortType.Type
        NewData.SortIComparer.myComp = SortIComparer.myComp
        NewData.SortReverserIComparer.myComp = SortReverserIComparer.myComp

        ' SourceItem stays Nothing until a load or AddColumn, and the copy mirrors that.
        If IsNothing(Me.SourceItem) = False Then
            Dim TmpCount As Integer = Me.SourceItem.Length - 1
            ReDim NewData.SourceItem(TmpCount)
            For x As Integer = 0 To TmpCount
                NewData.SourceItem(x) = SourceItem(x).Clone()
            Next
        Else
            NewData.SourceItem = Nothing
        End If


        NewData.SourceItemSelected = If(IsNothing(SourceItemSelected), Nothing, SourceItemSelected.Clone())
        ' Writing the backing fields directly skips OnSourceItemCountChange and
        ' OnShowItemCountChange on the copy.
        NewData._SourceItemCount = _SourceItemCount
        NewData.ShowItemId = If(IsNothing(ShowItemId), Nothing, ShowItemId.Clone())
        NewData._ShowItemCount = _ShowItemCount
        NewData.Column = Column.Clone
        NewData.FilterColumnIndex = FilterColumnIndex
        NewData.FilterVar = FilterVar
        NewData.SubFilterColumnIndex = SubFilterColumnIndex
        NewData.SubFilterVar = SubFilterVar
        NewData.LaseSortIndex = LaseSortIndex
        NewData.FindColumnIndex = FindColumnIndex
        NewData.FindIndex = FindIndex
        NewData.FindValue = FindValue
        ' With FindData, FindIndex and FindValue copied, FindKeepShowItem or FindKeepSourceItem on
        ' the copy continues the same search from the same hit.
        NewData.FindData = FindData.Clone()

        Return NewData

    End Function

    ':::回傳排序種類
    Public Property SortValue() As ClassSortType.TypeEnum
        Get
            Return SortType.Type
        End Get
        Set(ByVal Value As ClassSortType.TypeEnum)
            ' Setting the type also rebuilds both string comparers: SortType.Type is passed to
            ' CompareInfo.GetCompareInfo as a culture identifier, so the enum values must be
            ' identifiers GetCompareInfo accepts, or the setter throws.
            SortType.Type = Value
                ':::重設排序模式(字串)
                SortReverserIComparer.myComp = CompareInfo.GetCompareInfo(SortType.Type)
                SortIComparer.myComp = CompareInfo.GetCompareInfo(SortType.Type)
        End Set
    End Property

    Public Property SortStr() As String
        Get
            Return SortType.TypeStr
        End Get
        Set(ByVal Value As String)
            ' The name goes through TypeStr, and the comparers are rebuilt from whatever Type that
            ' name maps to, keeping them in step with SortValue.
            SortType.TypeStr = Value
                ':::重設排序模式(字串)
                SortReverserIComparer.myComp = CompareInfo.GetCompareInfo(SortType.Type)
                SortIComparer.myComp = CompareInfo.GetCompareInfo(SortType.Type)
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to the name and value lists held by SortType.
    ''' </summary>
    Public ReadOnly Property GetSortNames() As String()
        Get
            Return SortType.TypeNames
        End Get
    End Property

    Public ReadOnly Property GetSortValues() As Integer()
        Get
            Return SortType.TypeValues
        End Get
    End Property

    ''' <summary>
    ''' SortType holds the culture type for the string comparers and performs the two-key sort
    ''' (Sort2) with SortMode and Sort2Mode when a sub sort column is given.
    ''' </summary>
    Public SortType As New ClassSortType


    ':::來源資料數
    Public SourceItem() As ClassMdbViewDataBase
    ':::來源資料是否被選(DB資料是否已被修改)
    Private SourceItemSelected() As Boolean = New Boolean() {}
    ''' <summary>
    ''' Public backing field; assigning it directly, as Clone does, skips OnSourceItemCountChange.
    ''' The methods here treat SourceItemCount as the length of every column's Data array and of
    ''' SourceItemSelected.
    ''' </summary>
    Public _SourceItemCount As Integer = 0
    Public Property SourceItemCount() As Integer
        Get
            Return _SourceItemCount
        End Get
        Set(ByVal value As Integer)
            _SourceItemCount = value
            ' The event fires on every assignment, even an unchanged value; LoadDatabase and
            ' SqlGetAllData assign 0 before the final count, so listeners see the reset first.
            RaiseEvent OnSourceItemCountChange(Me, _SourceItemCount)
        End Set
    End Property
    ':::顯示資料指標數
    Public ShowItemId() As Integer
    ''' <summary>
    ''' ShowItemId holds source row indexes in display order, and most methods treat ShowItemCount
    ''' as its length; assigning this backing field directly skips OnShowItemCountChange.
    ''' </summary>
    Public _ShowItemCount As Integer = 0
    Public Property ShowItemCount() As Integer
        Get
            Return _ShowItemCount
        End Get
        Set(ByVal value As Integer)
            _ShowItemCount = value
            ' Raised on every assignment, including the intermediate zero during reloads and the
            ' per-row decrements in the Remove methods.
            RaiseEvent OnShowItemCountChange(Me, _ShowItemCount)
        End Set
    End Property
    ''' <summary>
    ''' Column keeps parallel per-column arrays (Name, NameUpper, Text, Width) at the same positions
    ''' as SourceItem; NameUpper is what the name lookups search.
    ''' </summary>
    Public Column As New ClassMdbViewDataColumnBase

    ''' <summary>
    ''' NewCount and NewAllCount carry the value just assigned.
    ''' </summary>
    Public Event OnShowItemCountChange(ByVal Sender As Object, ByVal NewCount As Integer)
    Public Event OnSourceItemCountChange(ByVal Sender As Object, ByVal NewAllCount As Integer)

    ':::清除所有資料
    Public Sub RemoveAll()
        ' Clears the rows but keeps the columns with their DataType and sort order: each column's
        ' Data becomes an empty array, and the view, selection flags, filter column and last sort
        ' index are reset.
        FilterColumnIndex = -1
        LaseSortIndex = -1

        SourceItemCount = 0
        ShowItemCount = 0
        SourceItemSelected = New Boolean() {}
        ShowItemId = New Integer() {}

        ' The loop uses Column.Count, so SourceItem must already hold at least that many columns.
        For x As Integer = 0 To Column.Count - 1
            SourceItem(x).Data = New Object() {}
        Next


    End Sub

    ':::回傳ListView行選擇列,Shoe資料行
    Public ReadOnly Property GetSelectIndices() As Integer()
        Get
            ' Returns the view positions, not source rows, of the selected rows in view order, or
            ' Nothing when none is selected. For example, with ShowItemId {4,1,7} and source rows
            ' 1 and 7 selected, the result is {1,2}. The buffer is sized for the whole view and
            ' trimmed afterwards with ReDim Preserve.
            Dim TmpArray(ShowItemCount - 1) As Integer
            Dim TmpSourceItem As Integer
            Dim TmpIndex As Integer = -1

            For x As Integer = 0 To ShowItemCount - 1
                TmpSourceItem = ShowItemId(x)
                ' Selection is stored per source row, so the flag is read through ShowItemId.
                If SourceItemSelected(TmpSourceItem) = True Then
                    TmpIndex += 1
                    TmpArray(TmpIndex) = x
                End If
            Next

            ' TmpIndex stays -1 when nothing is selected, including an empty view where TmpArray
            ' starts as a zero-length array.
            If TmpIndex < 0 Then
                TmpArray = Nothing
            Else
                ReDim Preserve TmpArray(TmpIndex)
            End If

            If IsNothing(TmpArray) Then
                Return Nothing
            End If
            Return TmpArray.Clone

        End Get
    End Property

    ':::載入資料庫
    Public Function LoadDatabase(Optional ByVal IsOnlyColumnName As Boolean = False) As String
        ' Returns "" on success, otherwise an error text; SqlGetAllData's row count is not
        ' returned. Before reloading it saves each column's upper-case name, header text and
        ' width, and afterwards restores text and width for every column that has the same name at
        ' the same position. For example, old columns ID, NAME and new columns ID, AGE, NAME
        ' restore only ID, since position 1 now holds AGE.
        LoadDatabase = ""

        Dim TmpColumnCount As Integer = Column.Count
        Dim TmpOldColumnName() As String = New String() {}
        Dim TmpOldColumnText() As String = New String() {}
        Dim TmpOldColumnWidth() As Integer = New Integer() {}
        Dim TmpSuccess As Integer
        If TmpColumnCount > 0 Then '原資料欄數>0

            ReDim TmpOldColumnName(TmpColumnCount - 1)
            ReDim TmpOldColumnText(TmpColumnCount - 1)
            ReDim TmpOldColumnWidth(TmpColumnCount - 1)

            '暫存原資料欄七寬
            For x As Integer = 0 To TmpColumnCount - 1
                TmpOldColumnName(x) = Column.NameUpper(x)
                TmpOldColumnText(x) = Column.Text(x)
                TmpOldColumnWidth(x) = Column.Width(x)
            Next
        End If

        ' Counts are zeroed first, which raises both count events, so a failed open or query
        ' leaves zero counts instead of the old ones.
        Column.Count = 0
        ShowItemCount = 0
        SourceItemCount = 0 '需先歸零
        FilterColumnIndex = -1 '過濾欄為沒有

        ' Both the database path and the table must be set; the table is normally filled by the
        ' SetSqlCmdText parser or by SetSqlTable itself.
        If SetSqlSource <> "" AndAlso SetSqlTable <> "" Then

            ' SqlOpen returns "" when the connection opened.
            LoadDatabase = SqlOpen()

            If LoadDatabase = "" Then
                TmpSuccess = 1
                Try
                    ' Exceptions thrown while reading become the returned message; the connection
                    ' is still closed below.
                    TmpSuccess = SqlGetAllData(IsOnlyColumnName)
                Catch ex As Exception
                    LoadDatabase = ex.Message
                End Try
            End If
            ' Runs whether the open and read succeeded or not, closing the reader too, so no
            ' connection stays open between loads.
            SqlClose()

            If TmpColumnCount > 0 AndAlso Column.Count > 0 Then

                For x As Integer = 0 To Column.Count - 1
                    If x < TmpColumnCount Then
                        ' Names are compared upper-cased, so a case-only rename in the database
                        ' still restores the old header text and width.
                        If Column.NameUpper(x) = TmpOldColumnName(x) Then '欄名相同
                            Column.Text(x) = TmpOldColumnText(x)
                            Column.Width(x) = TmpOldColumnWidth(x)
                        End If
                    End If
                Next
            End If

        Else
            LoadDatabase = "Don't Have SourceStr Or TableStr"

        End If

    End Function

#Region "SelectedAll"
    ''' <summary>
    ''' Default indexed property: data(i) reads or writes the selection flag of source row i, not of
    ''' view position i. A Boolean element is not Nothing, so the getter returns the stored flag; an
    ''' index outside SourceItemSelected throws.
    ''' </summary>
    Default Public Property SourceSelected(ByVal TmpIndex As Integer) As Boolean
        Get
            SourceSelected = False
            If IsNothing(SourceItemSelected(TmpIndex)) = False Then
                SourceSelected = SourceItemSelected(TmpIndex)
            End If
        End Get
        Set(ByVal Value As Boolean)
            SourceItemSelected(TmpIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the default property, but TmpIndex is a view position translated through ShowItemId, so
    ''' the flag set here belongs to the underlying source row and stays with it when the view is
    ''' re-sorted.
    ''' </summary>
    Public Property ShowItemSelected(ByVal TmpIndex As Integer) As Boolean
        Get
            ShowItemSelected = False
            If IsNothing(SourceItemSelected(ShowItemId(TmpIndex))) = False Then
                ShowItemSelected = SourceItemSelected(ShowItemId(TmpIndex))
            End If
        End Get
        Set(ByVal Value As Boolean)
            SourceItemSelected(ShowItemId(TmpIndex)) = Value
        End Set
    End Property

    ':::設定所有資料被選
    Public Sub SourceSelectedAll()

        ' Writes into the existing flag array, which must hold at least SourceItemCount elements.
        If SourceItemCount > 0 Then

            For x As Integer = 0 To SourceItemCount - 1
                SourceItemSelected(x) = True
            Next
        End If
    End Sub

    ':::設定所有資料不被選
    Public Sub UnSelectedAll()
        ' Replaces the flags with a fresh all-False array of SourceItemCount elements; with no
        ' rows the array is left unchanged.
        If SourceItemCount > 0 Then
            SourceItemSelected = Nothing
            ReDim SourceItemSelected(SourceItemCount - 1) 'False
        End If
    End Sub
#End Region

#Region "取得值"

    ''' <summary>
    ''' TmpRow is a source row index. The column name is matched case-insensitively through
    ''' NameUpper; an unknown name shows a message box and returns an empty string instead of
    ''' throwing.
    ''' </summary>
    Public Function GetSourceItemValue(ByVal TmpRow As Integer, ByVal TmpColumnName As String) As Object
        Dim TmpColumnIndex As Integer = Array.IndexOf(Column.NameUpper, TmpColumnName.ToUpper)

        If TmpColumnIndex > -1 Then
            GetSourceItemValue = SourceItem(TmpColumnIndex).Data(TmpRow)
        Else
            MsgBox("ColumnName Error")
            GetSourceItemValue = ""
        End If
    End Function

    ':::取得顯示資料值 
    Public Function GetShowItemView(ByVal TmpRow As Integer, ByVal TmpColumnName As String) As Object
        ' TmpRow is a view position, translated to its source row through ShowItemId before the
        ' cell is read.
        Dim TmpColumnIndex As Integer = Array.IndexOf(Column.NameUpper, TmpColumnName.ToUpper)

        If TmpColumnIndex > -1 Then
            Dim SourceRow As Integer = ShowItemId(TmpRow)
            GetShowItemView = SourceItem(TmpColumnIndex).Data(SourceRow)
        Else
            MsgBox("ColumnName Error")
            GetShowItemView = ""
        End If
    End Function

    ':::取得顯示資料值
    Public Function GetShowItemView(ByVal TmpRow As Integer, ByVal TmpColumnIndex As Integer) As Object
        ' The column index is checked against Column.Count; TmpRow is not checked, so it must lie
        ' within the view.
        If TmpColumnIndex > -1 AndAlso TmpColumnIndex < Column.Count Then
            Dim SourceRow As Integer = ShowItemId(TmpRow)
            GetShowItemView = SourceItem(TmpColumnIndex).Data(SourceRow)
        Else
            MsgBox("ColumnIndex Error")
            GetShowItemView = ""
        End If
    End Function
#End Region

#Region "搜尋"
    ''' <summary>
    ''' State shared by the Find methods and their Keep continuations: FindData is a snapshot of the
    ''' searched values, FindIndex the last hit (-1 when none), FindValue the value searched and
    ''' FindColumnIndex the column.
    ''' </summary>
    Dim FindColumnIndex As Integer = -1
    Dim FindIndex As Integer = -1
    Dim FindValue As Object = Nothing
    Dim FindData() As Object = New Object() {}

    ''' <summary>
    ''' Returns the first view position at or after TmpStarIndex whose cell equals TmpValue, or -1.
    ''' Array.IndexOf compares with Object.Equals, so the type matters: an Integer 5 does not match
    ''' a Short 5 or the string "5".
    ''' </summary>
    Public Function FindShowItem(ByVal TmpColumnIndex As Integer, ByVal TmpValue As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer
        FindIndex = -1
        FindColumnIndex = TmpColumnIndex
        FindValue = TmpValue
        ' Requires a non-empty view, a valid column, a value other than DBNull and a start below
        ' the view count; otherwise FindIndex stays -1, so the Keep continuation also returns -1.
        If ShowItemCount > 0 AndAlso TmpColumnIndex > -1 AndAlso TmpColumnIndex < Column.Count AndAlso IsDBNull(TmpValue) = False AndAlso TmpStarIndex < ShowItemCount Then
            ' FindData gets one slot per view row in view order; slots before TmpStarIndex are
            ' left Nothing, and the search starts at TmpStarIndex anyway.
            Dim TmpCount As Integer = ShowItemId.Length - 1
            ReDim FindData(TmpCount)

            Dim TmpSourceItem As Integer
            For x As Integer = TmpStarIndex To TmpCount
                TmpSourceItem = ShowItemId(x)
                FindData(x) = SourceItem(TmpColumnIndex).Data(TmpSourceItem)
            Next
            ' The snapshot lets FindKeepShowItem continue without rereading the column.
            FindIndex = Array.IndexOf(FindData, TmpValue, TmpStarIndex)
        End If

        Return FindIndex
    End Function

    ''' <summary>
    ''' Finds the next match after the last hit in the same snapshot; rows edited, added or
    ''' reordered after the Find call are not seen. Once a search returns -1, further calls keep
    ''' returning -1 until a new Find.
    ''' </summary>
    Public Function FindKeepShowItem() As Integer
        If FindData.Length > 0 AndAlso FindIndex > -1 Then
            FindIndex = Array.IndexOf(FindData, FindValue, FindIndex + 1)
        End If
        Return FindIndex
    End Function

    ''' <summary>
    ''' Same search over the whole column by source row, returning a source row index. TmpStarIndex
    ''' must be within the column's Data length, or Array.IndexOf throws.
    ''' </summary>
    Public Function FindSourceItem(ByVal TmpColumnIndex As Integer, ByVal TmpValue As Object, Optional ByVal TmpStarIndex As Integer = 0) As Integer
        FindIndex = -1
        FindColumnIndex = TmpColumnIndex
        FindValue = TmpValue


        If SourceItemCount > 0 AndAlso TmpColumnIndex > -1 AndAlso TmpColumnIndex < Column.Count AndAlso IsDBNull(TmpValue) = False Then
            ':::陣列會複製
            FindData = SourceItem(TmpColumnIndex).Data.Clone()

            FindIndex = Array.IndexOf(FindData, TmpValue, TmpStarIndex)
        End If

        Return FindIndex

    End Function

    ''' <summary>
    ''' Continuation for FindSourceItem, working on its copied column snapshot.
    ''' </summary>
    Public Function FindKeepSourceItem() As Integer
        If FindData.Length > 0 AndAlso FindIndex > -1 Then
            FindIndex = Array.IndexOf(FindData, FindValue, FindIndex + 1)
        End If

        Return FindIndex

    End Function

#End Region

#Region "顯示"
    ':::將顯示項目索引資料備份
    Dim _ShowItemMemory() As Integer = Nothing
    ''' <summary>
    ''' Saves a copy of the current view order for ShowItemReturnMemory; ShowItemId must not be
    ''' Nothing here.
    ''' </summary>
    Public Sub ShowItemMemory()
        _ShowItemMemory = ShowItemId.Clone
    End Sub

    ':::將顯示項目索引資料備份回傳
    Public Sub ShowItemReturnMemory()
        ' Restores the saved order and count without touching the source rows, so rows added or
        ' removed since the save can leave saved ids pointing at shifted or missing rows.
        If IsNothing(_ShowItemMemory) = False Then
            ShowItemId = _ShowItemMemory.Clone
            ShowItemCount = ShowItemId.Length
        End If
    End Sub

    ':::顯示所有資料,FilterColumnIndex是負的代表沒有過濾資料  
    ':::SourceItemSelected Clear All
    Public Sub ShowAll()
        ' Shows every source row in source order, drops the filter column and last sort index, and
        ' clears all selections by reallocating the flags; with no rows both arrays become empty.
        FilterColumnIndex = -1
        LaseSortIndex = -1
        ShowItemId = GetSourceAllID()
        ReDim SourceItemSelected(SourceItemCount - 1)
        ShowItemCount = SourceItemCount
    End Sub

    ':::取得所有資料的顯示
    Private Function GetSourceAllID() As Integer()
        ' Identity mapping: for three source rows it returns {0,1,2}.
        Dim SourceCount As Integer = SourceItemCount - 1
        Dim TmpArray(SourceCount) As Integer
        For x As Integer = 0 To SourceCount
            TmpArray(x) = x
        Next
        Return TmpArray
    End Function
#End Region

#Region "過濾"
    ''' <summary>
    ''' -1 means no filter column; Filter and Remove(Integer()) read it to decide whether a filter
    ''' applies.
    ''' </summary>
    Public FilterColumnIndex As Integer = -1
    ''' <summary>
    ''' The pattern text interpreted by FilterStr, e.g. "A*,10-20".
    ''' </summary>
    Public FilterVar As Object = ""
    ':::過濾資料
    Public Sub Filter()
        ' Rebuilds the view from all source rows using FilterColumnIndex and FilterVar, clearing
        ' selections first. Both Select branches call FilterStr with the same text, so numeric
        ' ranges are recognised inside FilterStr. FilterVar must convert to String.
        If SourceItemCount > 0 Then
            UnSelectedAll()
            ' -1 shows everything; any other out-of-range index leaves the view as it was, apart
            ' from the cleared selections.
            If FilterColumnIndex = -1 Then
                ShowAll()
            ElseIf FilterColumnIndex >= 0 AndAlso FilterColumnIndex < Column.Count AndAlso Column.Count > 0 Then
                Dim TmpFilterType As String = FilterVar.GetType.ToString
                Dim TmpText As String = CType(FilterVar, String)
                Dim TmpTextArray() As String = TmpText.Split("-")
                If TmpTextArray.Length = 2 Then
                    If IsNumeric(TmpTextArray(0)) AndAlso IsNumeric(TmpTextArray(1)) Then
                        TmpFilterType = "NumericRegin"
                    End If
                End If
                Select Case TmpFilterType
                    Case "NumericRegin"
                        FilterStr(FilterColumnIndex, FilterVar.ToString)

                    Case Else
                        FilterStr(FilterColumnIndex, FilterVar.ToString)
                End Select
            End If

        Else
            ' With no source rows the view array becomes Nothing rather than an empty array.
            ShowItemCount = 0
            ShowItemId = Nothing
        End If
    End Sub

    ':::過濾文字
    Private Sub FilterStr(ByVal TmpColumnIndex As Integer, ByVal TmpFilterStr As String)
        ' Pattern and cells are upper-cased, so matching ignores case. Commas separate
        ' alternatives and a row is kept if any one matches. Token kinds: plain text is an exact
        ' match (0), "AB*" starts with (1), "*AB" ends with (2), "*AB*" contains (3, handled by
        ' Case Else), a leading "?" or full-width "？" matches by length only (4), and "min-max" is
        ' an inclusive numeric range (5). A token "*" or "**" shows all rows.
        TmpFilterStr = TmpFilterStr.ToUpper

        Dim CompareStr As String = ""
        Dim TmpFilterArray() As String = TmpFilterStr.Split(",")
        Dim TmpFilterCount As Integer = TmpFilterArray.Length - 1

        Dim Find As Boolean = False
        Dim x As Integer
        Dim FindAll As Boolean = False
        Dim TmpShowItemId As Integer = -1
        Dim TypeArray(TmpFilterCount), y As Integer
        Dim TmpStar As Integer
        Dim TmpNumberMin(TmpFilterCount), TmpNumberMax(TmpFilterCount), TmpNumber As Double
        Dim TmpNumberRegin() As String
        ' The result is built in a buffer sized for all source rows and trimmed at the end.
        ShowItemId = New Integer(SourceItemCount - 1) {}
        ':::過瀘
        ReDim TypeArray(TmpFilterArray.Length - 1) '將資料行類別給型別
        ReDim TmpNumberMin(TmpFilterArray.Length - 1)
        ReDim TmpNumberMax(TmpFilterArray.Length - 1)
        For x = 0 To TmpFilterCount
            TmpFilterArray(x) = TmpFilterArray(x).Trim()
            TypeArray(x) = 0 'FilterTypeEnum.No
            If TmpFilterArray(x) = "*" Then '設定"*"
                FindAll = True
            ElseIf TmpFilterArray(x) <> "" Then
                ' The whole token, "?" included, sets the length: "???" and "?AB" both match any
                ' three-character value.
                If TmpFilterArray(x).Substring(0, 1) = "?" OrElse TmpFilterArray(x).Substring(0, 1) = "？" Then '為0個字
                    TypeArray(x) = 4 'FilterTypeEnum.EqualStrLen
                ElseIf TmpFilterArray(x).Length > 1 Then
                    ' A range needs exactly two numeric parts, so "5-10" qualifies but "-5-3"
                    ' splits into three parts and is treated as text.
                    TmpNumberRegin = TmpFilterArray(x).Split("-")
                    If TmpNumberRegin.Length = 2 Then '數字區域間
                        If IsNumeric(TmpNumberRegin(0)) AndAlso IsNumeric(TmpNumberRegin(1)) Then
                            TypeArray(x) = 5 'FilterTypeEnum.Numeric
                            TmpNumberMin(x) = Convert.ToDouble(TmpNumberRegin(0))
                            TmpNumberMax(x) = Convert.ToDouble(TmpNumberRegin(1))

                            ' Reversed bounds are swapped: "10-5" becomes 5 to 10.
                            If TmpNumberMin(x) > TmpNumberMax(x) Then
                                TmpNumberMax(x) = TmpNumberMin(x)
                                TmpNumberMin(x) = Convert.ToDouble(TmpNumberRegin(1))
                            End If
                        End If
                    End If

                    ' Wildcard handling applies only to tokens that did not become numeric ranges.
                    If TypeArray(x) = 0 Then
                        ' "*AB*" is stored as "AB"; "**" alone means every row.
                        If TmpFilterArray(x).Substring(0, 1) = "*" AndAlso TmpFilterArray(x).Substring(TmpFilterArray(x).Length - 1, 1) = "*" Then '隨便值
                            TypeArray(x) = 3 'FilterTypeEnum.CanAny
                            If TmpFilterArray(x).Length = 2 Then '隨便值
                                FindAll = True
                            Else
                                TmpFilterArray(x) = TmpFilterArray(x).Substring(1, TmpFilterArray(x).Length - 2)
                            End If
                        ElseIf TmpFilterArray(x).Substring(0, 1) = "*" Then '字串尾段不理會值
                            TypeArray(x) = 2 'FilterTypeEnum.CanStart
                            TmpFilterArray(x) = TmpFilterArray(x).Substring(1, TmpFilterArray(x).Length - 1)
                        ElseIf TmpFilterArray(x).Substring(TmpFilterArray(x).Length - 1, 1) = "*" Then '字串頭段不理會值
                            TypeArray(x) = 1 'FilterTypeEnum.CanEnd
                            TmpFilterArray(x) = TmpFilterArray(x).Substring(0, TmpFilterArray(x).Length - 1)
                        End If
                    End If
                End If
            End If
        Next
        '一般全目錄
        If FindAll = True Then
            ' ShowAll also sets FilterColumnIndex to -1, so a wildcard-only pattern clears the
            ' filter column.
            ShowAll()
        Else

            TmpStar = -1
            TmpNumber = 0
            For y = 0 To SourceItemCount - 1
                Find = False
                ' Missing cells compare as empty text.
                If IsNothing(SourceItem(TmpColumnIndex).Data(y)) = False Then
                    CompareStr = SourceItem(TmpColumnIndex).Data(y).ToString.ToUpper
                Else
                    CompareStr = ""
                End If
                ' The first matching alternative ends the inner loop.
                For x = 0 To TmpFilterCount
                    Select Case TypeArray(x)
                        Case 0
                            If CompareStr = TmpFilterArray(x) Then
                                Find = True
                                Exit For
                            End If

                        Case 1

                            If CompareStr.IndexOf(TmpFilterArray(x)) = 0 Then
                                Find = True
                                Exit For
                            End If

                        Case 2

                            ' The last occurrence must sit at the very end: for "ABCAB" and "AB",
                            ' LastIndexOf is 3 = 5 - 2, so it matches.
                            TmpStar = CompareStr.LastIndexOf(TmpFilterArray(x))
                            If TmpStar > -1 AndAlso TmpStar = CompareStr.Length - TmpFilterArray(x).Length Then
                                Find = True
                                Exit For
                            End If
                        Case 4
                            ' Only the length is compared; the characters after "?" are ignored.
                            If CompareStr.Length = TmpFilterArray(x).Length Then
                                Find = True
                                Exit For
                            End If
                        Case 5
                            ' Non-numeric cells count as 0, so a range such as "0-10" also keeps
                            ' text and empty cells.
                            If IsNumeric(CompareStr) = True Then
                                TmpNumber = Convert.ToDouble(CompareStr)
                            Else
                                TmpNumber = 0
                            End If
                            If TmpNumber >= TmpNumberMin(x) AndAlso TmpNumber <= TmpNumberMax(x) Then
                                Find = True
                                Exit For
                            End If
                        ' Kind 3 lands here as a contains test.
                        Case Else
                            If CompareStr.IndexOf(TmpFilterArray(x)) >= 0 Then
                                Find = True
                                Exit For
                            End If
                    End Select

                Next

                If Find = True Then
                    TmpShowItemId += 1
                    ShowItemId(TmpShowItemId) = y
                End If
            Next
            ' When nothing matched, TmpShowItemId is -1 and the view becomes an empty array with
            ' count 0.
            ReDim Preserve ShowItemId(TmpShowItemId)
            ShowItemCount = TmpShowItemId + 1
        End If

    End Sub
#End Region

#Region "子過濾"
    ''' <summary>
    ''' Used only by SubFilter; Filter does not re-apply them.
    ''' </summary>
    Public SubFilterColumnIndex As Integer = -1
    Public SubFilterVar As Object = ""
    ':::子過濾資料
    Public Sub SubFilter()
        ' Narrows the current view instead of all source rows, clearing selections first. It does
        ' not change FilterColumnIndex, so a later Filter, including the one run by
        ' Remove(Integer()), rebuilds the view from the main filter alone.
        If ShowItemCount > 0 Then
            UnSelectedAll()
            ' An out-of-range column index leaves the view unchanged apart from the cleared
            ' selections.
            If SubFilterColumnIndex >= 0 AndAlso SubFilterColumnIndex < Column.Count AndAlso Column.Count > 0 Then
                Dim TmpFilterType As String = SubFilterVar.GetType.ToString
                Select Case TmpFilterType
                    Case Else
                        SubFilterStr(SubFilterColumnIndex, SubFilterVar.ToString)
                End Select
            End If
        Else
            ' An empty view is set to Nothing.
            ShowItemCount = 0
            ShowItemId = Nothing

        End If
    End Sub


    ':::子過濾文字
    Private Sub SubFilterStr(ByVal TmpColumnIndex As Integer, ByVal TmpFilterStr As String)
        ' Same token language and matching as FilterStr, but it walks ShowItemId, so the surviving
        ' rows keep their current order. A wildcard-only pattern leaves the view unchanged here,
        ' where FilterStr would show all rows.
        TmpFilterStr = TmpFilterStr.ToUpper

        Dim CompareStr As String = ""
        Dim TmpFilterArray() As String = TmpFilterStr.Split(",")
        Dim TmpFilterCount As Integer = TmpFilterArray.Length - 1

        Dim Find As Boolean = False
        Dim x As Integer
        Dim FindAll As Boolean = False
        Dim TmpShowItemId As Integer = -1
        Dim TypeArray(TmpFilterCount), y, z As Integer
        Dim TmpStar As Integer
        Dim TmpNumberMin(TmpFilterCount), TmpNumberMax(TmpFilterCount), TmpNumber As Double
        Dim TmpNumberRegin() As String
        ' Buffer sized for the current view, trimmed at the end.
        Dim TmpAllShowItemId(ShowItemCount - 1) As Integer
        ':::過瀘
        ReDim TmpNumberMin(TmpFilterArray.Length - 1)
        ReDim TmpNumberMax(TmpFilterArray.Length - 1)
        ReDim TypeArray(TmpFilterArray.Length - 1) '將資料行類別給型別
        For x = 0 To TmpFilterCount
            TmpFilterArray(x) = TmpFilterArray(x).Trim()
            TypeArray(x) = 0 'FilterTypeEnum.No
            If TmpFilterArray(x) = "*" Then '設定"*"
                FindAll = True
            ElseIf TmpFilterArray(x) <> "" Then
                If TmpFilterArray(x).Substring(0, 1) = "?" OrElse TmpFilterArray(x).Substring(0, 1) = "？" Then '為0個字
                    TypeArray(x) = 4 'FilterTypeEnum.EqualStrLen
                ElseIf TmpFilterArray(x).Length > 1 Then
                    TmpNumberRegin = TmpFilterArray(x).Split("-")
                    If TmpNumberRegin.Length = 2 Then '數字區域間
                        If IsNumeric(TmpNumberRegin(0)) AndAlso IsNumeric(TmpNumberRegin(1)) Then
                            TypeArray(x) = 5 'FilterTypeEnum.Numeric
                            TmpNumberMin(x) = Convert.ToDouble(TmpNumberRegin(0))
                            TmpNumberMax(x) = Convert.ToDouble(TmpNumberRegin(1))

                            If TmpNumberMin(x) > TmpNumberMax(x) Then
                                TmpNumberMax(x) = TmpNumberMin(x)
                                TmpNumberMin(x) = Convert.ToDouble(TmpNumberRegin(1))
                            End If
                        End If
                    End If

                    If TmpFilterArray(x).Substring(0, 1) = "*" AndAlso TmpFilterArray(x).Substring(TmpFilterArray(x).Length - 1, 1) = "*" Then '隨便值
                        TypeArray(x) = 3 'FilterTypeEnum.CanAny
                        If TmpFilterArray(x).Length = 2 Then '隨便值
                            FindAll = True
                        Else
                            TmpFilterArray(x) = TmpFilterArray(x).Substring(1, TmpFilterArray(x).Length - 2)
                        End If
                    ElseIf TmpFilterArray(x).Substring(0, 1) = "*" Then '字串尾段不理會值
                        TypeArray(x) = 2 'FilterTypeEnum.CanStart
                        TmpFilterArray(x) = TmpFilterArray(x).Substring(1, TmpFilterArray(x).Length - 1)
                    ElseIf TmpFilterArray(x).Substring(TmpFilterArray(x).Length - 1, 1) = "*" Then '字串頭段不理會值
                        TypeArray(x) = 1 'FilterTypeEnum.CanEnd
                        TmpFilterArray(x) = TmpFilterArray(x).Substring(0, TmpFilterArray(x).Length - 1)
                    End If
                End If
            End If
        Next
        '一般全目錄
        If ShowItemCount > 0 AndAlso FindAll = False Then

            TmpStar = -1
            z = 0
            TmpNumber = 0
            For y = 0 To ShowItemCount - 1
                ' z is the source row behind view position y.
                z = ShowItemId(y)
                Find = False
                If IsNothing(SourceItem(TmpColumnIndex).Data(z)) = False Then '有資料
                    CompareStr = SourceItem(TmpColumnIndex).Data(z).ToString.ToUpper
                Else
                    CompareStr = ""
                End If
                For x = 0 To TmpFilterCount
                    Select Case TypeArray(x)
                        Case 0
                            If CompareStr = TmpFilterArray(x) Then
                                Find = True
                                Exit For
                            End If

                        Case 1

                            If CompareStr.IndexOf(TmpFilterArray(x)) = 0 Then
                                Find = True
                                Exit For
                            End If

                        Case 2

                            TmpStar = CompareStr.LastIndexOf(TmpFilterArray(x))
                            If TmpStar > -1 AndAlso TmpStar = CompareStr.Length - TmpFilterArray(x).Length Then
                                Find = True
                                Exit For
                            End If
                        Case 4
                            If CompareStr.Length = TmpFilterArray(x).Length Then
                                Find = True
                                Exit For
                            End If
                        Case 5
                            If IsNumeric(CompareStr) = True Then
                                TmpNumber = Convert.ToDouble(CompareStr)
                            Else
                                TmpNumber = 0
                            End If
                            If TmpNumber >= TmpNumberMin(x) AndAlso TmpNumber <= TmpNumberMax(x) Then
                                Find = True
                                Exit For
                            End If
                        Case Else
                            If CompareStr.IndexOf(TmpFilterArray(x)) >= 0 Then
                                Find = True
                                Exit For
                            End If
                    End Select

                Next

                If Find = True Then
                    TmpShowItemId += 1
                    TmpAllShowItemId(TmpShowItemId) = z

                End If
            Next
            ReDim Preserve TmpAllShowItemId(TmpShowItemId)
            ' If no row matched, the view becomes an empty array with count 0.
            ShowItemId = TmpAllShowItemId.Clone
            ShowItemCount = TmpShowItemId + 1
        End If

    End Sub
#End Region

#Region "隱藏重複"
    ''' <summary>
    ''' Keeps one row per distinct upper-cased value of the column within the current view; an
    ''' invalid index only shows an error box. The result is in the sorted order of the values, not
    ''' the previous view order. For example, values "b", "A", "a", "C" leave three rows, one each
    ''' for A, B and C.
    ''' </summary>
    Public Sub HideDuplicate(ByVal TmpColumnIndex As Integer)
        If TmpColumnIndex > Me.Column.Count - 1 OrElse TmpColumnIndex < 0 Then
            MessageBox.Show("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Me.ShowItemCount > 1 Then '顯示資料超過一行
            Dim TmpItems As String
            Dim y As Integer
            Dim x As Integer
            Dim ItemIds() As Integer
            Dim TmpCount As Integer
            TmpCount = ShowItemCount - 1
            ReDim ItemIds(TmpCount)
            Dim Items() As String
            ReDim Items(TmpCount)
            Dim TmpShowItemIds() As Integer
            For x = 0 To TmpCount
                ItemIds(x) = ShowItemId(x)
                If IsNothing(SourceItem(TmpColumnIndex).Data(ItemIds(x))) = False Then
                    Items(x) = SourceItem(TmpColumnIndex).Data(ItemIds(x)).ToString.ToUpper
                Else
                    Items(x) = ""
                End If

            Next

            ' Array.Sort(keys, items) reorders the source ids together with their texts, bringing
            ' equal values next to each other. The sort is not stable, so which row of a duplicate
            ' group survives is not fixed by the earlier view order.
            Array.Sort(Items, ItemIds)
            TmpItems = ""
            ReDim TmpShowItemIds(TmpCount)
            y = 0
            ' The first sorted row is always kept; the loop starts by comparing it with itself, so
            ' it is not added twice.
            TmpShowItemIds(0) = ItemIds(0)
            TmpItems = Items(0)
            For x = 0 To TmpCount
                If TmpItems <> Items(x) Then
                    y += 1
                    TmpItems = Items(x)
                    TmpShowItemIds(y) = ItemIds(x)
                End If
            Next

            ReDim Preserve TmpShowItemIds(y)
            ' Selection flags and the last sort index are left as they were.
            ShowItemId = CType(TmpShowItemIds.Clone, Integer())
            ShowItemCount = TmpShowItemIds.Length
        End If
    End Sub

#End Region

#Region "顯示重複"
    ''' <summary>
    ''' Keeps only rows whose upper-cased value occurs at least twice in the view, grouped by value
    ''' in sorted order; an invalid index only shows an error box. For sorted values A, A, B, C, C,
    ''' C the view becomes the two A rows followed by the three C rows.
    ''' </summary>
    Public Sub ShowDuplicate(ByVal TmpColumnIndex As Integer)
        If TmpColumnIndex > Me.Column.Count - 1 OrElse TmpColumnIndex < 0 Then
            MessageBox.Show("ColumnIndex surpasses the biggest upper limit", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Me.ShowItemCount > 1 Then '顯示資料超過一行
            Dim TmpItems As String
            Dim x As Integer
            Dim ItemIds() As Integer
            Dim TmpCount As Integer
            Dim Items() As String
            Dim AllItemIds() As Integer
            Dim PointID As Integer
            Dim ShowRepeat As Boolean


            TmpCount = ShowItemCount - 1
            ReDim ItemIds(TmpCount)
            ReDim Items(TmpCount)
            For x = 0 To TmpCount
                ItemIds(x) = ShowItemId(x)
                If IsNothing(SourceItem(TmpColumnIndex).Data(ItemIds(x))) = False Then
                    Items(x) = SourceItem(TmpColumnIndex).Data(ItemIds(x)).ToString.ToUpper
                Else
                    Items(x) = ""
                End If
            Next

            ' Sorting brings equal values together so a single pass can find the runs.
            Array.Sort(Items, ItemIds)

            ''不排除前後重複
            TmpItems = ""

            ReDim AllItemIds(TmpCount)
            PointID = -1
            ShowRepeat = False
            TmpItems = Items(0)
            ' The first repeat in a run also adds the row before it (x - 1); ShowRepeat stops that
            ' row being added again for the rest of the run.
            For x = 1 To TmpCount
                If TmpItems <> Items(x) Then
                    TmpItems = Items(x)
                    ShowRepeat = False

                Else

                    If ShowRepeat = False Then
                        PointID += 1
                        AllItemIds(PointID) = ItemIds(x - 1)

                        ShowRepeat = True
                    End If
                    PointID += 1
                    AllItemIds(PointID) = ItemIds(x)

                End If

            Next
            ' With no repeated value the view becomes empty.
            If PointID >= 0 Then

                ReDim Preserve AllItemIds(PointID)
                ShowItemId = AllItemIds.Clone
                ShowItemCount = AllItemIds.Length
            Else
                ShowItemId = New Integer() {}
                ShowItemCount = 0
            End If
        End If
    End Sub
#End Region

#Region "Add & Remove"
    ':::刪除選擇到索引之資料
    Public Sub Remove(ByVal TmpIndex() As Integer)
        ' TmpIndex holds view positions; each is marked by its source row in TmpSelectId, so a
        ' position listed twice is harmless. The kept rows are copied in source order into new
        ' column arrays and back, then the view is rebuilt: the filter is re-applied if one is
        ' set, otherwise all rows are shown, and the last sort is repeated. Selections are
        ' cleared. For example, removing source rows 1 and 3 of five keeps 0, 2 and 4, now
        ' numbered 0, 1 and 2.
        If IsNothing(TmpIndex) = False AndAlso ShowItemCount > 0 Then
            Dim x As Integer
            Dim SourceStartID As Integer
            Dim SourceColumnCountID As Integer = SourceItemCount - 1
            Dim ShowCount As Integer
            Dim NewShowCount As Integer
            Dim TmpSelectId() As Integer
            ReDim TmpSelectId(SourceColumnCountID)
            ShowCount = 0
            For x = 0 To TmpIndex.Length - 1
                TmpSelectId(ShowItemId(TmpIndex(x))) = 1
            Next
            Dim y As Integer
            Dim TmpColumnCountCompare As Integer = Column.Count - 1
            Dim NewSource(TmpColumnCountCompare) As ClassMdbViewDataBase
            ' The new columns keep each old column's DataType and sort order.
            For x = 0 To TmpColumnCountCompare
                NewSource(x) = New ClassMdbViewDataBase(SourceColumnCountID)
                NewSource(x).DataSortOrder = SourceItem(x).DataSortOrder
                NewSource(x).DataType = SourceItem(x).DataType
            Next
            ShowCount = 0
            NewShowCount = -1
            For SourceStartID = 0 To SourceColumnCountID
                If TmpSelectId(SourceStartID) <> 1 Then
                    ShowCount += 1
                    NewShowCount += 1
                    For y = 0 To TmpColumnCountCompare
                        NewSource(y).Data(NewShowCount) = SourceItem(y).Data(SourceStartID)
                    Next
                End If
            Next

            ' ShowCount is the number of kept rows.
            SourceItemCount = ShowCount

            If SourceItemCount > 0 Then
                For y = 0 To TmpColumnCountCompare
                    ReDim Preserve NewSource(y).Data(NewShowCount)
                    SourceItem(y).Data = CType(NewSource(y).Data.Clone, Object())
                Next
            Else
                For y = 0 To TmpColumnCountCompare
                    ' Removing every row leaves each column's Data as Nothing.
                    SourceItem(y).Data = Nothing
                Next
            End If

            ' Rebuilding from the main filter drops any SubFilter or duplicate view.
            If FilterColumnIndex > -1 Then
                Filter()
            Else
                ShowItemId = GetSourceAllID()
                ReDim SourceItemSelected(SourceItemCount - 1)
                ShowItemCount = SourceItemCount
            End If
            ' Repeating the last sort restores the ordering the view had.
            If LaseSortIndex > -1 Then
                Sort()
            End If

        End If
    End Sub

    ':::刪除選擇到索引之資料
    Public Sub Remove(ByVal TmpIndex As Integer)
        ' Removes the row at view position TmpIndex from the source as well. Later source rows and
        ' their selection flags shift down one place, the position leaves ShowItemId, and ids
        ' above the deleted row are decremented so they still point to the same records. Filter
        ' and sort are not re-run, so the remaining order is kept. For example, ShowItemId {2,0,3}
        ' with position 0 removed becomes {0,2}.
        If TmpIndex > -1 AndAlso TmpIndex < ShowItemCount AndAlso ShowItemCount > 0 Then
            Dim x As Integer
            Dim TmpColumnCountCompare As Integer = Column.Count - 1
            Dim SourceID As Integer = ShowItemId(TmpIndex)
            Dim z As Integer
            ' The last source row needs no shifting, only the final shrink.
            If SourceID < SourceItemCount - 1 Then
                For z = 0 To TmpColumnCountCompare
                    Array.Copy(SourceItem(z).Data, SourceID + 1, SourceItem(z).Data, SourceID, SourceItemCount - SourceID - 1)
                Next
                ' The flags shift with the rows, so selections stay on the same records.
                Array.Copy(SourceItemSelected, SourceID + 1, SourceItemSelected, SourceID, SourceItemCount - SourceID - 1)
            End If

            If TmpIndex < ShowItemCount - 1 Then

                '空間備移  
                Array.Copy(ShowItemId, TmpIndex + 1, ShowItemId, TmpIndex, ShowItemCount - TmpIndex - 1)
            End If

            ShowItemCount -= 1

            ' When the last visible row goes, only the count is set to 0.
            If ShowItemCount < 1 Then
                ShowItemCount = 0
            Else
                ReDim Preserve ShowItemId(ShowItemCount - 1)

                ' Renumbering after the shift: ids above the deleted source row move down by one.
                For x = 0 To ShowItemCount - 1
                    If ShowItemId(x) > SourceID Then
                        ShowItemId(x) -= 1
                    End If
                Next
            End If
            ' The source arrays shrink by one element after the shift has moved the deleted row's
            ' slot to the end.
            SourceItemCount -= 1

            If SourceItemCount < 1 Then
                For z = 0 To TmpColumnCountCompare
                    SourceItem(z).Data = Nothing
                Next
            Else
                For z = 0 To TmpColumnCountCompare
                    ReDim Preserve SourceItem(z).Data(SourceItemCount - 1)
                    ReDim Preserve SourceItemSelected(SourceItemCount - 1)
                Next
            End If

        End If
    End Sub

    ':::刪除選擇到索引之資料(來源資料)
    ''' <summary>
    ''' 刪除選擇到索引之資料(來源)
    ''' </summary>
    ''' <param name="TmpID"></param>
    ''' <remarks></remarks>
    Public Sub RemoveInAll(ByVal TmpID As Integer)
        Dim x As Integer
        Dim TmpColumnCountCompare As Integer = Column.Count - 1
        Dim ShowItemIndex As Integer
        Dim z As Integer

        ' Works like Remove(Integer), but TmpID is a source row index. The row leaves the visible
        ' list only if it was visible; ids above it shift down either way.
        If TmpID > -1 AndAlso TmpID < SourceItemCount Then
            If TmpID < SourceItemCount - 1 Then
                For z = 0 To TmpColumnCountCompare
                    Array.Copy(SourceItem(z).Data, TmpID + 1, SourceItem(z).Data, TmpID, SourceItemCount - TmpID - 1)
                Next
                Array.Copy(SourceItemSelected, TmpID + 1, SourceItemSelected, TmpID, SourceItemCount - TmpID - 1)
            End If


            ' Array.IndexOf over ShowItemId finds where the row is shown, or -1 when a filter
            ' hides it.
            ShowItemIndex = Array.IndexOf(ShowItemId, TmpID)

            If ShowItemIndex > -1 AndAlso ShowItemIndex < ShowItemCount AndAlso ShowItemCount > 0 Then

                If ShowItemIndex < ShowItemCount - 1 Then
                    '空間備移  
                    Array.Copy(ShowItemId, ShowItemIndex + 1, ShowItemId, ShowItemIndex, ShowItemCount - ShowItemIndex - 1)
                End If

                ShowItemCount -= 1

                If ShowItemCount < 1 Then
                    ShowItemCount = 0
                Else
                    ReDim Preserve ShowItemId(ShowItemCount - 1)

                    For x = 0 To ShowItemCount - 1
                        If ShowItemId(x) > TmpID Then
                            ShowItemId(x) -= 1
                        End If
                    Next
                End If
            Else
                ' A hidden row only requires renumbering the visible ids above it.
                For x = 0 To ShowItemCount - 1
                    If ShowItemId(x) > TmpID Then
                        ShowItemId(x) -= 1
                    End If
                Next
            End If

            SourceItemCount -= 1

            If SourceItemCount < 1 Then
                For z = 0 To TmpColumnCountCompare
                    SourceItem(z).Data = Nothing
                Next
            Else
                For z = 0 To TmpColumnCountCompare
                    ReDim Preserve SourceItem(z).Data(SourceItemCount - 1)
                    ReDim Preserve SourceItemSelected(SourceItemCount - 1)
                Next
            End If
        End If

    End Sub

    ':::刪除最後一筆並回傳ID
    Public Function RemoveLast(Optional ByVal TmpRemoveCount As Integer = 1) As Integer
        ' Drops the TmpRemoveCount highest source rows and any view entries pointing at them,
        ' keeping the order of the rest. It returns ShowItemCount - 1 as it was before the
        ' removal, or -1 when the view empties, the count is out of range, or all rows are
        ' removed. For example, ten rows all visible and a count of 3 return 9 and leave seven
        ' rows.
        Dim TmpReturn As Object = -1
        If TmpRemoveCount > 0 AndAlso TmpRemoveCount <= SourceItemCount Then
            If TmpRemoveCount = SourceItemCount Then
                ' Removing every row goes through RemoveAll, which keeps the columns.
                Me.RemoveAll()
            Else

                Dim TmpSourceCount As Integer = SourceItemCount - TmpRemoveCount
                Dim TmpSourceCountCompare As Integer = TmpSourceCount - 1
                Dim TmpColumnCountCompare As Integer = Column.Count - 1
                Dim x As Integer
                For x = 0 To TmpColumnCountCompare
                    ReDim Preserve SourceItem(x).Data(TmpSourceCountCompare)
                Next

                ' TmpColumnCountCompare is reused here as the last view position.
                TmpColumnCountCompare = ShowItemCount - 1
                Dim TmpID(TmpColumnCountCompare) As Integer
                Dim TmpShowCount As Integer = -1
                For x = 0 To TmpColumnCountCompare
                    ' Only entries pointing below the new row count survive, in their existing
                    ' order.
                    If ShowItemId(x) < TmpSourceCount Then
                        TmpShowCount += 1
                        TmpID(TmpShowCount) = ShowItemId(x)
                    End If
                Next

                If TmpShowCount > -1 Then
                    ReDim Preserve TmpID(TmpShowCount)
                    ShowItemId = CType(TmpID.Clone, Integer())
                    TmpReturn = ShowItemCount - 1
                    ShowItemCount = TmpID.Length
                Else
                    ShowItemId = New Integer() {}
                    TmpReturn = -1
                    ShowItemCount = 0
                End If

                SourceItemCount = TmpSourceCount
            End If

        End If

        Return CInt(TmpReturn)

    End Function

    ':::新增FirstAddCountID,失敗回傳-1
    Public Function Add(Optional ByVal TmpAddCount As Integer = 1) As Integer
        ' Appends TmpAddCount empty rows (cells Nothing) to every column and to the end of the
        ' view, and returns the view position of the first new row, or -1 when TmpAddCount is not
        ' positive. New rows bypass the filter and the sort. For example, with 5 source rows and 3
        ' visible, Add(2) creates source rows 5 and 6 at view positions 3 and 4 and returns 3.
        Add = -1
        If TmpAddCount > 0 Then
            Dim y As Integer
            Dim TmpColumnCount As Integer = Column.Count - 1
            Dim TmpSourceFinalIndex As Integer = SourceItemCount + TmpAddCount - 1
            Dim TmpShowFinalIndex As Integer = ShowItemCount + TmpAddCount - 1
            For y = 0 To TmpColumnCount
                ReDim Preserve SourceItem(y).Data(TmpSourceFinalIndex)
            Next
            ReDim Preserve ShowItemId(TmpShowFinalIndex)

            ReDim Preserve SourceItemSelected(TmpSourceFinalIndex)


            ' Each new view slot points at the matching new source row: view 3 to source 5 and
            ' view 4 to source 6 in that example.
            For y = ShowItemCount To TmpShowFinalIndex
                ShowItemId(y) = SourceItemCount + (y - ShowItemCount)
            Next
            ' The return value is taken before the counts grow; ShowItemCount is raised before
            ' SourceItemCount, so the show event fires first.
            Add = ShowItemCount
            ShowItemCount += TmpAddCount
            SourceItemCount += TmpAddCount

        End If
    End Function

    ':::新增一行
    Public Function AddColumn(ByVal TmpName As String, ByVal TmpValType As TypeCode, Optional ByVal TmpText As String = "", Optional ByVal TmpValue() As Object = Nothing) As Object
        ''TmpValType設定 如 TypeCode.Boolean
        TmpName = TmpName.Trim
        ' Appends a column of type TmpValType and returns its index; an empty text defaults to the
        ' trimmed name. Values shorter than the row count are padded with Nothing, while a longer
        ' array grows every other column to its length with Nothing cells and raises
        ' SourceItemCount. The view is then reset through ShowAll, dropping filter, sort and
        ' selections. For example, with four rows a six-value array makes six rows, and a
        ' two-value array is padded to four.
        TmpText = TmpText.Trim
        If TmpText = "" Then
            TmpText = TmpName
        End If

        Dim x As Integer
        Dim TmpColumnIndex As Integer = Column.Count
        Dim TmpColumnCountCompare As Integer = Column.Count
        Dim TmpSourceItemCountCompare As Integer = SourceItemCount
        ' With no values and no rows, Data is left as ClassMdbViewDataBase creates it.
        If IsNothing(TmpValue) Then
            If TmpSourceItemCountCompare > 0 Then
                ReDim TmpValue(TmpSourceItemCountCompare - 1)
            End If
        Else
            ' Equal lengths keep the array as it is.
            If SourceItemCount >= TmpValue.Length Then
                ReDim Preserve TmpValue(TmpSourceItemCountCompare - 1)
            Else
                TmpSourceItemCountCompare = TmpValue.Length
                For x = 0 To TmpColumnCountCompare - 1
                    ReDim Preserve SourceItem(x).Data(TmpSourceItemCountCompare - 1)
                Next
            End If
        End If

        ' ReDim Preserve also creates SourceItem when it is Nothing, so the first column can be
        ' added to an empty instance.
        ReDim Preserve SourceItem(TmpColumnCountCompare)
        SourceItem(TmpColumnCountCompare) = New ClassMdbViewDataBase
        ' SortOrder.None makes the first sort on this column ascending.
        SourceItem(TmpColumnCountCompare).DataSortOrder = SortOrder.None
        SourceItem(TmpColumnCountCompare).DataType = TmpValType

        If TmpSourceItemCountCompare > 0 Then

            ' The values are cloned, so later changes to the caller's array do not reach the
            ' column.
            SourceItem(TmpColumnCountCompare).Data = CType(TmpValue.Clone, Object())
        End If

        Column.Add(TmpName, TmpText, -1)
        SourceItemCount = TmpSourceItemCountCompare

        ShowAll()
        Return TmpColumnIndex

    End Function

    ':::新增一行
    Public WriteOnly Property ColumnSetItem(ByVal TmpColumnIndex As Integer) As Object
        Set(ByVal value As Object)
            ' Replaces the data of one column. Arrays of the listed numeric element types are
            ' copied element by element into an Object(), since a value-type array such as
            ' Integer() cannot be treated as Object(); other arrays are stored through Clone.
            ' Shorter columns are then padded with Nothing, SourceItemCount is raised if the new
            ' data is longer, and ShowAll resets the view.
            Dim x, y As Integer
            ' The runtime type is matched by its full name, e.g. "System.Int32[]".
            Select Case value.GetType.ToString
                Case "System.Int32[]", "System.Int16[]", "System.Int64[]", "System.UInt32[]" _
                    , "System.UInt16[]", "System.UInt64[]", "System.Double[]", "System.Single[]" _
                    , "System.Byte[]"
                    Dim Var As Object()
                    y = UBound(value)
                    ReDim Var(y)

                    For x = 0 To y
                        Var(x) = value(x)
                    Next
                    SourceItem(TmpColumnIndex).Data = Var.Clone
                Case Else
                    SourceItem(TmpColumnIndex).Data = value.Clone
            End Select
            Dim TmpCount As Integer = SourceItem(TmpColumnIndex).Data.Length - 1
            Dim TmpColumnCountCompare As Integer = Column.Count - 1
            ' Every other column's Data must already be an array here.
            For x = 0 To TmpColumnCountCompare
                If x <> TmpColumnIndex Then
                    If SourceItem(x).Data.Length - 1 < TmpCount Then
                        ReDim Preserve SourceItem(x).Data(TmpCount)
                    End If
                End If
            Next

            ' The count only grows; a shorter array leaves this column shorter than the row count.
            If SourceItemCount < TmpCount + 1 Then
                SourceItemCount = TmpCount + 1
            End If

            ShowAll()
        End Set
    End Property


#End Region

#Region "排序"

    ''' <summary>
    ''' Repeats the last sort on the same column with its stored direction and no sub key;
    ''' Remove(Integer()) calls it to restore ordering.
    ''' </summary>
    Public Sub Sort()
        If ShowItemCount > 0 AndAlso LaseSortIndex < Column.Count AndAlso LaseSortIndex > -1 Then
            Sort(LaseSortIndex, SourceItem(LaseSortIndex).DataSortOrder, -1)
        End If
    End Sub

    ':::排序,設定輸入查詢值,排序顯示列順序,選項回傳則重新設定欄位區域
    Public Sub Sort(ByVal SortColumnIndex As Integer, Optional ByVal TmpSortType As SortOrder = SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)
        ' Every public sort goes through SortTypeIsNumeric, which builds Double or String keys.
        SortTypeIsNumeric(SortColumnIndex, TmpSortType, SubSortColumnIndex)

    End Sub
    ':::設定輸入查詢值,排序顯示列順序,選項回傳則重新設定欄位區域Property Data() As Object
    Dim LaseSortIndex As Integer = -1
    ''' <summary>
    ''' Sorts the view by raw cell objects. Null and DBNull cells are replaced by a fill value
    ''' chosen from the column's DataType ("" for text-like types, 0 for numeric types, False for
    ''' Boolean), numeric columns use the numeric comparers, and a sub key goes through
    ''' SortType.Sort2. ShowItemId is reordered together with the keys; the source data is not
    ''' moved.
    ''' </summary>
    Private Sub SortTypeIsStr(ByVal SortColumnIndex As Integer, Optional ByVal TmpSortType As SortOrder = SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)
        Static TmpOldSort As Integer = -1
        ':::資料數

        Dim TmpShowItemCountCompare As Integer = ShowItemCount - 1
        If ShowItemCount > 0 AndAlso SortColumnIndex < Column.Count AndAlso SortColumnIndex > -1 Then

            Dim x As Integer
            Dim TmpFind As Integer
            Dim TmpSourceData(TmpShowItemCountCompare) As Object
            Dim TmpSortData(TmpShowItemCountCompare) As Object
            Dim TmpNullSort As Object = Nothing
            Dim TmpSubNullSort As Object = Nothing
            Dim BrankIsNumber As Boolean = False
            Dim SubBrankIsNumber As Boolean = False

            ' Types outside these lists leave the fill value Nothing.
            Select Case SourceItem(SortColumnIndex).DataType
                Case TypeCode.String, TypeCode.Char, TypeCode.DateTime, TypeCode.Object
                    TmpNullSort = ""
                Case TypeCode.SByte, TypeCode.Byte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, _
                    TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, _
                    TypeCode.Decimal

                    TmpNullSort = 0
                    BrankIsNumber = True
                Case TypeCode.Boolean
                    TmpNullSort = False
            End Select

            If SubSortColumnIndex > -1 Then
                Select Case SourceItem(SubSortColumnIndex).DataType
                    Case TypeCode.String, TypeCode.Char, TypeCode.DateTime, TypeCode.Object
                        TmpSubNullSort = ""
                    Case TypeCode.SByte, TypeCode.Byte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, _
                        TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, _
                        TypeCode.Decimal
                        TmpSubNullSort = 0
                        SubBrankIsNumber = True
                    Case TypeCode.Boolean
                        TmpSubNullSort = False
                End Select
            End If

            ' Keys are gathered in view order, so key x belongs with ShowItemId(x).
            For x = 0 To TmpShowItemCountCompare
                TmpFind = ShowItemId(x)
                Dim TmpValue1 As Object = SourceItem(SortColumnIndex).Data(TmpFind)
                ':::DateTime也必須用容錯及零不識別(會變1899/12/30 
                If IsDBNull(TmpValue1) = False AndAlso IsNothing(TmpValue1) = False Then
                    TmpSourceData(x) = TmpValue1
                Else '容錯機制
                    TmpSourceData(x) = TmpNullSort
                End If
                If SubSortColumnIndex > -1 Then
                    Dim TmpValue2 As Object = SourceItem(SubSortColumnIndex).Data(TmpFind)
                    ':::DateTime也必須用容錯及零不識別(會變1899/12/30 
                    If IsDBNull(TmpValue2) = False AndAlso IsNothing(TmpValue2) = False Then
                        TmpSortData(x) = TmpValue2 
                    Else '容錯機制
                        TmpSortData(x) = TmpSubNullSort
                    End If
                End If
            Next

            ' SortOrder.None is sorted ascending and stored as Ascending.
            If SubSortColumnIndex = -1 Then
                If BrankIsNumber Then

                    Select Case TmpSortType
                        Case SortOrder.None
                            TmpSortType = SortOrder.Ascending
                            ' Array.Sort(keys, items, comparer) moves each ShowItemId entry
                            ' together with its key.
                            Array.Sort(TmpSourceData, ShowItemId, SortIComparerNumeric)
                        Case SortOrder.Ascending
                            Array.Sort(TmpSourceData, ShowItemId, SortIComparerNumeric)
                        Case Else
                            Array.Sort(TmpSourceData, ShowItemId, SortReverserIComparerNumeric)
                    End Select

                Else
                    Select Case TmpSortType
                        Case SortOrder.None
                            TmpSortType = SortOrder.Ascending
                            Array.Sort(TmpSourceData, ShowItemId, SortIComparer)
                        Case SortOrder.Ascending
                            Array.Sort(TmpSourceData, ShowItemId, SortIComparer)
                        Case Else
                            Array.Sort(TmpSourceData, ShowItemId, SortReverserIComparer)
                    End Select
                End If
            Else
                ' Both keys are sorted in the same direction.
                Select Case TmpSortType
                    Case SortOrder.None
                        TmpSortType = SortOrder.Ascending
                        SortType.SortMode = ClassSortType.SortModeEnum.Add
                        SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                    Case SortOrder.Ascending
                        SortType.SortMode = ClassSortType.SortModeEnum.Add
                        SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                    Case Else
                        SortType.SortMode = ClassSortType.SortModeEnum.Decrease
                        SortType.Sort2Mode = ClassSortType.SortModeEnum.Decrease
                End Select

                SortType.Sort2(TmpSourceData, TmpSortData, ShowItemId)
            End If

            ' Stored so that Sort() and callers can read the current direction of this column.
            SourceItem(SortColumnIndex).DataSortOrder = TmpSortType

            LaseSortIndex = SortColumnIndex
        End If

    End Sub

    ':::設定輸入查詢值,排序顯示列順序,選項回傳則重新設定欄位區域
    ''' <summary>
    ''' 設定輸入查詢值,排序顯示列順序,選項回傳則重新設定欄位區域
    ''' </summary>
    ''' <param name="SortColumnIndex"></param>
    ''' <param name="TmpSortType"></param>
    ''' <param name="SubSortColumnIndex"></param>
    ''' <remarks></remarks>
    Private Sub SortTypeIsNumeric(ByVal SortColumnIndex As Integer, Optional ByVal TmpSortType As SortOrder = SortOrder.Ascending, Optional ByVal SubSortColumnIndex As Integer = -1)
        ' Sorts the view with typed keys: numeric columns become Double arrays, all others String
        ' arrays converted with CType. Missing or non-numeric cells in numeric columns get a very
        ' large negative fill, and missing text cells get "". Without a sub key the numeric or
        ' string comparer pair sorts ShowItemId with the keys; with one, SortType.Sort2 receives
        ' the main and sub key arrays in matching kinds.
        Static TmpOldSort As Integer = -1

        ':::資料數
        Dim TmpShowItemCountCompare As Integer = ShowItemCount - 1
        If ShowItemCount > 0 AndAlso SortColumnIndex < Column.Count AndAlso SortColumnIndex > -1 Then

            Dim x As Integer
            Dim TmpFind As Integer
            Dim TmpSourceDataStr(TmpShowItemCountCompare) As String
            Dim TmpSourceData(TmpShowItemCountCompare) As Double
            Dim TmpSortDataStr(TmpShowItemCountCompare) As String
            Dim TmpSortData(TmpShowItemCountCompare) As Double
            Dim TmpNullSort As Object = Nothing
            Dim TmpSubNullSort As Object = Nothing
            Dim BrankIsNumber As Boolean = False
            Dim SubBrankIsNumber As Boolean = False
            Select Case SourceItem(SortColumnIndex).DataType
                Case TypeCode.String, TypeCode.Char, TypeCode.DateTime, TypeCode.Object
                    TmpNullSort = ""
                    TmpNullSort = CType(TmpNullSort, String)
                Case TypeCode.SByte, TypeCode.Byte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, _
                    TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, _
                    TypeCode.Decimal
                    ' The large negative fill puts unreadable numeric cells below ordinary values
                    ' in an ascending numeric order.
                    TmpNullSort = -999999999999999999
                    TmpNullSort = CType(TmpNullSort, Double)
                    BrankIsNumber = True
                Case TypeCode.Boolean
                    TmpNullSort = False
                    TmpNullSort = CType(TmpNullSort, Boolean)
            End Select

            ':::為數字
            ''如果為數字
            If SubSortColumnIndex > -1 Then
                Select Case SourceItem(SubSortColumnIndex).DataType
                    Case TypeCode.String, TypeCode.Char, TypeCode.DateTime, TypeCode.Object
                        TmpSubNullSort = ""
                        TmpSubNullSort = CType(TmpSubNullSort, String)
                    Case TypeCode.SByte, TypeCode.Byte, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64, _
                        TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, _
                        TypeCode.Decimal
                        TmpSubNullSort = -999999999999999999
                        TmpSubNullSort = CType(TmpSubNullSort, Double)
                        SubBrankIsNumber = True
                    Case TypeCode.Boolean
                        TmpSubNullSort = False
                        TmpSubNullSort = CType(TmpSubNullSort, Boolean)
                End Select

            End If

            If BrankIsNumber Then
                For x = 0 To TmpShowItemCountCompare
                    TmpFind = ShowItemId(x)
                    Dim TmpNum As Double = 0
                    ' IsNumeric guards the conversion, so text such as "n/a" in a numeric column
                    ' takes the fill value instead of throwing, while numeric text such as "12"
                    ' converts.
                    If IsNumeric(SourceItem(SortColumnIndex).Data(TmpFind)) = True Then
                        TmpNum = CType(SourceItem(SortColumnIndex).Data(TmpFind), Double)
                        TmpSourceData(x) = TmpNum
                    Else
                        TmpSourceData(x) = CType(TmpNullSort, Double)
                    End If

                    If SubSortColumnIndex > -1 Then
                        If SubBrankIsNumber Then
                            TmpNum = 0
                            If IsNumeric(SourceItem(SubSortColumnIndex).Data(TmpFind)) = True Then
                                TmpNum = CType(SourceItem(SubSortColumnIndex).Data(TmpFind), Double)
                                TmpSortData(x) = TmpNum
                            Else
                                TmpSortData(x) = CType(TmpSubNullSort, Double)
                            End If
                        Else
                            Dim TmpValue2 As String = Nothing
                            ' CType turns dates and numbers into their text, so such columns sort
                            ' by that text; a Nothing cell stays Nothing and takes the fill value.
                            If IsDBNull(SourceItem(SubSortColumnIndex).Data(TmpFind)) = False Then
                                TmpValue2 = CType(SourceItem(SubSortColumnIndex).Data(TmpFind), String)
                            End If
                            ':::DateTime也必須用容錯及零不識別(會變1899/12/30 
                            If IsDBNull(TmpValue2) = False AndAlso IsNothing(TmpValue2) = False Then
                                TmpSortDataStr(x) = TmpValue2 
                            Else '容錯機制
                                TmpSortDataStr(x) = CType(TmpSubNullSort, String)
                            End If
                        End If
                    End If
                Next

            Else
                ' Non-numeric main column: the keys are strings for the string comparers.
                For x = 0 To TmpShowItemCountCompare
                    TmpFind = ShowItemId(x)
                    Dim TmpValue1 As String = Nothing
                    If IsDBNull(SourceItem(SortColumnIndex).Data(TmpFind)) = False Then
                        TmpValue1 = CType(SourceItem(SortColumnIndex).Data(TmpFind), String)
                    End If
                    ':::DateTime也必須用容錯及零不識別(會變1899/12/30 
                    If IsDBNull(TmpValue1) = False AndAlso IsNothing(TmpValue1) = False Then
                        TmpSourceDataStr(x) = TmpValue1
                    Else '容錯機制
                        TmpSourceDataStr(x) = CType(TmpNullSort, String)
                    End If

                    If SubSortColumnIndex > -1 Then
                        If SubBrankIsNumber Then
                            Dim TmpNum As Double = 0
                            If IsNumeric(SourceItem(SubSortColumnIndex).Data(TmpFind)) = True Then
                                TmpNum = CType(SourceItem(SubSortColumnIndex).Data(TmpFind), Double)
                                TmpSortData(x) = TmpNum
                            Else
                                TmpSortData(x) = CType(TmpSubNullSort, Double)
                            End If
                        Else
                            Dim TmpValue2 As String = Nothing
                            If IsDBNull(SourceItem(SubSortColumnIndex).Data(TmpFind)) = False Then
                                TmpValue2 = CType(SourceItem(SubSortColumnIndex).Data(TmpFind), String)
                            End If
                            ':::DateTime也必須用容錯及零不識別(會變1899/12/30 
                            If IsDBNull(TmpValue2) = False AndAlso IsNothing(TmpValue2) = False Then
                                TmpSortDataStr(x) = TmpValue2 
                            Else '容錯機制
                                TmpSortDataStr(x) = CType(TmpSubNullSort, String)
                            End If
                        End If
                    End If
                Next

            End If

            ' The direction choice mirrors SortTypeIsStr, but over the typed arrays.
            If SubSortColumnIndex = -1 Then
                If BrankIsNumber Then
                    Select Case TmpSortType
                        Case SortOrder.None
                            TmpSortType = SortOrder.Ascending
                            Array.Sort(TmpSourceData, ShowItemId, SortIComparerNumeric)
                        Case SortOrder.Ascending
                            Array.Sort(TmpSourceData, ShowItemId, SortIComparerNumeric)
                        Case Else
                            Array.Sort(TmpSourceData, ShowItemId, SortReverserIComparerNumeric)
                    End Select  
                Else
                    Select Case TmpSortType
                        Case SortOrder.None
                            TmpSortType = SortOrder.Ascending
                            Array.Sort(TmpSourceDataStr, ShowItemId, SortIComparer)
                        Case SortOrder.Ascending
                            Array.Sort(TmpSourceDataStr, ShowItemId, SortIComparer)
                        Case Else
                            Array.Sort(TmpSourceDataStr, ShowItemId, SortReverserIComparer)
                    End Select
                End If
            Else
                Select Case TmpSortType
                    Case SortOrder.None
                        TmpSortType = SortOrder.Ascending
                        SortType.SortMode = ClassSortType.SortModeEnum.Add
                        SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                    Case SortOrder.Ascending
                        SortType.SortMode = ClassSortType.SortModeEnum.Add
                        SortType.Sort2Mode = ClassSortType.SortModeEnum.Add
                    Case Else
                        SortType.SortMode = ClassSortType.SortModeEnum.Decrease
                        SortType.Sort2Mode = ClassSortType.SortModeEnum.Decrease
                End Select

                ' The sub key array passed matches the sub column's kind.
                If SubBrankIsNumber Then
                    ' If(..., CObj(Double()), String()) passes whichever main key array was
                    ' filled.
                    SortType.Sort2(If(BrankIsNumber, CObj(TmpSourceData), TmpSourceDataStr), TmpSortData, ShowItemId)
                Else
                    SortType.Sort2(If(BrankIsNumber, CObj(TmpSourceData), TmpSourceDataStr), TmpSortDataStr, ShowItemId)
                End If
               
            End If

            SourceItem(SortColumnIndex).DataSortOrder = TmpSortType

            LaseSortIndex = SortColumnIndex
        End If

    End Sub

#End Region


#Region "資料庫"

    '':載入第一個DataTable
    Public GetSqlStr As String = ""
    ''' <summary>
    ''' The SQL parts are kept separately and as one command text; changing any part through its
    ''' property rebuilds SetSqlCmdText.
    ''' </summary>
    Private _SetSqlTable As String = ""
    Public Property SetSqlTable() As String
        Get
            Return _SetSqlTable
        End Get
        Set(ByVal Value As String)
            _SetSqlTable = Value
            Me.GetSqlCmdTxt()
        End Set
    End Property
    ''' <summary>
    ''' "*" selects every field when no list is given.
    ''' </summary>
    Private _SetSqlColumn As String = "*"
    Public Property SetSqlColumn() As String
        Get
            Return _SetSqlColumn
        End Get
        Set(ByVal Value As String)
            _SetSqlColumn = Value
                Me.GetSqlCmdTxt()
            End Set
    End Property

    Private _SetSqlConditions As String = ""
    Public Property SetSqlConditions() As String
        Get
            Return _SetSqlConditions
        End Get
        Set(ByVal Value As String)
            _SetSqlConditions = Value
                GetSqlCmdTxt()
            End Set
    End Property

    Private _SetSqlSort As String = ""
    Public Property SetSqlSort() As String
        Get
            Return _SetSqlSort
        End Get
        Set(ByVal Value As String)
            _SetSqlSort = Value
                GetSqlCmdTxt()
        End Set
    End Property

    ''' <summary>
    ''' Guard between GetSqlCmdTxt and the SetSqlCmdText parser: each lowers it while writing the
    ''' other side, so setting a part does not re-parse the text and parsing the text does not
    ''' rebuild it in a loop.
    ''' </summary>
    Private IsChangeSqlCmdText As Boolean = True
    ''' <summary>
    ''' Composes the command from the parts. With table "T", columns "A,B", conditions "X&gt;1" and
    ''' sort "A" the text is "SELECT A,B FROM T Where X&gt;1 Order By A". Nothing is composed while
    ''' the table is empty or while the parser is running.
    ''' </summary>
    Private Sub GetSqlCmdTxt()
        If IsChangeSqlCmdText = True AndAlso SetSqlTable <> "" Then
            Dim TmpCmdText As String = ""
            If SetSqlColumn <> "" Then
            TmpCmdText = "SELECT " & SetSqlColumn & " FROM " & SetSqlTable
            Else
                TmpCmdText = "SELECT * FROM " & SetSqlTable
            End If

            If SetSqlConditions.Trim <> "" Then
                TmpCmdText += " Where " & SetSqlConditions
            End If
            If SetSqlSort.Trim <> "" Then
                TmpCmdText += " Order By " & SetSqlSort
            End If

            ' Lowering the flag stops the SetSqlCmdText setter from parsing the text it is being
            ' given back.
            IsChangeSqlCmdText = False
            SetSqlCmdText = TmpCmdText
            IsChangeSqlCmdText = True
        End If
    End Sub
    Private _SetSqlCmdText As String = ""
    ''' <summary>
    ''' Setting the full text replaces CRLF pairs with spaces, stores it trimmed and, unless called
    ''' from GetSqlCmdTxt, splits it into column list, table, conditions and sort. An empty or blank
    ''' value is ignored and the old text kept.
    ''' </summary>
    Public Property SetSqlCmdText() As String
        Get
            Return _SetSqlCmdText
        End Get
        Set(ByVal Value As String)
            Value = Value.Trim
            If Value <> "" Then

                Value = Replace(Value, Chr(13) & Chr(10), " ")
                _SetSqlCmdText = Value.Trim

                ' Keywords are located in an upper-case copy while substrings are taken from the
                ' stored text, so names and values keep their case.
                Dim TmpUpCase As String = Value.ToUpper

                ' The flag is lowered while the parts are set, so the part setters do not
                ' recompose the text.
                If IsChangeSqlCmdText = True Then
                    IsChangeSqlCmdText = False

                    Dim TmpSelect As Integer = -1
                    Dim TmpFrom As Integer = -1
                    Dim TmpWhere As Integer = -1
                    Dim TmpOrderBy As Integer = -1

                    ' Only text beginning with "SELECT " is parsed; other statements are stored as
                    ' given and the parts keep their previous values.
                    If TmpUpCase.Length >= 7 AndAlso TmpUpCase.Substring(0, 7).ToUpper = "SELECT " Then
                        ' The first " FROM " ends the column list.
                        TmpSelect = TmpUpCase.IndexOf(" FROM ")
                        If TmpSelect > 6 Then
                            ' An empty column list falls back to "*".
                            SetSqlColumn = _SetSqlCmdText.Substring(7, TmpSelect - 7).Trim
                            If SetSqlColumn = "" Then
                                SetSqlColumn = "*"
                            End If

                            ' Adding 6 skips " FROM ", and WHERE and ORDER BY are looked up only
                            ' after it; later +7 and +10 skip " WHERE " and " ORDER BY ". For
                            ' example "SELECT a FROM t WHERE x=1 ORDER BY a" yields table "t",
                            ' conditions "x=1" and sort "a".
                            TmpSelect = TmpSelect + 6
                            TmpFrom = TmpSelect
                            TmpWhere = TmpUpCase.IndexOf(" WHERE ", TmpFrom)
                            TmpOrderBy = TmpUpCase.IndexOf(" ORDER BY ", TmpFrom)

                            If TmpWhere > -1 AndAlso TmpOrderBy > -1 Then
                                If TmpWhere < TmpOrderBy Then
                                    SetSqlTable = _SetSqlCmdText.Substring(TmpFrom, TmpWhere - TmpFrom)
                                    TmpWhere += 7

                                    SetSqlConditions = _SetSqlCmdText.Substring(TmpWhere, TmpOrderBy - TmpWhere)
                                    TmpOrderBy += 10
                                    SetSqlSort = _SetSqlCmdText.Substring(TmpOrderBy)
                                Else
                                    ' ORDER BY before WHERE: the sort runs up to the WHERE keyword
                                    ' and the conditions take the rest.
                                    SetSqlTable = _SetSqlCmdText.Substring(TmpFrom, TmpOrderBy - TmpFrom)

                                    TmpOrderBy += 10
                                    SetSqlSort = _SetSqlCmdText.Substring(TmpOrderBy, TmpWhere - TmpOrderBy)

                                    TmpWhere += 7
                                    SetSqlConditions = _SetSqlCmdText.Substring(TmpWhere)
                                End If


                            ElseIf TmpWhere > -1 AndAlso TmpOrderBy = -1 Then
                                SetSqlTable = _SetSqlCmdText.Substring(TmpFrom, TmpWhere - TmpFrom)
                                TmpWhere += 7
                                SetSqlConditions = _SetSqlCmdText.Substring(TmpWhere)
                                SetSqlSort = ""
                            ElseIf TmpWhere = -1 AndAlso TmpOrderBy > -1 Then
                                SetSqlTable = _SetSqlCmdText.Substring(TmpFrom, TmpOrderBy - TmpFrom)
                                TmpOrderBy += 10
                                SetSqlSort = _SetSqlCmdText.Substring(TmpOrderBy)
                                SetSqlConditions = ""
                            ElseIf TmpWhere = -1 AndAlso TmpOrderBy = -1 Then
                                SetSqlTable = _SetSqlCmdText.Substring(TmpFrom)

                                SetSqlConditions = ""
                                SetSqlSort = ""
                            End If

                        End If
                    End If
                    IsChangeSqlCmdText = True
                End If
            End If
        End Set
    End Property

    Private _SetSqlSource As String = ""
    ''' <summary>
    ''' Setting the path closes any open connection and, for a .mdb or .ubt extension in any letter
    ''' case, builds a Jet OLE DB 4.0 connection string. Other extensions leave the previous
    ''' connection string, and a blank path clears it. The path must be acceptable to IO.FileInfo.
    ''' </summary>
    <DefaultValue(1), _
    Category("自定-資料設定"), _
    Description("取得或設定 資料庫完整路徑檔名")> _
    Public Property SetSqlSource() As String
        Get
            Return _SetSqlSource
        End Get
        Set(ByVal Value As String)
            _SetSqlSource = Value.Trim
            Dim TmpExt As String
            If _SetSqlSource <> "" Then
                TmpExt = New IO.FileInfo(_SetSqlSource).Extension.ToUpper
                If TmpExt = ".MDB" OrElse TmpExt = ".UBT" Then
                    _SqlConnectionStr = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & _SetSqlSource
                End If
            Else
                _SqlConnectionStr = ""

            End If

            Me.SqlClose()


        End Set
    End Property
    Private _SqlConnectionStr As String = ""
    Public ReadOnly Property SqlConnectionStr() As String
        Get
            Return _SqlConnectionStr
        End Get
    End Property

    ''' <summary>
    ''' Reflects the shared connection's state; SqlGetAllData and SqlGetRowSum check it before
    ''' querying.
    ''' </summary>
    Public ReadOnly Property IsSqlOpen() As Boolean
        Get
            If SQLConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Trimmed, case-insensitive column lookup; -1 when the name is absent.
    ''' </summary>
    Private ReadOnly Property SqlColumnIndex(ByVal TmpColumnNameStr As String) As Integer
        Get
            TmpColumnNameStr = TmpColumnNameStr.Trim.ToUpper
            Dim TmpColumnIndex As Integer = -1

            TmpColumnIndex = Array.IndexOf(Column.NameUpper, TmpColumnNameStr)

            Return TmpColumnIndex
        End Get
    End Property

    ''' <summary>
    ''' One connection, command and reader per instance, reused by each load.
    ''' </summary>
    Private SQLConnection As New OleDbConnection
    Private SQLCommand As New OleDb.OleDbCommand
    Private SQLReader As OleDb.OleDbDataReader

    ''' <summary>
    ''' Returns "" when the connection opened, or a fixed message; the exception text is dropped.
    ''' The connection is closed first because an OleDbConnection's ConnectionString cannot be
    ''' changed while it is open.
    ''' </summary>
    Private Function SqlOpen() As String
        ':::開啟資料庫
        Try
            SQLConnection.Close()
            SQLConnection.ConnectionString = _SqlConnectionStr
            SQLConnection.Open()

            SQLCommand.Connection = SQLConnection
            If SQLConnection.State = ConnectionState.Open Then
                SqlOpen = ""
            Else
                SqlOpen = "Database Connection Error"
            End If

        Catch ex As Exception
            SqlOpen = "Database Connection Error"
        End Try
    End Function

    ':::關閉資料庫
    Private Sub SqlClose()
        ' Closes the reader and then the connection, swallowing any error so cleanup does not
        ' throw.
        Try
            If IsNothing(SQLReader) = False Then
                SQLReader.Close()
            End If

            SQLConnection.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Counts rows with the same table and conditions, ignoring the column list and sort. Returns
    ''' -1 when the connection is closed and -2 on any error. SqlGetAllData uses the count to size
    ''' its arrays and to decide whether rows are read at all.
    ''' </summary>
    Private Function SqlGetRowSum() As Integer
        ':::取得資料筆數
        Try
            If IsSqlOpen() = False Then
                SqlGetRowSum = -1

            Else
                Dim RowSum As Long = 0 '資料量
                Dim TmpSqlCmd As String = "SELECT count(*) as con FROM " & SetSqlTable
                If SetSqlConditions.Trim <> "" Then
                    TmpSqlCmd += " Where " & SetSqlConditions
                End If

                ' GetSqlStr keeps the last count query, readable from outside.
                GetSqlStr = TmpSqlCmd

                SQLCommand.CommandText = TmpSqlCmd
                ':::載入資料行並讀值
                SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

                SQLReader.Read()
                ' Val turns the count into a Double before the Long conversion.
                RowSum = CType(Val(SQLReader.Item("con")), Long)
                SQLReader.Close()
                SqlGetRowSum = CType(RowSum, Integer)
            End If

        Catch ex As Exception
            SqlGetRowSum = -2
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Clears columns and view, counts rows, runs SetSqlCmdText and fills one Data array per field
    ''' plus the identity view and the selection flags, then names and types the columns from the
    ''' reader. Returns the number of rows read, or -1 when the connection is closed. A count of
    ''' zero or below, including the -2 error result, skips reading rows, so only the column
    ''' definitions load.
    ''' </summary>
    Private Function SqlGetAllData(Optional ByVal IsOnlyColumnName As Boolean = False) As Integer
        ':::資料庫輸出至ColumnList,SourceDataList

        Column.DeleteAll()
        ShowItemId = Nothing
        SourceItemSelected = Nothing
        SourceItemCount = 0
        ShowItemCount = 0
        LaseSortIndex = -1

        If IsSqlOpen() = False Then
            Return -1

        Else
            Dim RowSum As Integer = SqlGetRowSum()

            ':::取得資料
            ':::字串

            SQLCommand.CommandText = SetSqlCmdText
            ':::載入資料行並讀值
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

            ':::資料列
            Dim TmpRowSum As Integer = 0
            ' Forcing the count to 0 loads field names and types only.
            If IsOnlyColumnName Then RowSum = 0


            ' FieldCount sets the number of columns before the names are filled in.
            Column.Count = SQLReader.FieldCount '設定行文字 
            ':::資料行(欄位)
            Dim TmpColumnCountCompare As Integer = Column.Count - 1
            ':::資料列(欄位)
            TmpRowSum = RowSum - 1

            ReDim SourceItem(TmpColumnCountCompare)
            Dim x As Integer
            Dim Ver As Object

            For x = 0 To TmpColumnCountCompare

                ' Columns are presized to the counted rows.
                If RowSum > 0 Then
                    SourceItem(x) = New ClassMdbViewDataBase(TmpRowSum)
                Else
                    SourceItem(x) = New ClassMdbViewDataBase
                End If

            Next

            If RowSum > 0 Then
                ReDim ShowItemId(TmpRowSum)
                ReDim SourceItemSelected(TmpRowSum)
            End If

            '檔案讀值&文字
            If RowSum > 0 Then
                Dim TmpShowId As Integer = -1
                While SQLReader.Read

                    TmpShowId += 1

                    ' If more rows arrive than were counted, capacity grows to twice the current
                    ' index: with 100 counted, the 101st row (index 100) raises the upper bound to
                    ' 200.
                    If TmpShowId > TmpRowSum Then
                        TmpRowSum = TmpShowId * 2
                        ReDim Preserve ShowItemId(TmpRowSum)
                        ReDim Preserve SourceItemSelected(TmpRowSum)
                        For x = 0 To TmpColumnCountCompare
                            ReDim Preserve SourceItem(x).Data(TmpRowSum)
                        Next
                    End If

                    ' Every loaded row starts unselected and shown in source order.
                    SourceItemSelected(TmpShowId) = False
                    ShowItemId(TmpShowId) = TmpShowId

                    For x = 0 To TmpColumnCountCompare
                        Ver = SQLReader(x)

                        ' DBNull cells are stored as DBNull.Value, which the filter code reads as
                        ' "" and the sort code replaces with its fill value.
                        If IsDBNull(Ver) = False Then
                            SourceItem(x).Data(TmpShowId) = Ver
                        Else
                            SourceItem(x).Data(TmpShowId) = DBNull.Value
                        End If
                    Next
                End While

                ' The arrays are trimmed to the rows actually read; if none were read they become
                ' empty.
                If TmpShowId < TmpRowSum Then
                    TmpRowSum = TmpShowId
                    ReDim Preserve ShowItemId(TmpRowSum)
                    ReDim Preserve SourceItemSelected(TmpRowSum)
                    For x = 0 To TmpColumnCountCompare
                        ReDim Preserve SourceItem(x).Data(TmpRowSum)
                    Next
                End If
                ' RowSum becomes the real row count.
                RowSum = TmpShowId + 1

            End If

            '讀資料型態
            For x = 0 To TmpColumnCountCompare

                ' Header text starts as the field name, and NameUpper is cached for the
                ' case-insensitive lookups.
                Column.Name(x) = (SQLReader.GetName(x).ToString + "").Trim
                Column.Text(x) = Column.Name(x)
                Column.NameUpper(x) = Column.Name(x).ToUpper

                ' The field's TypeCode drives the fill values and comparer choice in sorting.
                SourceItem(x).DataType = Type.GetTypeCode(SQLReader.GetFieldType(x))

            Next

            SQLReader.Close()
            ' Counts are assigned last, so both events report the final row count.
            SourceItemCount = RowSum
            ShowItemCount = RowSum

            Return RowSum

        End If
    End Function
#End Region

End Class
