' Loads a song library from a Jet database over OLE DB into per-field arrays, and can turn one row
' into a record of named song fields. ClassSongData holds the SELECT statement in two forms: as
' one string, and as its column, table, condition and sort parts. Setting either form updates the
' other, through a shared flag that stops the two setters from calling each other endlessly.
' SqlLoad opens the connection, counts the rows and reads every row into one ClassSongDataType per
' field, plus an appended status column. It then closes the connection and finds the song fields
' by name, after which IndexToSongTableDataType reads one row through those indexes. The file also
' holds the song-type symbol list, whose Count setter sizes the items and totals their width,
' height and joined text.
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' Data is stored column by column: Column(c).Item(r) holds row r of field c, and Count is the
''' number of rows reported by the last load.
''' </summary>
Public Class ClassSongData

    ''' <summary>曲庫檔所有欄位集合</summary>
    Public Column(-1) As ClassSongDataType

    ''' <summary>曲庫檔迄今所擁有的欄位數量</summary>
    Public ColumnCount As Integer = 0

    ''' <summary>曲庫檔所有資料筆數</summary>
    Public Count As Integer = 0

    ''' <summary>曲庫欄位索引</summary>
    Public ColumnIndex As New ClassPrintSongTableDataType

#Region "移除全部資料"

    ''' <summary>移除全部資料</summary>
    Public Sub RemoveAll()
        ' Only the loaded buffers are dropped; the SQL parts, the connection string and
        ' ColumnIndex keep their values.
        ReDim Column(-1)
        ColumnCount = 0
        Count = 0
    End Sub

#End Region

#Region "取得資料庫所有欄位名稱"

    ''' <summary>取得資料庫所有欄位名稱</summary>
    ''' <param name="TmpUpper">名稱是否為大寫 預設為否
    ''' <para>不區分大小寫時,為避免資料庫出現同名欄位,設定採此方式</para>
    ''' </param>
    Public Function GetColumnNameS(Optional ByVal TmpUpper As Boolean = False) As String()
        ' Starts empty, so a class with no loaded columns returns a zero-length array rather than
        ' Nothing.
        Dim StrS(-1) As String
        If ColumnCount > 0 Then
            Dim UB As Integer = ColumnCount - 1
            ReDim StrS(UB)
            ' Upper-casing lets GetColumnIndex compare names without regard to case, so a field
            ' read as "songname" matches SongNameColumnName "SongName".
            If TmpUpper = False Then
                For TmpI As Integer = 0 To UB
                    StrS(TmpI) = Column(TmpI).Name
                Next
            Else
                For TmpI As Integer = 0 To UB
                    StrS(TmpI) = Column(TmpI).Name.ToUpper
                Next
            End If
        End If
        Return StrS
    End Function

#End Region

#Region "將項目的索引值轉為ClassPrintSongTableDataType類別"

    ''' <summary>將項目的索引值轉為ClassPrintSongTableDataType類別</summary>
    ''' <param name="TmpIndex">項目的索引值</param>
    Public Function IndexToSongTableDataType(ByVal TmpIndex As Integer) As ClassPrintSongTableDataType
        ' A fresh record is returned even for an out-of-range index, so the caller gets empty
        ' strings and the Data status rather than an exception.
        Dim TmpClassPrintSongTableDataType As New ClassPrintSongTableDataType
        ' After a failed load Count is negative, so every index falls outside this range.
        If TmpIndex > -1 AndAlso TmpIndex < Count Then
            With TmpClassPrintSongTableDataType
                ' Each value goes through ItemToString, so DBNull and missing cells become empty
                ' strings. The indexes come from GetColumnIndex and are used without a range
                ' check.
                .LangValue = Column(ColumnIndex.LangColumnIndex).ItemToString(TmpIndex)
                .LyricValue = Column(ColumnIndex.LyricColumnIndex).ItemToString(TmpIndex)
                .NdxValue = Column(ColumnIndex.NdxColumnIndex).ItemToString(TmpIndex)
                .NumberValue = Column(ColumnIndex.NumberColumnIndex).ItemToString(TmpIndex)
                .PinyinValue = Column(ColumnIndex.PinyinColumnIndex).ItemToString(TmpIndex)
                .SingerValue = Column(ColumnIndex.SingerColumnIndex).ItemToString(TmpIndex)
                .SongNameValue = Column(ColumnIndex.SongNameColumnIndex).ItemToString(TmpIndex)
                .SongTypeValue = Column(ColumnIndex.SongTypeColumnIndex).ItemToString(TmpIndex)
                .SuitValue = Column(ColumnIndex.SuitColumnIndex).ItemToString(TmpIndex)
                .TwPinyinValue = Column(ColumnIndex.TwPinyinColumnIndex).ItemToString(TmpIndex)
                ' The status index is -1 when its name was not found. GetColumnNameS stops before
                ' the appended status column, so this index is found only if the query itself
                ' returns a field of that name.
                If ColumnIndex.DataTypeColumnIndex > -1 Then
                    ' The stored value is converted to Integer before the cast to the enum.
                    .DateTypeValue = CType(CInt(Column(ColumnIndex.DataTypeColumnIndex).Item(TmpIndex)), ClassPrintSongTableDataEnum)
                Else
                    .DateTypeValue = ClassPrintSongTableDataEnum.Data
                End If
            End With
        End If
        Return TmpClassPrintSongTableDataType
    End Function

#End Region

#Region "依欄位名稱取得欄位索引值"

    ''' <summary>依欄位名稱取得欄位索引值</summary>
    Private Sub GetColumnIndex()
        ' Names are upper-cased on both sides, so the lookup ignores case. Array.IndexOf returns
        ' the first match, so among duplicate names the earlier column wins, and it returns -1
        ' when no column matches.
        Dim TmpColunmS() As String = GetColumnNameS(True)
        Dim TmpIndex As Integer = -1

        '取得狀態列欄位索引
        ColumnIndex.DataTypeColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.DataTypeColumnName.ToUpper)

        '將曲庫歌曲顯示欄位索引
        ColumnIndex.LangColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.LangColumnName.ToUpper)
        ColumnIndex.LyricColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.LyricColumnName.ToUpper)
        ColumnIndex.NdxColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.NdxColumnName.ToUpper)
        ColumnIndex.NumberColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.NumberColumnName.ToUpper)
        ColumnIndex.PinyinColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.PinyinColumnName.ToUpper)
        ColumnIndex.TwPinyinColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.TwPinyinColumnName.ToUpper)
        ColumnIndex.SingerColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.SingerColumnName.ToUpper)
        ColumnIndex.SongNameColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.SongNameColumnName.ToUpper)
        ColumnIndex.SongTypeColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.SongTypeColumnName.ToUpper)
        ColumnIndex.SuitColumnIndex = Array.IndexOf(TmpColunmS, ColumnIndex.SuitColumnName.ToUpper)
    End Sub

