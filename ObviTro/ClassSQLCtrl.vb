Imports System.Data.OleDb

''' <summary>
''' Keeps one OleDb connection, one command and one reader that every method shares. Source builds
''' the Jet connection string, and Open connects with it. The query methods build SQL text by
''' joining strings and read every value back as a string. Most of them call GetRowSum first to
''' decide whether to read, change or verify rows.
''' </summary>
Public Class ClassSQLCtrl
    Private _Source As String = ""
    Private _ConnectionStr As String = ""
    ''' <summary>
    ''' Reused for the life of the object. Open closes it and reopens it with whatever ConnectionStr
    ''' holds at that moment.
    ''' </summary>
    Private SQLConnection As New OleDbConnection()
    Private SQLCommand As New OleDbCommand()
    ''' <summary>
    ''' Only one reader is held at a time. Each method closes it before returning on its normal
    ''' path, and Close closes it if it is still set.
    ''' </summary>
    Private SQLReader As OleDbDataReader
    ''' <summary>
    ''' GetData fills this with column names in row 0 and data in rows 1 to N, and GetDataValue
    ''' reads from it. It starts as a 1x1 array so UBound works before any GetData call.
    ''' </summary>
    Private NowGetDataRec(,) As String = New String(0, 0) {}        '現在取出的資料列
    ''' <summary>
    ''' Holds the upper-cased field names from the last GetData, at indexes 0 to FieldCount-1.
    ''' ColumnIndex and GetDataValue search it by exact match.
    ''' </summary>
    Public NowGetDataRecColumnName() As String = New String(0) {}   '現在取出的資料列的欄位名稱
    ''' <summary>
    ''' Holds the last statement any method built, so a caller can inspect it after a call.
    ''' </summary>
    Public SqlStr As String = ""

    ''' <summary>
    ''' Setting Source only builds the connection string; Open must still be called before any
    ''' query.
    ''' </summary>
    Public Sub New(ByVal TmpSource As String)
        Me.Source = TmpSource
    End Sub

    ''' <summary>
    ''' Leaves Source and ConnectionStr empty, so Open fails until Source is set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property Source() As String
        Get
            Return _Source
        End Get
        Set(ByVal value As String)
            ' Trim is called on the value directly, so assigning Nothing raises
            ' NullReferenceException.
            _Source = value.Trim
            If Not _Source = "" Then
                ' Only the extension is read; FileInfo does not require the file to exist at this
                ' point.
                Dim FileName As New IO.FileInfo(_Source)        '開啟檔案
                Dim FileExt As String = FileName.Extension.ToUpper      '副檔名
                ' The comparison uses the upper-cased extension, so "a.mdb" and "A.MDB" both get
                ' the Jet 4.0 string. Any other extension leaves ConnectionStr empty.
                If FileExt = ".MDB" OrElse FileExt = ".UBT" Then
                    _ConnectionStr = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & _Source
                Else
                    'SQLServer不支援
                    _ConnectionStr = ""
                End If
            Else
                _ConnectionStr = ""
            End If
            ' Changing the source drops any open reader and connection, so Open must be called
            ' again.
            Me.Close()
        End Set
    End Property

    Public ReadOnly Property ConnectionStr() As String
        Get
            Return _ConnectionStr
        End Get
    End Property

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
    ''' Because this is the default property, obj("name") returns the column position, or -1 if
    ''' absent. The name is trimmed and upper-cased to match the stored names.
    ''' </summary>
    Default Public ReadOnly Property ColumnIndex(ByVal TmpColumnNameStr As String) As Integer
        Get
            TmpColumnNameStr = TmpColumnNameStr.Trim.ToUpper
            Return Array.IndexOf(NowGetDataRecColumnName, TmpColumnNameStr)
        End Get
    End Property

    ''' <summary>
    ''' Data rows start at 1 because row 0 holds the headers. For example, after GetData returns 3
    ''' rows, GetDataValue(1, "name") reads the first record. Unlike ColumnIndex, the name is
    ''' upper-cased here but not trimmed.
    ''' </summary>
    Public Function GetDataValue(ByVal TmpRow As Integer, ByVal TmpColumnName As String) As String
        '取出目前資料值，全為String
        Dim TmpIndex% = Array.IndexOf(NowGetDataRecColumnName, TmpColumnName.ToUpper)
        ' An unknown name or a row past the last index shows a message box and returns "".
        If TmpIndex > -1 AndAlso TmpRow <= UBound(NowGetDataRec, 1) Then
            Return NowGetDataRec(TmpRow, TmpIndex)
        Else
            MsgBox("欄位名稱錯誤或資料筆數錯誤")
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the connection ends up open, and an error text otherwise. Closing first lets
    ''' it be called again after Source changes.
    ''' </summary>
    Public Function Open() As String
        Try
            SQLConnection.Close()
            SQLConnection.ConnectionString = _ConnectionStr
            SQLConnection.Open()
            ' The command is bound to the connection here, so the query methods need no connection
            ' setup of their own.
            SQLCommand.Connection = SQLConnection
            If SQLConnection.State = ConnectionState.Open Then
                Return ""
            Else
                Return "資料庫連結錯誤。"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "資料庫連結錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return "資料庫連結錯誤。"
        End Try
    End Function

    ''' <summary>
    ''' Errors are ignored so that Close can run in any state, including from the Source setter
    ''' before Open was ever called.
    ''' </summary>
    Public Sub Close()
        Try
            If Not (SQLReader Is Nothing) Then
                SQLReader.Close()
            End If
            SQLConnection.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the connection is closed or no tables are found. The "TABLE"
    ''' restriction leaves out views and system tables, and column 2 of the OLE DB Tables schema
    ''' rowset is TABLE_NAME.
    ''' </summary>
    Public Function GetTablesName(Optional ByVal IsToUpper As Boolean = False) As String()
        Dim TmpReturn() As String = Nothing

        If SQLConnection.State = ConnectionState.Open Then
            Dim DT As DataTable = SQLConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
            If DT.Rows.Count > 0 Then
                Dim TmpColumn = 2
                ReDim TmpReturn(DT.Rows.Count - 1)
                For xl = 0 To DT.Rows.Count - 1
                    TmpReturn(xl) = DT.Rows(xl)(TmpColumn).ToString.Trim
                    If IsToUpper Then TmpReturn(xl) = TmpReturn(xl).ToUpper
                Next
            End If
        End If
        Return TmpReturn
    End Function

    Public Function GetColumnsName(ByVal TmpTableName As String, Optional ByVal IsToUpper As Boolean = False) As String()
        Try
            Dim TmpReturn() As String = Nothing
            TmpTableName = TmpTableName.Trim
            If SQLConnection.State = ConnectionState.Open AndAlso Not TmpTableName = "" Then
                ' Restricts the schema query to the given table only. Column 3 of the Columns
                ' schema rowset is COLUMN_NAME, and names come back in the order the provider
                ' returns them.
                Dim DT As DataTable = SQLConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, TmpTableName, Nothing})
                If DT.Rows.Count > 0 Then
                    Dim TmpColumn = 3
                    ReDim TmpReturn(DT.Rows.Count - 1)
                    For xl = 0 To DT.Rows.Count - 1
                        TmpReturn(xl) = DT.Rows(xl)(TmpColumn).ToString.Trim
                        If IsToUpper Then TmpReturn(xl) = TmpReturn(xl).ToUpper
                    Next
                End If
            End If
            Return TmpReturn
        Catch ex As Exception
            MessageBox.Show(ex.Message, "取得資料表中所有欄位名稱時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 when not open, -2 when the query throws, and otherwise the count. TmpTable and
    ''' TmpConditions are inserted into the text exactly as given.
    ''' </summary>
    Public Function GetRowSum(ByVal TmpTable As String, Optional ByVal TmpConditions As String = "") As Long
        '取得某資料表中有多少筆資料,-1為未連結資料庫
        Try
            If Not IsSqlOpen Then
                MessageBox.Show("資料庫未連結。", "取得資料總筆數時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return -1
            End If
            '未連結資料庫
            Dim TmpReturn As Long = 0
            SqlStr = "SELECT count(*) as con FROM " + TmpTable
            If Not TmpConditions.Trim = "" Then
                SqlStr = SqlStr + " Where " + TmpConditions
            End If
            SQLCommand.CommandText = SqlStr
            ' The reader is kept in SQLReader so that Close can reach it. It is closed below,
            ' because the shared command cannot run another statement while this reader is open.
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Read()
            ' Val turns a missing or non-numeric value into 0.
            TmpReturn = Val(SQLReader("con"))
            SQLReader.Close()
            Return TmpReturn
        Catch ex As Exception
            MessageBox.Show(ex.Message, "取得資料總筆數錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -2
        End Try
    End Function

    ''' <summary>
    ''' Counts first, so a condition matching nothing, or a failed count (-2), returns "" without
    ''' running the SELECT. Here the sort text goes after ORDER BY unquoted, so it may list several
    ''' fields or add DESC.
    ''' </summary>
    Public Function GetOneData(ByVal TmpTable As String, ByVal TmpColumn As String, Optional ByVal TmpConditions As String = "", Optional ByVal TmpSort As String = "") As String
        '傳回單一筆單一欄資料
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "取得單一筆單一欄資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End If
        '未連結資料庫
        Dim RowsSum As Long = 0
        Dim TmpReturnStr As String = ""
        RowsSum = Me.GetRowSum(TmpTable, TmpConditions)
        If RowsSum > 0 Then
            SqlStr = "SELECT " + TmpColumn + " FROM " + TmpTable
            If Not TmpConditions.Trim = "" Then
                SqlStr = SqlStr + " Where " + TmpConditions
            End If
            If Not TmpSort.Trim = "" Then
                SqlStr = SqlStr + " Order By " + TmpSort
            End If
            SQLCommand.CommandText = SqlStr
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Read()
            TmpReturnStr = SQLReader(0).ToString & ""
        End If
        ' Runs whether or not the SELECT ran; when only the count ran, this closes the count's
        ' already-closed reader.
        If SQLReader IsNot Nothing Then SQLReader.Close()
        Return TmpReturnStr
    End Function

    ''' <summary>
    ''' Joins the first field of every row with TmpSplitChar into TmpReturnStr. The return value
    ''' follows GetRowSum: -1 when not open, 0 for no rows, -2 for a failed count, otherwise the row
    ''' count. For rows A, B and C with the default separator, the result is "A", newline, "B",
    ''' newline, "C".
    ''' </summary>
    Public Function GetOneColumnData(ByVal TmpTable As String, ByVal TmpColumn As String, ByRef TmpReturnStr As String, Optional ByVal TmpSplitChar As String = ControlChars.NewLine, Optional ByVal TmpSort As String = "", Optional ByVal TmpConditions As String = "") As Long
        '傳回指定數個欄資料，連成多筆資料，不再組成陣列(供選單快速取值)
        '欄位名稱、資料表、是否排序、排序欄位、及條件
        TmpReturnStr = ""
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "取得資料多筆資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End If
        '未連結資料庫
        Dim RowsSum As Long = Me.GetRowSum(TmpTable, TmpConditions)
        If RowsSum < 1 Then     '賜傳回為零
            If RowsSum = 0 Then
                Return 0
            Else
                Return -2
            End If
        End If
        Dim RowNum As Integer = 0
        If Not TmpColumn = "" Then
            SqlStr = "SELECT " + TmpColumn + " FROM " + TmpTable
        Else
            SqlStr = "SELECT * FROM " + TmpTable
        End If
        If Not TmpConditions.Trim = "" Then
            SqlStr = SqlStr + " Where " + TmpConditions
        End If
        If Not TmpSort.Trim = "" Then
            ' The sort text is wrapped in backquotes, so it must be a single field name: "Name"
            ' becomes Order By `Name`, and "Name DESC" would be read as one identifier.
            SqlStr = SqlStr + " Order By `" + TmpSort + "`"
        End If
        ' An empty separator falls back to a newline.
        If TmpSplitChar = "" Then TmpSplitChar = ControlChars.NewLine
        SQLCommand.CommandText = SqlStr
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
        SQLReader.Read()
        ' The first value is kept as read, while the values appended in the loop are trimmed.
        TmpReturnStr = SQLReader(0).ToString & ""
        ' The count from before the SELECT decides whether the loop runs, so a single row is read
        ' only once.
        If RowsSum > 1 Then
            While SQLReader.Read
                TmpReturnStr = TmpReturnStr + TmpSplitChar + (SQLReader(0).ToString & "").Trim
            End While
        End If
        SQLReader.Close()
        Return RowsSum
    End Function

    ''' <summary>
    ''' Returns the row count, or -1, 0 or -2 as in GetOneColumnData. TmpData is resized to
    ''' (RowsSum, FieldCount-1), with field names in row 0 and records in rows 1 to RowsSum.
    ''' </summary>
    Public Overridable Function GetData(ByVal TmpTable As String, ByRef TmpData(,) As String, Optional ByVal TmpSort As String = "", Optional ByVal TmpConditions As String = "", Optional ByVal TmpColumn As String = "") As Long
        '傳回多筆資料，與排序，傳回為資料筆數，回傳值為資料、資料數，為整個資料庫結構那格資料。
        '資料表名稱、目標陣列、排序欄位、條件、傳回顯示欄位
        '以下程式用mySQL教學所教範例，若作其他改寫，請注意既有變數與功能
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "取得資料多筆資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End If
        '未連結資料庫
        Dim RowsSum As Long = Me.GetRowSum(TmpTable, TmpConditions)
        If RowsSum < 1 Then     '賜傳回為零
            If RowsSum = 0 Then
                Return 0
            Else
                Return -2
            End If
        End If
        Dim RowNum As Integer = 0
        Dim ColNum As Integer
        Dim RowCnt As Integer
        Dim ColumnCnt As Integer
        If Not TmpColumn = "" Then      '資料欄名稱，默認全取
            SqlStr = "SELECT " + TmpColumn + " FROM " + TmpTable
        Else
            SqlStr = "SELECT * FROM " + TmpTable
        End If
        If Not TmpConditions.Trim = "" Then     '是否有特定欄位條件
            SqlStr = SqlStr + " Where " + TmpConditions
        End If
        If Not TmpSort.Trim = "" Then
            SqlStr = SqlStr + " Order By `" + TmpSort + "`"
        End If
        SQLCommand.CommandText = SqlStr
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
        ColNum = SQLReader.FieldCount
        ' The array gets RowsSum+1 rows, which relies on the earlier count under the same
        ' condition matching what this SELECT returns.
        RowCnt = CInt(RowsSum)
        ReDim TmpData(RowCnt, ColNum - 1)
        ReDim NowGetDataRecColumnName(ColNum - 1)
        RowCnt = 0
        While SQLReader.Read
            ' Lets the window process its messages between records during a long read.
            Application.DoEvents()
            RowCnt = RowCnt + 1
            For CCnt = 0 To ColNum - 1
                TmpData(RowCnt, CCnt) = SQLReader(CCnt).ToString & ""
            Next
        End While
        ' Header names are taken while the reader is still open. The upper-cased copies let
        ' lookups ignore case.
        For ColumnCnt = 0 To ColNum - 1
            TmpData(0, ColumnCnt) = SQLReader.GetName(ColumnCnt).ToString & ""
            NowGetDataRecColumnName(ColumnCnt) = TmpData(0, ColumnCnt).ToUpper  'list清單輸入資料
        Next
        ' Array assignment shares the caller's array, so later edits to TmpData are visible to
        ' GetDataValue.
        NowGetDataRec = TmpData
        SQLReader.Close()
        Return RowsSum
    End Function

    ''' <summary>
    ''' Rows 1 to UBound each describe one field: column 0 is the name, column 1 the value and
    ''' column 2 the type code. Code "1" inserts the value bare, "2" inserts Null, and any other
    ''' non-empty code inserts double-quoted text with inner quotes doubled. Row 0 is ignored, and
    ''' rows with an empty name or code are skipped. For example, ("Id","5","1") and
    ''' ("Name","O""K","0") give (`Id`,`Name`) VALUES (5,"O""K").
    ''' </summary>
    Public Function InsertRow(ByVal TmpTable As String, ByVal TmpData(,) As String) As Boolean
        '新增資料
        Dim RowSum As Long
        Dim RowCnt As Integer
        Dim InsertColumnStr As String = ""
        Dim InsertValueStr As String = ""
        Dim TmpException As Exception
        If Not IsSqlOpen Then '未連結資料庫
            Return False
        End If
        ' Success is judged later by comparing this count with the count after the insert.
        RowSum = GetRowSum(TmpTable)    '取出新增前資料總筆數
        RowCnt = UBound(TmpData, 1)
        ' With no field rows there is nothing to insert, and the call counts as successful.
        If RowCnt < 1 Then
            Return True
        End If
        InsertColumnStr = ""
        InsertValueStr = ""
        For RCnt = 1 To RowCnt
            If Not TmpData(RCnt, 0) = "" AndAlso Not TmpData(RCnt, 2) = "" Then
                If Not InsertColumnStr = "" Then
                    InsertColumnStr = InsertColumnStr + ","
                    InsertValueStr = InsertValueStr + ","
                End If
                InsertColumnStr = InsertColumnStr + "`" + TmpData(RCnt, 0) + "`"
                If TmpData(RCnt, 2) = "1" Then
                    InsertValueStr = InsertValueStr + TmpData(RCnt, 1)  '數值
                ElseIf TmpData(RCnt, 2) = "2" Then
                    InsertValueStr = InsertValueStr + "Null"            '空值
                Else
                    InsertValueStr = InsertValueStr + """" + (TmpData(RCnt, 1) & "").Replace("""", """""") + """"
                End If
            End If
        Next
        If InsertColumnStr = "" Or InsertValueStr = "" Then
            Return True         '全空不成立
        End If
        SqlStr = String.Format("Insert into " + TmpTable + " ({0}) VALUES ({1})", InsertColumnStr, InsertValueStr)
        Try
            SQLCommand.CommandText = SqlStr
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()
            ' An unchanged count returns False. Two failed counts (-2 and -2) also compare equal
            ' and give False.
            If RowSum = GetRowSum(TmpTable) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            TmpException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same TmpData layout as InsertRow, and type "0" is written as quoted text. A blank
    ''' value with type "1" becomes 0, and this is written back into the caller's array, since a
    ''' ByVal array still shares its elements. Type "2" writes null when empty and quoted text
    ''' otherwise.
    ''' </summary>
    Public Function UpdateRow(ByVal TmpTable As String, ByVal TmpData(,) As String, ByVal TmpConditions As String) As Boolean
        '連結資料庫
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        '未連結資料庫
        Dim RowsSum As Long
        Dim Number As Integer = UBound(TmpData, 1)
        Dim Arr As Array = TmpData
        ' No field rows gives True. A condition matching no rows, or a failed count, gives False
        ' before any SQL is built.
        If Number < 1 Then  '賜無資料傳回True
            Return True
        Else
            RowsSum = GetRowSum(TmpTable, TmpConditions)
            If RowsSum <= 0 Then    '賜無資料傳回False
                Return False
            End If
        End If
        Dim SetValueStr As String = ""      '預設為全空
        For Num = 1 To Number               '資料筆數1~totalrecords

            If Not TmpData(Num, 0) = "" AndAlso Not TmpData(Num, 2) = "" Then      '名稱與值不為空
                If Not SetValueStr = "" Then
                    SetValueStr = SetValueStr + ","            '增加「,」分隔
                End If
                SetValueStr = SetValueStr + "`" + TmpData(Num, 0) + "`"        '`+欄位名
                If TmpData(Num, 2) = "1" Then
                    If TmpData(Num, 1).Trim = "" Then TmpData(Num, 1) = 0 '數值
                    SetValueStr = SetValueStr + " = " + TmpData(Num, 1)
                ElseIf TmpData(Num, 2) = "0" Then   '文字
                    SetValueStr = SetValueStr + " = " + """" + (TmpData(Num, 1) & "").Replace("""", """""") + """"
                ElseIf TmpData(Num, 2) = "2" Then
                    If TmpData(Num, 1) = "" Then     '為空時 NULL
                        SetValueStr = SetValueStr + " = null"
                    Else
                        SetValueStr = SetValueStr + " = " + """" + TmpData(Num, 1).Replace("""", """""") + """"
                    End If

                End If
            End If
        Next
        If SetValueStr = "" Then
            Return True         '都空都成立
        End If
        ' With empty conditions every row is updated; the count above then covered the whole
        ' table.
        SqlStr = "update " + TmpTable + " set " + SetValueStr
        If Not TmpConditions = "" Then
            SqlStr = SqlStr + " where " + TmpConditions
        End If
        Try
            SQLCommand.CommandText = SqlStr
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()
            Return True         '更新資料庫
        Catch ex As Exception
            MessageBox.Show(SqlStr + ControlChars.NewLine + ex.Message, "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refuses an empty condition, then counts the matches, deletes them and counts again. It
    ''' returns True only when nothing matches afterwards. When nothing matched at first, no
    ''' statement runs and the function ends without a Return, so it yields the Boolean default
    ''' False.
    ''' </summary>
    Public Function DeleteRow(ByVal TmpTable As String, ByVal TmpConditions As String) As Boolean
        '刪除資料
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "刪除資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        '未連結資料庫
        If TmpConditions.Trim = "" Then
            MessageBox.Show("未輸入刪除之條件，無法刪除。", "刪除資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False      '未輸入刪除條件，無法刪除，須清空資料表請改用Clear方法
        End If
        Dim DeleteSqlStr As String = "delete from " + TmpTable + " where " + TmpConditions
        Try
            Dim RowsSum As Long = GetRowSum(TmpTable, TmpConditions)
            If RowsSum > 0 Then     '條件之資料總筆數大於零
                SQLCommand.CommandText = DeleteSqlStr
                SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                SQLReader.Close()
                RowsSum = GetRowSum(TmpTable, TmpConditions)
                If RowsSum > 0 Then     '刪除後資料大於零
                    Return False
                Else
                    Return True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(DeleteSqlStr + ControlChars.NewLine + ex.Message, "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes every row and checks that the count is zero. It then resets the AutoNumber field
    ''' TmpAutoIdName with Jet's COUNTER(1,1), so the next id starts at 1.
    ''' </summary>
    Public Function Clear(ByVal TmpTable As String, ByVal TmpAutoIdName As String) As Boolean
        '清空表格資料、將自動編號歸零、條件可為未排序的欄位中的某值(須不重複之值)
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "清空資料表時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        '未連結資料庫
        SqlStr = "delete from " + TmpTable
        Try
            SQLCommand.CommandText = SqlStr
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()
            ' A failed count returns -2, which is not above zero, so the reset still runs.
            Dim RowsSum As Long = GetRowSum(TmpTable)
            If RowsSum > 0 Then     '刪除後資料大於零
                Return False
            End If
            SqlStr = "ALTER TABLE " + TmpTable + " ALTER COLUMN `" + TmpAutoIdName + "` COUNTER (1,1)"
            SQLCommand.CommandText = SqlStr
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()
            Return True
        Catch ex As Exception
            MessageBox.Show(SqlStr + ControlChars.NewLine + ex.Message, "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    '在更新時要選列，如要三列資料只需顯示一列，其餘值隱藏對照不同的資料

    Public Function Drop(ByVal TmpTable As String) As Boolean
        '刪除資料表
        If Not IsSqlOpen Then
            MessageBox.Show("資料庫未連結。", "刪除資料表時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        '未連結資料庫
        SqlStr = "Drop Table " + TmpTable
        Try
            SQLCommand.CommandText = SqlStr
            ' Uses ExecuteNonQuery, so SQLReader is left untouched.
            SQLCommand.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            MessageBox.Show(SqlStr + ControlChars.NewLine + ex.Message, "刪除資料表時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
End Class