#End Region

#Region "載入曲庫檔轉入程式內部緩衝區"

    ''' <summary>載入曲庫檔轉入程式內部緩衝區</summary>
    Public Sub SqlLoad()
        ' The string returned by SqlOpen is not checked here. If the connection did not open,
        ' SqlGetAllData returns -1 without touching Column.
        SqlOpen()
        Try
            Count = SqlGetAllData()
        Finally
            ' Runs even when reading throws, so the reader and the connection are closed on every
            ' path out of the load.
            SqlClose()
        End Try
        ' Runs after the connection is closed because it only reads names already copied into
        ' Column.
        GetColumnIndex()
    End Sub

#End Region

#Region "Table"

    ''' <summary>
    ''' Every part setter calls GetSqlCmdTxt, so changing any one part rebuilds SetSqlCmdText;
    ''' nothing is built while this table part is empty.
    ''' </summary>
    Private _SetSqlTable As String = ""

    ''' <summary>取得或設定 SQL的table字串片段</summary>
    Public Property SetSqlTable() As String
        Get
            Return _SetSqlTable
        End Get
        Set(ByVal Value As String)
            _SetSqlTable = Value
            GetSqlCmdTxt()
        End Set
    End Property

#End Region

#Region "欄位"

    ''' <summary>
    ''' Defaults to all fields; an empty value is also built as SELECT *.
    ''' </summary>
    Private _SetSqlColumn As String = "*"

    ''' <summary>取得或設定 SQL的欄位字串片段</summary>
    Public Property SetSqlColumn() As String
        Get
            Return _SetSqlColumn
        End Get
        Set(ByVal Value As String)
            _SetSqlColumn = Value
            GetSqlCmdTxt()
        End Set
    End Property

#End Region

#Region "條件"

    Private _SetSqlConditions As String = ""

    ''' <summary>取得或設定 SQL的過濾條件字串片段</summary>
    Public Property SetSqlConditions() As String
        Get
            Return _SetSqlConditions
        End Get
        Set(ByVal Value As String)
            _SetSqlConditions = Value
            GetSqlCmdTxt()
        End Set
    End Property

#End Region

#Region "排序"

    Private _SetSqlSort As String = ""

    ''' <summary>取得或設定 SQL的排序字串片段</summary>
    Public Property SetSqlSort() As String
        Get
            Return _SetSqlSort
        End Get
        Set(ByVal Value As String)
            _SetSqlSort = Value
            GetSqlCmdTxt()
        End Set
    End Property

#End Region

#Region "取得SQL完整語法句"

    ''' <summary>取得SQL完整語法句</summary>
    Private Sub GetSqlCmdTxt()
        ' The flag is False while SetSqlCmdText is splitting a statement into parts. Skipping the
        ' rebuild then keeps each part setter from writing back a statement whose other parts are
        ' not yet updated.
        If IsChangeSqlCmdText = True AndAlso SetSqlTable <> "" Then
            Dim TmpSetSqlCmdText As String = ""
            If SetSqlColumn <> "" Then
                ' Example: column "Number, SongName", table "Song", condition "Lang='X'" and sort
                ' "Number" build SELECT Number, SongName FROM Song Where Lang='X' Order By Number.
                TmpSetSqlCmdText = "SELECT " & SetSqlColumn & " FROM " & SetSqlTable
            Else
                TmpSetSqlCmdText = "SELECT * FROM " & SetSqlTable
            End If

            ' Blank conditions and sorts are left out entirely; non-blank ones are inserted
            ' untrimmed.
            If SetSqlConditions.Trim <> "" Then
                TmpSetSqlCmdText = TmpSetSqlCmdText & " Where " & SetSqlConditions
            End If
            If SetSqlSort.Trim <> "" Then
                TmpSetSqlCmdText = TmpSetSqlCmdText & " Order By " & SetSqlSort
            End If
            ' Clearing the flag around this assignment makes the SetSqlCmdText setter store the
            ' text without parsing it back into the parts just used.
            IsChangeSqlCmdText = False
            SetSqlCmdText = TmpSetSqlCmdText
            IsChangeSqlCmdText = True
        End If
    End Sub

#End Region

#Region "完整SQL語法字串"

    ''' <summary>
    ''' True unless one setter is in the middle of updating the other form; each side checks it
    ''' before calling into the other.
    ''' </summary>
    Private IsChangeSqlCmdText As Boolean = True
    Private _SetSqlCmdText As String = ""

    ''' <summary>取得或設定 完整SQL語法字串</summary>
    Public Property SetSqlCmdText() As String
        Get
            Return _SetSqlCmdText
        End Get
        Set(ByVal Value As String)
            ' A blank value is ignored and the previous statement stays. Line breaks are flattened
            ' to spaces so the space-delimited keyword searches below can find them.
            Value = Value.Trim
            If Value <> "" Then
                Value = Replace(Value, vbCrLf, " ")
                _SetSqlCmdText = Value.Trim
                ' Keywords are searched in this upper-case copy, while the parts are cut from the
                ' original-case text at the same positions. Keywords therefore match in any case,
                ' and the parts keep their own case.
                Dim TmpUpperSql As String = Value.ToUpper()
                If IsChangeSqlCmdText = True Then
                    IsChangeSqlCmdText = False
                    Dim TmpIndexSelect As Integer = -1
                    Dim TmpIndexFrom As Integer = -1
                    Dim TmpIndexWhere As Integer = -1
                    Dim TmpIndexOrderBy As Integer = -1
                    Const TmpSelectStrLength As Integer = 7
                    Const TmpFromStrLength As Integer = 6
                    Const TmpWhereStrLength As Integer = 7
                    ' Only statements beginning with SELECT and a space are split; any other text
                    ' is stored as given and the parts keep their previous values.
                    If TmpUpperSql.Substring(0, 7).ToUpper = "SELECT " Then
                        '表示為SELECT 開頭
                        TmpIndexFrom = TmpUpperSql.IndexOf(" FROM ")
                        ' "SELECT " fills positions 0 to 6, so FROM must be found at position 7 or
                        ' later for a column list to exist.
                        If TmpIndexFrom > TmpSelectStrLength - 1 Then
                            ' For SELECT Number, SongName FROM Song WHERE Lang='X' ORDER BY
                            ' Number, FROM is found at 23. The column part is therefore the 16
                            ' characters from position 7, Number, SongName.
                            SetSqlColumn = _SetSqlCmdText.Substring(TmpSelectStrLength, TmpIndexFrom - TmpSelectStrLength).Trim
                            If SetSqlColumn = "" Then
                                SetSqlColumn = "*"
                            End If
                            ' Skips " FROM " (6 characters) to the start of the table name, 29 in
                            ' the example. WHERE and ORDER BY are searched only from here on, so
                            ' those words inside the column list are ignored.
                            TmpIndexFrom = TmpIndexFrom + TmpFromStrLength
                            TmpIndexSelect = TmpIndexFrom
                            TmpIndexWhere = TmpUpperSql.IndexOf(" WHERE ", TmpIndexSelect)
                            TmpIndexOrderBy = TmpUpperSql.IndexOf(" ORDER BY ", TmpIndexSelect)
                            ' When both clauses are present, whichever comes first ends the table
                            ' part, and the other clause is cut after it.
                            If TmpIndexWhere > -1 AndAlso TmpIndexOrderBy > -1 Then
                                If TmpIndexWhere < TmpIndexOrderBy Then
                                    'SELECT 欄位名稱 FROM 曲庫名稱 where 過濾條件 ORDER BY 排序依據 
                                    SetSqlTable = _SetSqlCmdText.Substring(TmpIndexSelect, TmpIndexWhere - TmpIndexSelect)
                                    ' Skips " WHERE " (7 characters). In the example WHERE is at
                                    ' 33, giving table Song, and the condition runs from 40 up to
                                    ' ORDER BY at 48, giving Lang='X'.
                                    TmpIndexWhere = TmpIndexWhere + TmpWhereStrLength
                                    SetSqlConditions = _SetSqlCmdText.Substring(TmpIndexWhere, TmpIndexOrderBy - TmpIndexWhere)
                                    ' Skips " ORDER BY " (10 characters), so the sort part runs
                                    ' from 58 to the end, giving Number.
                                    TmpIndexOrderBy = TmpIndexOrderBy + 10
                                    SetSqlSort = _SetSqlCmdText.Substring(TmpIndexOrderBy)
                                Else
                                    'SELECT 欄位名稱 FROM 曲庫名稱 ORDER BY 排序依據 where 過濾條件
                                    SetSqlTable = _SetSqlCmdText.Substring(TmpIndexSelect, TmpIndexOrderBy - TmpIndexSelect)
                                    ' In the reversed order the sort part runs from after ORDER BY
                                    ' up to WHERE, and the condition takes the rest of the text.
                                    TmpIndexOrderBy = TmpIndexOrderBy + 10
                                    SetSqlSort = _SetSqlCmdText.Substring(TmpIndexOrderBy, TmpIndexWhere - TmpIndexOrderBy)
                                    TmpIndexWhere = TmpIndexWhere + TmpWhereStrLength
                                    SetSqlConditions = _SetSqlCmdText.Substring(TmpIndexWhere)
                                End If
                            ElseIf TmpIndexWhere > -1 AndAlso TmpIndexOrderBy = -1 Then
                                'SELECT 欄位名稱 FROM 曲庫名稱 where 過濾條件
                                SetSqlTable = _SetSqlCmdText.Substring(TmpIndexSelect, TmpIndexWhere - TmpIndexSelect)
                                TmpIndexWhere = TmpIndexWhere + TmpWhereStrLength
                                SetSqlConditions = _SetSqlCmdText.Substring(TmpIndexWhere)
                                ' The absent clause is cleared so a part left over from an earlier
                                ' statement does not carry into this one.
                                SetSqlSort = ""
                            ElseIf TmpIndexWhere = -1 AndAlso TmpIndexOrderBy > -1 Then
                                'SELECT 欄位名稱 FROM 曲庫名稱 ORDER BY 排序依據
                                SetSqlTable = _SetSqlCmdText.Substring(TmpIndexSelect, TmpIndexOrderBy - TmpIndexSelect)
                                TmpIndexOrderBy = TmpIndexOrderBy + 10
                                SetSqlSort = _SetSqlCmdText.Substring(TmpIndexOrderBy)
                                SetSqlConditions = ""
                            ElseIf TmpIndexWhere = -1 AndAlso TmpIndexOrderBy = -1 Then
                                'SELECT 欄位名稱 FROM 曲庫名稱
                                SetSqlTable = _SetSqlCmdText.Substring(TmpIndexSelect)
                                SetSqlConditions = ""
                                SetSqlSort = ""
                            End If
                        End If
                    End If
                    ' Restored so that later part setters rebuild the statement again.
                    IsChangeSqlCmdText = True
                End If
            End If
        End Set
    End Property

#End Region

#Region "資料來源"

    Private _SetSqlSource As String = ""
    Private _SqlConnectionStr As String = ""

    ''' <summary>取得或設定 資料庫完整路徑檔名</summary>
    <System.ComponentModel.DefaultValue(1), System.ComponentModel.Category("自定-資料設定"), System.ComponentModel.Description("取得或設定 資料庫完整路徑檔名")> _
    Public Property SetSqlSource() As String
        Get
            Return _SetSqlSource
        End Get
        Set(ByVal Value As String)
            _SetSqlSource = Value.Trim
            If _SetSqlSource <> "" Then
                ' Only the .MDB and .UBT extensions, compared in upper case, produce a Jet OLE DB
                ' 4.0 connection string. Any other non-empty path leaves the previous connection
                ' string unchanged.
                Dim TmpExt As String = New IO.FileInfo(_SetSqlSource).Extension.ToUpper()
                If TmpExt = ".MDB" OrElse TmpExt = ".UBT" Then
                    _SqlConnectionStr = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & _SetSqlSource
                End If
            Else
                _SqlConnectionStr = ""
            End If
            ' Closing here makes the next SqlOpen apply the new connection string.
            SqlClose()
        End Set
    End Property

#End Region

#Region "SQL Connection"

    ''' <summary>資料庫連線字串</summary>
    Public ReadOnly Property SqlConnectionStr() As String
        Get
            Return _SqlConnectionStr
        End Get
    End Property

    ''' <summary>資料庫是否已開啟連線</summary>
    Public ReadOnly Property IsSqlOpen() As Boolean
        Get
            If SQLConnection.State = ConnectionState.Open Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>取得SQL欄位名稱的索引值</summary>
    Private ReadOnly Property SqlColumnIndex(ByVal TmpColumnNameStr As String) As Integer
        Get
            ' The name is trimmed and upper-cased before the search, so it matches only entries
            ' stored in upper case; -1 means not found.
            TmpColumnNameStr = TmpColumnNameStr.Trim.ToUpper
            Return Array.IndexOf(SqlGetColumn, TmpColumnNameStr)
        End Get
    End Property

#End Region

#Region "開啟資料庫"

    ''' <summary>
    ''' One connection, one command and one reader are shared by all the Sql methods. SqlOpen binds
    ''' the command to the connection, and SQLReader keeps the last reader so SqlClose can close it.
    ''' </summary>
    Private SQLConnection As New OleDbConnection
    Private SQLCommand As New OleDbCommand
    Private SQLReader As OleDbDataReader

    ''' <summary>開啟資料庫連線</summary>
    ''' <returns>回傳String
    ''' <para>傳回空白字串'' 表示連線成功</para>
    ''' <para>否則傳回錯誤字串</para>
    ''' </returns>
    Private Function SqlOpen() As String
        Try
            ' Closing first lets SqlOpen be called on an already open connection, since
            ' OleDbConnection rejects a new connection string while open.
            SQLConnection.Close()
            SQLConnection.ConnectionString = _SqlConnectionStr
            SQLConnection.Open()
            SQLCommand.Connection = SQLConnection
            ' Any exception during opening is caught and reported with the same error text as a
            ' connection that failed to open.
            If SQLConnection.State = ConnectionState.Open Then
                Return ""
            Else
                Return "Database Connection Error"
            End If
        Catch ex As Exception
            'set dbstring without path, not found, no database
            Return "Database Connection Error"
        End Try
    End Function

#End Region

#Region "關閉資料庫"

    ''' <summary>關閉資料庫連線</summary>
    Private Sub SqlClose()
        Try
            ' The reader is Nothing before the first query. Exceptions are swallowed, so calling
            ' this on a closed connection does not throw.
            If SQLReader IsNot Nothing Then
                SQLReader.Close()
            End If
            SQLConnection.Close()
        Catch ex As Exception
            'no open is error
        End Try
    End Sub

#End Region

#Region "取得資料庫總筆數藉以配置記憶體"

    ''' <summary>取得資料庫總筆數藉以配置記憶體 資料庫須是開啟狀態</summary>
    ''' <returns>成功時傳回大於等於0的整數
    ''' <para>若資料庫為關閉狀態則傳回-1</para>
    ''' <para>若包含不合法的SQL字串則傳回-2</para>
    ''' </returns>
    Private Function SqlGetRowSum() As Integer
        Try
            ' Returns -1 without touching the command when the connection is closed.
            If IsSqlOpen = False Then
                Return -1
            End If
            Dim RowSum As Long = 0
            ' Wraps the current statement as a derived table, so the count covers exactly the rows
            ' the full query returns, including its conditions.
            SQLCommand.CommandText = "SELECT Count(*) FROM (" & SetSqlCmdText & ") AS TableCount"
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Read()
            ' The count is read as Long and narrowed with CInt because it sizes arrays.
            RowSum = CType(SQLReader.Item(0), Long)
            SQLReader.Close()
            Return CInt(RowSum)
        Catch ex As Exception
            'no open is error string sql command is error
            Return -2
        End Try
    End Function

#End Region

#Region "取得資料庫SQL語句回傳回傳於程式內部的緩衝區"

    Private SqlGetColumn(-1) As String

    Public GetSqlStr As String = ""

    ''' <summary>取得資料庫SQL語句回傳回傳於程式內部的緩衝區</summary>
    ''' <param name="IsOnlyColumnName">是否只讀取欄位名稱</param>
    Private Function SqlGetAllData(Optional ByVal IsOnlyColumnName As Boolean = False) As Integer
        ' Requires an open connection, which SqlLoad provides by calling SqlOpen first.
        If IsSqlOpen = False Then Return -1
        ' Counting first lets each column array be allocated once, at its final size, before any
        ' row is read.
        Dim RowSum As Integer = SqlGetRowSum()
        SQLCommand.CommandText = SetSqlCmdText
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
        ColumnCount = SQLReader.FieldCount()

        ' In names-only mode no rows are read, but the reader is still opened so field names and
        ' types can be taken from it.
        If IsOnlyColumnName = True Then
            RowSum = 0
        End If

        Dim TmpColumnUbound As Integer = ColumnCount - 1
        Dim TmpRowUbound As Integer = RowSum - 1
        ' One slot more than the field count, for the status column. With 3 fields and 5 rows,
        ' Column gets entries 0 to 3 and each Item array gets indexes 0 to 4.
        ReDim Column(TmpColumnUbound + 1)
        Dim TmpI As Integer = 0
        For TmpI = 0 To TmpColumnUbound + 1
            ' When the count is zero or a negative error code, every column gets an empty Item
            ' array.
            If RowSum > 0 Then
                Column(TmpI) = New ClassSongDataType(TmpRowUbound)
            Else
                Column(TmpI) = New ClassSongDataType()
            End If
        Next
        Dim TmpRowIndex As Integer
        If RowSum > 0 Then
            TmpRowIndex = -1
            ' Rows are stored in the order the reader returns them, at indexes 0 upward.
            Do While SQLReader.Read
                TmpRowIndex = TmpRowIndex + 1
                Dim TmpColumnIndex As Integer = 0
                For TmpColumnIndex = 0 To TmpColumnUbound
                    Dim TmpValue As Object = SQLReader.Item(TmpColumnIndex)
                    ' DBNull cells are stored as DBNull.Value, which ItemToString later turns into
                    ' an empty string.
                    If IsDBNull(TmpValue) = False Then
                        Column(TmpColumnIndex).Item(TmpRowIndex) = TmpValue
                    Else
                        Column(TmpColumnIndex).Item(TmpRowIndex) = DBNull.Value
                    End If
                Next
            Loop
        End If

        '更新欄位名稱
        Dim TmpCI As Integer
        For TmpCI = 0 To TmpColumnUbound
            ' Names are taken from the reader in every mode and trimmed; Text starts equal to the
            ' name, and DataType records the TypeCode of the field's .NET type.
            Column(TmpCI).Name = (SQLReader.GetName(TmpCI).ToString + "").Trim
            Column(TmpCI).Text = Column(TmpCI).Name
            Column(TmpCI).DataType = System.Type.GetTypeCode(SQLReader.GetFieldType(TmpCI))
        Next

        '增加狀態列欄位設定
        TmpCI = TmpColumnUbound + 1
        ' The appended status column is typed Int32, named to match the default
        ' DataTypeColumnName, and gets Data in every row. The loop does nothing when RowSum is
        ' zero or negative.
        Column(TmpCI).DataType = TypeCode.Int32
        Column(TmpCI).Name = "SongTableDataType"
        Column(TmpCI).Text = "SongTableDataType"
        For TmpI = 0 To TmpRowUbound
            Column(TmpCI).Item(TmpI) = ClassPrintSongTableDataEnum.Data
        Next

        SQLReader.Close()
        ' Returns the counted RowSum, not the number of rows actually read.
        Return RowSum
    End Function

#End Region

End Class

#Region "ClassSongData集合中所有物件集合 ClassData物件 資料結構"

''' <summary>曲庫檔中所有欄位的所有資料</summary>
Public Class ClassSongDataType
    ''' <summary>存放欄位的所有資料</summary>
    Public Item(-1) As Object

    ''' <summary>欄位資料型別</summary>
    Public DataType As TypeCode = TypeCode.String

    ''' <summary>欄位名稱</summary>
    Public Name As String = ""

    ''' <summary>欄位顯示文字</summary>
    Public Text As String = ""

    ''' <summary>曲庫檔中所有欄位的所有資料</summary>
    Public Sub New()
        ' Item starts empty, so ItemToString returns an empty string for every index.
        ReDim Item(-1)
    End Sub

    ''' <summary>曲庫檔中所有欄位的所有資料</summary>
    Public Sub New(ByVal TmpUbound As Integer)
        ' Allocates TmpUbound + 1 slots, each Nothing until filled.
        ReDim Item(TmpUbound)
    End Sub

    ''' <summary>將項目的索引值轉換為字串並傳回</summary>
    ''' <param name="TmpIndex">項目索引値</param>
    ''' <param name="TmpIsChange">若item是DbNull時傳回空字串 設定為true會將""字串傳回 設定為false會傳回DbNull.ToString值 預設值為true</param>
    Public Function ItemToString(ByVal TmpIndex As Integer, Optional ByVal TmpIsChange As Boolean = True) As String
        ' Out-of-range indexes, Nothing and DBNull all give an empty string, so callers need not
        ' check the column length first.
        If TmpIndex > -1 AndAlso TmpIndex < Item.Length Then
            If IsNothing(Item(TmpIndex)) = True OrElse IsDBNull(Item(TmpIndex)) Then
                Return ""
            Else
                Return Item(TmpIndex).ToString
            End If
        Else
            Return ""
        End If
    End Function
End Class

''' <summary>曲庫檔欄位所對應的實際物件結構</summary>
Public Class ClassPrintSongTableDataType

    ''' <summary>狀態列欄位索引</summary>
    Public DataTypeColumnIndex As Integer = 0

    ''' <summary>狀態列欄位名稱</summary>
    Public DataTypeColumnName As String = "SongTableDataType"

    ''' <summary>狀態列欄位值</summary>
    Public DateTypeValue As ClassPrintSongTableDataEnum = ClassPrintSongTableDataEnum.Data
#Region "以下為顯示歌曲資料的項目"

    ''' <summary>歌曲編號欄位索引</summary>
    Public NumberColumnIndex As Integer = 2

    ''' <summary>歌曲編號欄位名稱</summary>
    Public NumberColumnName As String = "Number"

    ''' <summary>歌曲編號欄位值</summary>
    Public NumberValue As String = ""

    ''' <summary>歌曲名稱欄位索引</summary>
    Public SongNameColumnIndex As Integer = 3

    ''' <summary>歌曲名稱欄位名稱</summary>
    Public SongNameColumnName As String = "SongName"

    ''' <summary>歌曲名稱欄位值</summary>
    Public SongNameValue As String = ""

    ''' <summary>拼音簡拼歌曲名稱欄位索引</summary>
    Public PinyinColumnIndex As Integer = 13

    ''' <summary>拼音簡拼歌曲名稱欄位名稱</summary>
    Public PinyinColumnName As String = "PinyinQuick"

    ''' <summary>拼音簡拼歌曲名稱欄位值</summary>
    Public PinyinValue As String = ""

    ''' <summary>臺灣拼音簡拼歌曲名稱欄位索引</summary>
    Public TwPinyinColumnIndex As Integer = 14

    ''' <summary>臺灣拼音簡拼歌曲名稱欄位名稱</summary>
    Public TwPinyinColumnName As String = "PinyinTwQuick"

    ''' <summary>臺灣拼音簡拼歌曲名稱欄位值</summary>
    Public TwPinyinValue As String = ""

    ''' <summary>歌手欄位索引</summary>
    Public SingerColumnIndex As Integer = 4

    ''' <summary>歌手欄位名稱</summary>
    Public SingerColumnName As String = "Singer"

    ''' <summary>歌手欄位值</summary>
    Public SingerValue As String = ""

    ''' <summary>歌詞欄位索引</summary>
    Public LyricColumnIndex As Integer = 9

    ''' <summary>歌詞欄位名稱</summary>
    Public LyricColumnName As String = "Lyric"

    ''' <summary>歌詞欄位值</summary>
    Public LyricValue As String = ""

    ''' <summary>語系欄位索引</summary>
    Public LangColumnIndex As Integer = 5

    ''' <summary>語系欄位名稱</summary>
    Public LangColumnName As String = "Lang"

    ''' <summary>語系欄位值</summary>
    Public LangValue As String = ""

    ''' <summary>罷免欄位索引</summary>
    Public NdxColumnIndex As Integer = 7

    ''' <summary>罷免欄位名稱</summary>
    Public NdxColumnName As String = "Ndx"

    ''' <summary>罷免欄位値</summary>
    Public NdxValue As String = ""

    ''' <summary>檔案類型欄位索引</summary>
    Public SongTypeColumnIndex As Integer = 12

    ''' <summary>檔案類型欄位名稱</summary>
    Public SongTypeColumnName As String = "FileType"

    ''' <summary>檔案類型欄位値</summary>
    Public SongTypeValue As String = ""

    ''' <summary>曲庫冊名欄位索引</summary>
    Public SuitColumnIndex As Integer = 1

    ''' <summary>曲庫冊名欄位名稱</summary>
    Public SuitColumnName As String = "Suit"

    ''' <summary>曲庫冊名欄位値</summary>
    Public SuitValue As String = ""

#End Region

    ''' <summary>曲庫欄位類別</summary>
    Public Sub New()

    End Sub

    ''' <summary>傳回目前欄位屬性複本</summary>
    Public Function Clone() As ClassPrintSongTableDataType
        ' Copies the index, name and value of the status field and of each of the ten song fields
        ' one by one. A field added to the class keeps its default in the clone unless it is
        ' copied here too.
        Dim TmpNewSongTableDataType As New ClassPrintSongTableDataType
        With TmpNewSongTableDataType
            .DataTypeColumnIndex = DataTypeColumnIndex
            .DataTypeColumnName = DataTypeColumnName
            .DateTypeValue = DateTypeValue

            .NumberColumnIndex = NumberColumnIndex
            .NumberColumnName = NumberColumnName
            .NumberValue = NumberValue

            .SongNameColumnIndex = SongNameColumnIndex
            .SongNameColumnName = SongNameColumnName
            .SongNameValue = SongNameValue

            .PinyinColumnIndex = PinyinColumnIndex
            .PinyinColumnName = PinyinColumnName
            .PinyinValue = PinyinValue

            .TwPinyinColumnIndex = TwPinyinColumnIndex
            .TwPinyinColumnName = TwPinyinColumnName
            .TwPinyinValue = TwPinyinValue

            .SingerColumnIndex = SingerColumnIndex
            .SingerColumnName = SingerColumnName
            .SingerValue = SingerValue

            .LyricColumnIndex = LyricColumnIndex
            .LyricColumnName = LyricColumnName
            .LyricValue = LyricValue

            .LangColumnIndex = LangColumnIndex
            .LangColumnName = LangColumnName
            .LangValue = LangValue

            .NdxColumnIndex = NdxColumnIndex
            .NdxColumnName = NdxColumnName
            .NdxValue = NdxValue

            .SongTypeColumnIndex = SongTypeColumnIndex
            .SongTypeColumnName = SongTypeColumnName
            .SongTypeValue = SongTypeValue

            .SuitColumnIndex = SuitColumnIndex
            .SuitColumnName = SuitColumnName
            .SuitValue = SuitValue
        End With

        Return TmpNewSongTableDataType
    End Function

End Class

#End Region

#Region "曲庫歌曲類型符號設定"

''' <summary>曲庫歌曲類型符號設定</summary>
Public Class ClassSongTypeSymbolItem

    ''' <summary>存放所有字體</summary>
    Public Items(-1) As ClassSongTypeSymbolItemBase
    ''' <summary>回傳跟設定所有曲庫歌曲符號</summary>
    Public Text As String = ""
    ''' <summary>所有符號</summary>
    Public SymbolAll As String = ""
    ''' <summary>符號間的分隔符號</summary>
    Public Separator As String
    ''' <summary>符號間分隔符號的寬度比例</summary>
    Public SeparatorWidth As String
    ''' <summary>
    ''' The Count setter keeps this in step: True after setting a positive count, False after
    ''' clearing.
    ''' </summary>
    Private _IsShow As Boolean = False

    ''' <summary>印出字體</summary>
    Public Font As New ClassFont

    ''' <summary>總寬度</summary>
    Public Width As Single = 0

    ''' <summary>最大高度</summary>
    Public Height As Single = 0

    ''' <summary>曲庫歌曲類型符號設定</summary>
    Public Sub New()

    End Sub

    ''' <summary>是否顯示 若item長度大於0則為true 否則為false</summary>
    Public Property IsShow() As Boolean
        Get
            Return _IsShow
        End Get
        Set(ByVal Value As Boolean)
            ' Setting it directly leaves Items unchanged, so it can disagree with the item count.
            _IsShow = Value
        End Set
    End Property

    ''' <summary>取得目前符號總長度 計算時會包含符號間距的小數倍</summary>
    Private Sub GetAllWidthHeight()
        ' Recomputes Text, Width and Height from the current items. It runs only from the Count
        ' setter, so later edits to an item's text or size take effect only when Count is set
        ' again.
        Dim TmpLength As Integer = Items.Length
        Text = ""
        If TmpLength > 0 Then
            Dim TmpWidth As Single = 0
            Dim TmpUpperBound As Integer = TmpLength - 1
            For TmpI As Integer = 0 To TmpUpperBound
                TmpWidth = TmpWidth + Items(TmpI).Width
                ' Height is not reset before the loop, so it keeps the largest height seen since
                ' it was last zeroed.
                If Items(TmpI).Height > Height Then Height = Items(TmpI).Height
                ' The separator goes before every item but the first, so items A, B and C with
                ' separator "," give A,B,C.
                If TmpI > 0 Then
                    Text = Text & Separator & Items(TmpI).Text
                Else
                    Text = Text & Items(TmpI).Text
                End If
            Next
            ' SeparatorWidth is a string converted to Double, and n items have n - 1 gaps. Widths
            ' 10, 12 and 8 with SeparatorWidth "0.5" give 30 + 2 × 0.5 = 31.
            If CType(SeparatorWidth, Double) > 0 Then
                TmpWidth = CSng(TmpWidth + (TmpLength - 1) * CType(SeparatorWidth, Double))
            End If
            Width = TmpWidth
        Else
            ' With no items only the size is zeroed; Text was already cleared above.
            Height = 0
            Width = 0
        End If
    End Sub

    ''' <summary>取得或設定項目數量</summary>
    Public Property Count() As Integer
        Get
            Return Items.Length
        End Get
        Set(ByVal Value As Integer)
            ' ReDim Preserve keeps the existing items whether the list grows or shrinks, and only
            ' new slots get fresh objects. The totals are then recomputed from the resulting list.
            If Value > 0 Then
                Dim TmpUpperBound As Integer = Value - 1
                Dim TmpLength As Integer = Items.Length
                ReDim Preserve Items(TmpUpperBound)
                If TmpLength < Value Then
                    For TmpI As Integer = TmpLength To TmpUpperBound
                        Items(TmpI) = New ClassSongTypeSymbolItemBase
                    Next
                End If
                IsShow = True
                GetAllWidthHeight()
            Else
                ' A zero or negative count clears the list without recomputing Width, Height or
                ' Text, which keep their last values.
                ReDim Items(-1)
                IsShow = False
            End If
        End Set
    End Property
End Class

''' <summary>曲庫歌曲類型符號設定項目</summary>
Public Class ClassSongTypeSymbolItemBase
    Implements IComparable

    ''' <summary>曲庫歌曲類型符號</summary>
    Public Text As String = ""
    ''' <summary>印出字體顏色</summary>
    Public Color As New ClassColor

    ''' <summary>寬度</summary>
    Public Width As Single = 0
    ''' <summary>高度</summary>
    Public Height As Single = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Orders items by Text using String.CompareTo, which compares by culture. A Nothing argument
    ''' sorts this item after it, and an argument of any other type makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim CompareItem As ClassSongTypeSymbolItemBase = _
        CType(obj, ClassSongTypeSymbolItemBase)

        ' Compare based on Text
        If CompareItem Is Nothing Then Return 1
        Return Text.CompareTo(CompareItem.Text)
    End Function
End Class

#End Region
