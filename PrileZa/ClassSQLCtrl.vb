Imports System.Data.OleDb
Imports JkDataView.Colors
Imports System.Windows.Forms
Imports System.Object
Imports System.Security
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Wraps one OLE DB connection to a Jet database file and builds SQL text for counting, reading,
''' inserting, updating and deleting rows. Setting Source builds the connection string and closes
''' any open connection, so Open must be called again before any query. Every query method first
''' checks IsSqlOpen, and most call GetRowSum before doing their own work. All of them share a
''' single SQLCommand and a single SQLReader, so each reader is closed before the next command runs.
''' GetData fills a caller's two-dimensional array, with row 0 holding the column names, and keeps a
''' reference to it so that GetDataValue and ColumnIndex can look values up later by column name.
''' </summary>
Public Class ClassSQLCtrl


    ''' <summary>
    ''' Holds the trimmed file path. Only its extension decides whether a connection string is
    ''' built.
    ''' </summary>
    Private _Source As String = ""
    ''' <summary>
    ''' 資料庫來源檔案
    ''' </summary>
    ''' <value>檔案路徑與名稱</value>
    ''' <returns>檔案路徑與名稱</returns>
    Public Property Source() As String
        Get
            Return (_Source)
        End Get
        Set(value As String)
            ' The value is trimmed at once, so it must not be Nothing.
            _Source = value.Trim
            If _Source <> "" Then
                Dim TmpFI As New System.IO.FileInfo(_Source)
                Dim TmpExt As String = TmpFI.Extension.ToUpper
                ' The extension test ignores case because of ToUpper. For example, "c:\data\a.mdb"
                ' gives ".MDB" and gets the Jet 4.0 provider, while any other extension leaves the
                ' connection string empty, and Open will then fail.
                If TmpExt = ".MDB" OrElse TmpExt = ".UBT" Then
                    _ConnectionStr = " Provider = Microsoft.Jet.OLEDB.4.0 ; Data Source = " & _Source
                Else
                    _ConnectionStr = ""
                End If
            Else
                _ConnectionStr = ""
            End If
            ' Any connection to the previous file is dropped here, so callers must call Open after
            ' changing Source.
            Me.Close()
        End Set
    End Property
    ''' <summary>
    ''' Written only by the Source setter and read by Open. An empty value means the file had no
    ''' supported extension.
    ''' </summary>
    Private _ConnectionStr As String = ""
    ''' <summary>
    ''' 資料庫連接式
    ''' </summary>
    ''' <value>字串</value>
    ''' <returns>字串</returns>
    Public ReadOnly Property ConnectionStr() As String
        Get
            Return (_ConnectionStr)
        End Get
    End Property

    ''' <summary>
    ''' 檢查資料庫是否已連線
    ''' </summary>
    ''' <returns>布林-是；布林-否</returns>
    Public ReadOnly Property IsSqlOpen() As Boolean
        Get
            ' Every query method tests this first and returns its "not connected" result when it
            ' is False.
            Return (SQLConnection.State = ConnectionState.Open)
        End Get
    End Property

    '系統變數
    Private SQLConnection As New OleDbConnection
    ''' <summary>
    ''' The one command object used by every query. Its CommandText and Parameters are overwritten
    ''' on each call.
    ''' </summary>
    Private SQLCommand As New OleDbCommand
    ''' <summary>
    ''' Kept as a field so that Close and the GetOneData cleanup can reach the last reader opened.
    ''' </summary>
    Private SQLReader As OleDbDataReader

    ''' <summary>
    ''' Cache of the array from the last GetData call. Row 0 holds the column names and rows 1 to n
    ''' hold the data. It starts as a 1x1 array.
    ''' </summary>
    Private NowGetDataRec(0, 0) As String
    ''' <summary>
    ''' 最近一次取得資料的欄位名稱
    ''' </summary>
    Public NowGetDataRecColumnName(0) As String
    ''' <summary>
    ''' 從最近一次取得資料中，取得資料內容。
    ''' </summary>
    ''' <param name="TmpRow">- 列的編號</param>
    ''' <param name="TmpColumnName">- 欄位名稱</param>
    ''' <returns>回傳-要取得的資料</returns>
    Public Function GetDataValue(ByVal TmpRow As Integer, ByVal TmpColumnName As String) As String
        ' Only ToUpper is applied here, not Trim, because NowGetDataRecColumnName stores names
        ' upper-cased by GetData. A name with stray spaces therefore gives -1.
        Dim TmpColumnIndex As Integer = Array.IndexOf(NowGetDataRecColumnName, TmpColumnName.ToUpper)
        ' Only the upper row bound is checked. Row 0 returns the column name itself, and data rows
        ' start at 1. For example, after GetData returns 3, valid data rows are 1 to 3.
        If TmpColumnIndex > -1 AndAlso TmpRow <= UBound(NowGetDataRec, 1) Then
            Return NowGetDataRec(TmpRow, TmpColumnIndex)
        Else
            MsgBox("欄位名稱錯誤或資料筆數錯誤")
            Return ""
        End If
    End Function

    ''' <summary>
    ''' 從最近一次取得的資料中，取得欄位名稱。
    ''' </summary>
    ''' <returns>回傳-欄位名稱的ID</returns>
    Public ReadOnly Property ColumnIndex(ByVal TmpColumnNameStr As String) As Integer
        Get
            ' Unlike GetDataValue, this trims the name as well as upper-casing it. The result is
            ' -1 when the name is not in the last GetData result.
            TmpColumnNameStr = TmpColumnNameStr.Trim.ToUpper
            Dim Index As Integer = -1
            Index = Array.IndexOf(NowGetDataRecColumnName, TmpColumnNameStr)
            Return (Index)
        End Get
    End Property

    ''' <summary>
    ''' 連接資料庫
    ''' </summary>
    ''' <returns>回傳字串-錯誤訊息</returns>
    Public Function Open() As String
        Try
            ' The connection is closed first because OleDbConnection rejects a change of
            ' ConnectionString while it is open. This also lets Open be called again after Source
            ' changes.
            SQLConnection.Close()
            SQLConnection.ConnectionString = _ConnectionStr
            SQLConnection.Open()
            ' The shared command is bound to the connection on every open, so all later queries go
            ' through it.
            SQLCommand.Connection = SQLConnection
            If SQLConnection.State = ConnectionState.Open Then
                Return ("")
            Else
                Return ("資料庫連結錯誤。")
            End If
        Catch tmpEE As Exception
            ' Failures such as an empty connection string or a missing file end up here. The
            ' caller gets the error text, and "" means success.
            MessageBox.Show(tmpEE.Message, "資料庫連結錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ("資料庫連結錯誤。")
        End Try
    End Function

    ''' <summary>
    ''' 關閉資料庫
    ''' </summary>
    Public Sub Close()
        Try
            ' The reader is closed before the connection. Any exception is swallowed, so Close can
            ' be called in any state, as the Source setter does.
            If SQLReader IsNot Nothing Then SQLReader.Close()
            SQLConnection.Close()
        Catch tmpEx As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 取得資料表名稱
    ''' </summary>
    ''' <param name="IsToUpper">- 資料表名稱是否自動轉成大寫</param>
    ''' <returns>回傳-字串陣列：資料表名稱</returns>
    Public Function GetTablesName(Optional ByVal IsToUpper As Boolean = False) As String()
        Dim TmpTablesName() As String = Nothing
        If SQLConnection.State = ConnectionState.Open Then
            ' The restriction array is catalog, schema, table and type. The "TABLE" type keeps
            ' views and system tables out of the list.
            Dim DT As DataTable = (SQLConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"}))
            If DT.Rows.Count > 0 Then
                ' Column 2 of the OLE DB tables schema row is TABLE_NAME.
                Dim FieldPosName As Integer = 2
                ReDim TmpTablesName(DT.Rows.Count - 1)
                For R = 0 To DT.Rows.Count - 1
                    TmpTablesName(R) = DT.Rows(R)(FieldPosName).ToString.Trim
                    If IsToUpper = True Then TmpTablesName(R) = TmpTablesName(R).ToUpper
                Next
            End If
        End If
        ' The result is Nothing, not an empty array, when the connection is closed or no tables
        ' exist.
        Return TmpTablesName
    End Function

    ''' <summary>
    ''' 取得資料表中所有欄位名稱
    ''' </summary>
    ''' <param name="TmpTableName">- 資料表名稱</param>
    ''' <param name="IsToUpper">- 資料表名稱是否自動轉成大寫</param>
    ''' <returns>回傳-字串陣列：欄位名稱</returns>
    Public Function GetColumnsName(ByVal TmpTableName As String, Optional ByVal IsToUpper As Boolean = False) As String()
        Try
            Dim TmpTmpColumnsName() As String = Nothing
            TmpTableName = TmpTableName.Trim
            If SQLConnection.State = ConnectionState.Open AndAlso TmpTableName <> "" Then
                ' The table name is the third restriction, so only the columns of that table are
                ' returned.
                Dim DT As DataTable = (SQLConnection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, TmpTableName, Nothing}))
                If DT.Rows.Count > 0 Then
                    ' Column 3 of the OLE DB columns schema row is COLUMN_NAME.
                    Dim ColumnPosName As Integer = 3
                    ReDim TmpTmpColumnsName(DT.Rows.Count - 1)
                    For R = 0 To DT.Rows.Count - 1
                        TmpTmpColumnsName(R) = DT.Rows(R)(ColumnPosName).ToString.Trim
                        If IsToUpper = True Then TmpTmpColumnsName(R) = TmpTmpColumnsName(R).ToUpper
                    Next
                End If
            End If
            Return (TmpTmpColumnsName)
        Catch tmpEE As Exception
            MessageBox.Show(tmpEE.Message, "取得資料表中所有欄位名稱時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 取得資料總筆數
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <returns>回傳整數資料-資料總筆數；-1-連接資料庫錯誤；-2-SQL指令錯誤</returns>
    Public Function GetRowSum(ByVal TmpTable As String) As Long
        Try
            If IsSqlOpen = False Then
                MessageBox.Show("資料庫未連結。", "取得資料總筆數時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return (-1)
            Else
                Dim TmpSum As Long = 0
                ' The table name goes into the SQL as written, so any quoting it needs must
                ' already be in it. The alias "con" is what the reader reads back.
                Dim TmpSQL As String = "SELECT count(*) as con FROM " & TmpTable
                SQLCommand.CommandText = TmpSQL
                ' The shared SQLReader is used so that it can be closed before the next command on
                ' the same connection.
                SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                SQLReader.Read()
                ' Val turns the count into a number. The result is -1 when not connected and -2
                ' for any SQL error, so callers treat values below 0 as failures.
                TmpSum = Val(SQLReader("con"))
                SQLReader.Close()
                Return (TmpSum)
            End If
        Catch tmpEE As Exception
            MessageBox.Show(tmpEE.Message, "取得資料總筆數錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-2)
        End Try
    End Function

    ''' <summary>
    ''' 取得資料總筆數
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <returns>回傳整數資料-資料總筆數；-1-連接資料庫錯誤；-2-SQL指令錯誤</returns>
    Public Function GetRowSum(ByVal TmpTable As String, ByVal TmpConditions As String) As Long
        Try
            If IsSqlOpen = False Then
                MessageBox.Show("資料庫未連結。", "取得資料總筆數時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return (-1)
            Else
                Dim TmpSum As Long = 0
                Dim TmpSQL As String = "SELECT count(*) as con FROM " & TmpTable
                'SELECT 欄位名稱List FROM 資料表 WHERE 條件
                If TmpConditions.Trim <> "" Then TmpSQL &= " Where " & TmpConditions
                SQLCommand.CommandText = TmpSQL
                SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                SQLReader.Read()
                TmpSum = Val(SQLReader("con"))
                SQLReader.Close()
                Return (TmpSum)
            End If
        Catch tmpEE As Exception
            MessageBox.Show(tmpEE.Message, "取得資料總筆數錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-2)
        End Try
    End Function

    ''' <summary>
    ''' 只取得單筆資料，而此資料表中並須只有單筆資料。
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpColumn">- 欄位名稱或「*」</param>
    ''' <returns>回傳字串資料</returns>
    Public Function GetOneData(ByVal TmpTable As String, ByVal TmpColumn As String) As String
        ' This returns "" both when not connected and when no row exists, so the caller cannot
        ' tell these cases apart.
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得單一筆單一欄資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ("")
        Else
            Dim TmpSum As Long = 0
            Dim TmpOneData As String = ""
            ' Counting first means an empty table, or a count failure of -2, returns "" without
            ' running the select.
            TmpSum = GetRowSum(TmpTable)
            If TmpSum > 0 Then
                Dim TmpSQL As String = "SELECT " & TmpColumn & " FROM " & TmpTable
                SQLCommand.CommandText = TmpSQL
                Try
                    SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                    SQLReader.Read()
                    ' With "*", the first column is read by position, because "*" cannot be looked
                    ' up as a name. Only the first row returned is read, and a DBNull becomes "".
                    TmpOneData = If(TmpColumn.Trim = "*", SQLReader(0), SQLReader(TmpColumn)).ToString & ""
                Finally
                    SQLReader.Close()
                End Try
            End If
            ' The reader was already closed in Finally, so this second Close has no further
            ' effect.
            If SQLReader IsNot Nothing Then SQLReader.Close()
            Return (TmpOneData)
        End If
    End Function

    ''' <summary>
    ''' 只取得單筆資料，而此資料表中須只有單筆資料。
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpColumn">- 欄位名稱或「*」</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <returns>回傳字串資料</returns>
    Public Function GetOneData(ByVal TmpTable As String, ByVal TmpColumn As String, ByVal TmpConditions As String) As String
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得單一筆單一欄資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ("")
        Else
            Dim TmpSum As Long = 0
            Dim TmpOneData As String = ""
            ' The count uses the same condition as the select, so the select runs only when at
            ' least one matching row exists.
            TmpSum = GetRowSum(TmpTable, TmpConditions)
            If TmpSum > 0 Then
                Dim TmpSQL As String = "SELECT " & TmpColumn & " FROM " & TmpTable
                'SELECT 欄位名稱List FROM 資料表 WHERE 條件
                If TmpConditions.Trim <> "" Then TmpSQL &= " Where " & TmpConditions
                SQLCommand.CommandText = TmpSQL
                Try
                    SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                    SQLReader.Read()
                    ' Only the first matching row is read. Because no sort is applied, which row
                    ' comes first is left to the database.
                    TmpOneData = If(TmpColumn.Trim = "*", SQLReader(0), SQLReader(TmpColumn)).ToString & ""
                Finally
                    SQLReader.Close()
                End Try
            End If
            If SQLReader IsNot Nothing Then SQLReader.Close()
            Return (TmpOneData)
        End If
    End Function

    ''' <summary>
    ''' 只取得單筆資料，而此資料表中須只有單筆資料。
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpColumn">- 欄位名稱或「*」</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <param name="TmpSort">- 排序欄位</param>
    ''' <returns>回傳字串資料</returns>
    Public Function GetOneData(ByVal TmpTable As String, ByVal TmpColumn As String, ByVal TmpConditions As String, ByVal TmpSort As String) As String
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得單一筆單一欄資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ("")
        Else
            Dim TmpSum As Long = 0
            Dim TmpOneData As String = ""
            ' Same flow as the other overloads, except that the sort decides which matching row
            ' comes first.
            TmpSum = GetRowSum(TmpTable, TmpConditions)
            If TmpSum > 0 Then
                Dim TmpSQL As String = "SELECT " & TmpColumn & " FROM " & TmpTable
                'SELECT 欄位名稱List FROM 資料表 WHERE 條件
                If TmpConditions.Trim <> "" Then TmpSQL &= " Where " & TmpConditions
                ' The sort text is appended without backquotes here, so it can hold several
                ' columns or a direction such as "DESC".
                If TmpSort.Trim <> "" Then TmpSQL &= " Order By " & TmpSort
                SQLCommand.CommandText = TmpSQL
                Try
                    SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                    SQLReader.Read()
                    TmpOneData = If(TmpColumn.Trim = "*", SQLReader(0), SQLReader(TmpColumn)).ToString & ""
                Finally
                    SQLReader.Close()
                End Try
            End If
            If SQLReader IsNot Nothing Then SQLReader.Close()
            Return (TmpOneData)
        End If
    End Function

    ''' <summary>
    ''' 取得欄位資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpData">- 欄位名稱，其中第0個索引為欄位中文名稱，第1個索引為資料，而欄位數量請由欄位名稱控制，本程式碼將依照欄位名稱欄位陣列數量來判斷欄位數量</param>
    ''' <returns>回傳整數資料-資料筆數；-1-連接資料庫錯誤；-2-SQL指令錯誤</returns>
    Public Function GetData(ByVal TmpTable As String, ByRef TmpData(,) As String) As Long
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得資料多筆資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If
        ' The row count sizes the array before the select runs. Any select exception is not
        ' caught, so it reaches the caller instead of becoming -2.
        Dim TmpSum As Long = GetRowSum(TmpTable)
        If TmpSum < 1 Then
            If TmpSum = 0 Then
                Return (0)
            Else
                Return (-2)
            End If
        End If
        Dim UB_Column As Integer = 0
        Dim UB_Row As Integer = 0
        'SELECT * FROM 資料表
        Dim TmpSQL As String = "SELECT * FROM " & TmpTable
        SQLCommand.CommandText = TmpSQL
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

        UB_Column = SQLReader.FieldCount
        UB_Row = TmpSum
        ' The first dimension runs from 0 to TmpSum, giving one more row than the count so that
        ' row 0 can hold the names. For example, 3 rows and 2 columns give a 4x2 array.
        ReDim TmpData(UB_Row, UB_Column - 1)
        ReDim NowGetDataRecColumnName(UB_Column - 1)

        Dim TmpRow As Integer = 0
        Dim TmpColumn As Integer = 0
        While SQLReader.Read
            ' The row index is increased before the write, so the first data row lands at index 1.
            ' This relies on the select returning no more rows than GetRowSum counted.
            TmpRow += 1
            For TmpColumn = 0 To UB_Column - 1
                ' DBNull.ToString gives "", so null fields are stored as empty strings.
                TmpData(TmpRow, TmpColumn) = SQLReader(TmpColumn).ToString & ""
            Next
        End While

        For TmpColumn = 0 To UB_Column - 1
            ' The names are read after the loop, while the reader is still open.
            ' NowGetDataRecColumnName gets the upper-case forms that GetDataValue and ColumnIndex
            ' search.
            TmpData(0, TmpColumn) = SQLReader.GetName(TmpColumn).ToString & ""
            NowGetDataRecColumnName(TmpColumn) = TmpData(0, TmpColumn).ToUpper
        Next
        ' The cache and the caller share the same array object, so any later change the caller
        ' makes to TmpData is also seen by GetDataValue.
        NowGetDataRec = TmpData
        SQLReader.Close()
        Return (TmpSum)
    End Function

    ''' <summary>
    ''' 取得欄位資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpData">- 欄位名稱，其中第0個索引為欄位中文名稱，第1個索引為資料，而欄位數量請由欄位名稱控制，本程式碼將依照欄位名稱欄位陣列數量來判斷欄位數量</param>
    ''' <param name="TmpSort">- 排序欄位</param>
    ''' <returns>回傳整數資料-資料筆數；-1-連接資料庫錯誤；-2-SQL指令錯誤</returns>
    Public Function GetData(ByVal TmpTable As String, ByRef TmpData(,) As String, ByVal TmpSort As String) As Long
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得資料多筆資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If
        Dim TmpSum As Long = GetRowSum(TmpTable)
        If TmpSum < 1 Then
            If TmpSum = 0 Then
                Return (0)
            Else
                Return (-2)
            End If
        End If
        Dim UB_Column As Integer = 0
        Dim UB_Row As Integer = 0
        'SELECT * FROM 資料表
        Dim TmpSQL As String = "SELECT * FROM " & TmpTable
        If TmpSort.Trim <> "" Then
            ' The backquotes make the sort text a single identifier, so only one bare column name
            ' works. A text such as "Name DESC" would be read as one column name.
            TmpSQL &= " Order By `" & TmpSort & "`"
        End If
        SQLCommand.CommandText = TmpSQL
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

        UB_Column = SQLReader.FieldCount
        UB_Row = TmpSum
        ReDim TmpData(UB_Row, UB_Column - 1)
        ReDim NowGetDataRecColumnName(UB_Column - 1)

        Dim TmpRow As Integer = 0
        Dim TmpColumn As Integer = 0

        While SQLReader.Read
            ' This lets the form process messages during a long read, so other event handlers can
            ' run before the loop ends.
            Application.DoEvents()
            TmpRow += 1
            For TmpColumn = 0 To UB_Column - 1
                TmpData(TmpRow, TmpColumn) = SQLReader(TmpColumn).ToString & ""
            Next
        End While

        For TmpColumn = 0 To UB_Column - 1
            TmpData(0, TmpColumn) = SQLReader.GetName(TmpColumn).ToString & ""
            NowGetDataRecColumnName(TmpColumn) = TmpData(0, TmpColumn).ToUpper
        Next
        NowGetDataRec = TmpData
        SQLReader.Close()
        Return (TmpSum)
    End Function

    ''' <summary>
    ''' 取得欄位資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpData">- 欄位名稱，其中第0個索引為欄位中文名稱，第1個索引為資料，而欄位數量請由欄位名稱控制，本程式碼將依照欄位名稱欄位陣列數量來判斷欄位數量</param>
    ''' <param name="TmpSort">- 排序欄位</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <returns>回傳整數資料-資料筆數；-1-連接資料庫錯誤；-2-SQL指令錯誤</returns>
    Public Function GetData(ByVal TmpTable As String, ByRef TmpData(,) As String, ByVal TmpSort As String, ByVal TmpConditions As String) As Long
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得資料多筆資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If
        ' The conditions go to both the count and the select, so the array size matches the
        ' filtered row count.
        Dim TmpSum As Long = GetRowSum(TmpTable, TmpConditions)
        If TmpSum < 1 Then
            If TmpSum = 0 Then
                Return (0)
            Else
                Return (-2)
            End If
        End If
        Dim UB_Column As Integer = 0
        Dim UB_Row As Integer = 0
        'SELECT * FROM 資料表
        Dim TmpSQL As String = "SELECT * FROM " & TmpTable
        'SELECT 欄位名稱List FROM 資料表 WHERE 條件
        If TmpConditions.Trim <> "" Then TmpSQL &= " Where " & TmpConditions
        If TmpSort.Trim <> "" Then TmpSQL &= " Order By `" & TmpSort & "`"
        SQLCommand.CommandText = TmpSQL
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

        UB_Column = SQLReader.FieldCount
        UB_Row = TmpSum
        ReDim TmpData(UB_Row, UB_Column - 1)
        ReDim NowGetDataRecColumnName(UB_Column - 1)

        Dim TmpRow As Integer = 0
        Dim TmpColumn As Integer = 0
        While SQLReader.Read
            Application.DoEvents()
            TmpRow += 1
            For TmpColumn = 0 To UB_Column - 1
                ' Both branches store the same text as the other overloads, so an empty field is
                ' stored as "".
                If String.Concat(SQLReader(TmpColumn).ToString, "") <> "" Then
                    TmpData(TmpRow, TmpColumn) = String.Concat(SQLReader(TmpColumn).ToString, "")
                Else
                    TmpData(TmpRow, TmpColumn) = ""
                End If
            Next
        End While

        For TmpColumn = 0 To UB_Column - 1
            TmpData(0, TmpColumn) = SQLReader.GetName(TmpColumn).ToString & ""
            NowGetDataRecColumnName(TmpColumn) = TmpData(0, TmpColumn).ToUpper
        Next
        NowGetDataRec = TmpData
        SQLReader.Close()
        Return (TmpSum)
    End Function

    ''' <summary>
    ''' 取得欄位資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpData">- 欄位名稱，其中第0個索引為欄位中文名稱，第1個索引為資料，而欄位數量請由欄位名稱控制，本程式碼將依照欄位名稱欄位陣列數量來判斷欄位數量</param>
    ''' <param name="TmpSort">- 排序欄位</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <param name="TmpColumn">- 欄位名稱或「*」</param>
    ''' <returns>回傳整數資料-資料筆數；-1-連接資料庫錯誤；-2-SQL指令錯誤</returns>
    Public Function GetData(ByVal TmpTable As String, ByRef TmpData(,) As String, ByVal TmpSort As String, ByVal TmpConditions As String, ByVal TmpColumn As String) As Long
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "取得資料多筆資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If
        Dim TmpSum As Long = GetRowSum(TmpTable, TmpConditions)
        If TmpSum < 1 Then
            If TmpSum = 0 Then
                Return (0)
            Else
                Return (-2)
            End If
        End If
        Dim UB_Column As Integer = 0
        Dim UB_Row As Integer = 0
        'SELECT * FROM 資料表
        Dim TmpSQL As String = ""
        ' An empty column list falls back to "*". The count ignores the column list, because it
        ' counts rows, not columns.
        If TmpColumn <> "" Then
            TmpSQL = "SELECT " & TmpColumn & " FROM " & TmpTable
        Else
            TmpSQL = "SELECT * FROM " & TmpTable
        End If
        'SELECT 欄位名稱List FROM 資料表 WHERE 條件
        If TmpConditions.Trim <> "" Then TmpSQL &= " Where " & TmpConditions
        If TmpSort.Trim <> "" Then TmpSQL &= " Order By `" & TmpSort & "`"
        SQLCommand.CommandText = TmpSQL
        SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

        UB_Column = SQLReader.FieldCount
        UB_Row = TmpSum
        ReDim TmpData(UB_Row, UB_Column - 1)
        ReDim NowGetDataRecColumnName(UB_Column - 1)

        Dim TmpRow As Integer = 0
        ' The loop variable has its own name because TmpColumn is already taken by the column-list
        ' parameter.
        Dim TmpColumn_ As Integer = 0
        While SQLReader.Read
            Application.DoEvents()
            TmpRow += 1
            For TmpColumn_ = 0 To UB_Column - 1
                TmpData(TmpRow, TmpColumn_) = SQLReader(TmpColumn_).ToString & ""
            Next
        End While

        For TmpColumn_ = 0 To UB_Column - 1
            TmpData(0, TmpColumn_) = SQLReader.GetName(TmpColumn_).ToString & ""
            NowGetDataRecColumnName(TmpColumn_) = TmpData(0, TmpColumn_).ToUpper
        Next
        NowGetDataRec = TmpData
        SQLReader.Close()
        Return (TmpSum)
    End Function

    ''' <summary>
    ''' 新增資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpData">- 欄位名稱及資料，其中第0個索引為欄位名稱，第1個索引為資料，第2個索引為屬性：0-字串，1-數值</param>
    ''' <returns>回傳資料布林表資料-成功；否則-失敗</returns>
    Public Function InsertRow(ByVal TmpTable As String, ByVal TmpData(,) As String) As Boolean
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "新增一筆資料", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If
        ' Row 0 is skipped, which matches the layout where row 0 is a header. With only row 0
        ' present, there is nothing to insert and the result is True.
        Dim UB As Integer = UBound(TmpData, 1)
        If UB < 1 Then
            Return (True)
        End If
        ' The count taken before the insert is compared with the count after it, and that
        ' comparison decides the result.
        Dim TmpOldDataSum As Long = GetRowSum(TmpTable)

        Dim TmpSQL As String = ""
        Dim TmpColumn As String = ""
        Dim TmpData_ As String = ""

        ' Parameters left over from an earlier call would shift the positional placeholders, so
        ' they are cleared first.
        SQLCommand.Parameters.Clear()
        For i = 1 To UB
            ' Rows with an empty name or value are left out, so this method cannot write an empty
            ' string into a field.
            If TmpData(i, 0) <> "" AndAlso TmpData(i, 1) <> "" Then
                If TmpColumn <> "" Then
                    TmpColumn &= ","
                    TmpData_ &= ","
                End If
                TmpColumn &= "`" & TmpData(i, 0) & "`"
                If TmpData(i, 2) = "1" Then
                    Dim TmpNumber As Double
                    ' A numeric entry that does not parse stops the whole insert, with no message
                    ' shown.
                    If Not TryParseNumber(TmpData(i, 1), TmpNumber) Then
                        SQLCommand.Parameters.Clear()
                        Return (False)
                    End If
                    TmpData_ &= "?"
                    ' OLE DB matches "?" placeholders by position, not by name. The column, the
                    ' "?" and the parameter are appended in the same pass, which keeps them
                    ' aligned.
                    SQLCommand.Parameters.AddWithValue("@P" & i, TmpNumber)
                Else
                    TmpData_ &= "?"
                    SQLCommand.Parameters.AddWithValue("@P" & i, TmpData(i, 1))
                End If
            End If
        Next
        ' If every row was skipped, no SQL runs and the result is True.
        If TmpColumn = "" Or TmpData_ = "" Then
            Return (True)
        End If
        'INSERT INTO table_name (column1,column2,column3,...) VALUES (value1,value2,value3,...);
        TmpSQL = String.Format("Insert into " & TmpTable & " ({0}) VALUES ({1})", TmpColumn, TmpData_)
        Try
            SQLCommand.CommandText = TmpSQL
            ' The insert runs through ExecuteReader, and the reader is closed at once so the next
            ' GetRowSum can use the connection.
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()
            SQLCommand.Parameters.Clear()
            ' An unchanged row count is reported as failure even when no exception occurred.
            If TmpOldDataSum = GetRowSum(TmpTable) Then
                Return (False)
            Else
                Return (True)
            End If
        Catch tmpEE As Exception
            SQLCommand.Parameters.Clear()
            ' Insert errors are returned as False silently, unlike UpdateRow, which shows the SQL
            ' and the message.
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' 更新資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpData">- 欄位名稱及資料，其中第0個索引為欄位名稱，第1個索引為資料，第2個索引為屬性：0-字串，1-數值</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <returns>回傳資料布林表資料-成功；否則-失敗</returns>
    Public Function UpdateRow(ByVal TmpTable As String, ByVal TmpData(,) As String, ByVal TmpConditions As String) As Boolean
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If
        Dim UB As Integer = UBound(TmpData, 1)
        Dim TmpData_ As Array = TmpData
        If UB < 1 Then
            Return (True)
        End If
        ' At least one row must match before the update runs. A count error (-2) also blocks it.
        Dim TmpDataSum As Long = GetRowSum(TmpTable, TmpConditions)
        If TmpDataSum <= 0 Then
            MessageBox.Show("資料表中並無該資料可更新。", "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If

        Dim TmpSQL As String = ""
        Dim TmpSQL_ As String = ""

        SQLCommand.Parameters.Clear()
        ' Row 0 is skipped, as in InsertRow, and the placeholders are added in the same order as
        ' their parameters.
        For i = 1 To UB
            If TmpData(i, 0) <> "" AndAlso TmpData(i, 1) <> "" Then
                If TmpSQL_ <> "" Then TmpSQL_ &= ","
                TmpSQL_ &= "`" & TmpData(i, 0) & "`"
                If TmpData(i, 2) = "1" Then
                    ' The outer test already rejects "", so only blank values such as " " reach
                    ' here and become "0". The change is written into the caller's array elements.
                    If TmpData(i, 1).Trim = "" Then TmpData(i, 1) = 0
                    Dim TmpNumber As Double
                    ' Parsing uses the invariant culture, so "1.5" is accepted and "1,5" rejects
                    ' the whole update.
                    If Not TryParseNumber(TmpData(i, 1), TmpNumber) Then
                        SQLCommand.Parameters.Clear()
                        MessageBox.Show(TmpData(i, 0) & vbCrLf & TmpData(i, 1), "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return (False)
                    End If
                    TmpSQL_ &= " = ?"
                    SQLCommand.Parameters.AddWithValue("@P" & i, TmpNumber)
                Else
                    TmpSQL_ &= " = ?"
                    SQLCommand.Parameters.AddWithValue("@P" & i, TmpData(i, 1))
                End If
            End If
        Next
        If TmpSQL_ = "" Then
            Return (True)
        End If
        'UPDATE Person SET FirstName = 'Fred' WHERE LastName = 'Flintstone'
        TmpSQL = "update " & TmpTable & " set " & TmpSQL_
        ' An empty condition is not added, so the update then applies to every row of the table.
        If TmpConditions <> "" Then TmpSQL &= " where " & TmpConditions
        Try
            SQLCommand.CommandText = TmpSQL
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)

            SQLReader.Close()
            SQLCommand.Parameters.Clear()
            ' Success is not checked against a row count, unlike InsertRow and DeleteRow.
            Return (True)
        Catch tmpEE As Exception
            SQLCommand.Parameters.Clear()
            MessageBox.Show(TmpSQL & vbCrLf & tmpEE.Message, "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' 刪除資料
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpConditions">- 條件，亦即SQL-WHERE條件指令；所集中的欄位須為索引。</param>
    ''' <returns>回傳資料布林表資料-成功；否則-失敗</returns>
    Public Function DeleteRow(ByVal TmpTable As String, ByVal TmpConditions As String) As Boolean
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "刪除資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If
        ' An empty condition is refused, so this method never deletes a whole table. That job
        ' belongs to Clear.
        If TmpConditions.Trim = "" Then
            '如果沒有條件則不刪除，Access會因為無輸入條件而跳警語，故一定要有條件
            MessageBox.Show("未輸入刪除之條件，無法刪除。", "刪除資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If
        Dim TmpSQL As String = "delete from " & TmpTable & " where " & TmpConditions
        Try
            Dim TmpDataSum As Long = GetRowSum(TmpTable, TmpConditions)
            ' When no row matches, no branch returns a value, so the function gives the Boolean
            ' default of False.
            If TmpDataSum > 0 Then
                SQLCommand.CommandText = TmpSQL
                SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
                SQLReader.Close()
                ' Counting again with the same condition confirms the delete. Any matching row
                ' left over means failure.
                TmpDataSum = GetRowSum(TmpTable, TmpConditions)
                If TmpDataSum > 0 Then
                    Return (False)
                Else
                    Return (True)
                End If
            End If
        Catch tmpEE As Exception
            MessageBox.Show(TmpSQL & vbCrLf & tmpEE.Message, "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' 清空資料表
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <param name="TmpAutoIdName">- 自動ID名稱</param>
    ''' <returns>回傳資料布林表資料-成功；否則-失敗</returns>
    Public Function Clear(ByVal TmpTable As String, ByVal TmpAutoIdName As String) As Boolean
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "清空資料表時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If
        ' There is no condition here, so every row is removed.
        Dim TmpSQL As String = "delete from " & TmpTable
        Try
            SQLCommand.CommandText = TmpSQL
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()

            Dim TmpDataSum As Long = GetRowSum(TmpTable)
            ' The counter is reset only after the table is confirmed empty. Otherwise the method
            ' returns False and leaves the counter as it was.
            If TmpDataSum > 0 Then
                Return (False)
            End If

            'ALTER TABLE Persons  ALTER COLUMN Id COUNTER (2,2)
            TmpSQL = "ALTER TABLE " & TmpTable & " ALTER COLUMN `" & TmpAutoIdName & "` COUNTER (1,1)"
            SQLCommand.CommandText = TmpSQL
            SQLReader = SQLCommand.ExecuteReader(CommandBehavior.Default)
            SQLReader.Close()
            Return (True)
        Catch tmpEE As Exception
            MessageBox.Show(TmpSQL & vbCrLf & tmpEE.Message, "更新資料時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End Try
    End Function

    Private Shared Function TryParseNumber(ByVal TmpText As String, ByRef TmpValue As Double) As Boolean
        ' The text is trimmed and parsed with the invariant culture. NumberStyles.Float allows a
        ' sign, a decimal point and an exponent but no thousands separator. For example, " 1e3 "
        ' gives 1000, while "1,000" fails.
        Return Double.TryParse(TmpText.Trim, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, TmpValue)
    End Function

    ''' <summary>
    ''' 刪除資料表
    ''' </summary>
    ''' <param name="TmpTable">- 資料表名稱</param>
    ''' <returns>回傳資料布林表資料-成功；否則-失敗</returns>
    Public Function Drop(ByVal TmpTable As String) As Boolean
        If IsSqlOpen = False Then
            MessageBox.Show("資料庫未連結。", "刪除資料表時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End If
        'Drop Table table_name
        Dim TmpSQL As String = "Drop Table " & TmpTable
        Try
            SQLCommand.CommandText = TmpSQL
            ' Unlike the other methods, this one uses ExecuteNonQuery and does no row check. Any
            ' error shows the SQL text and returns False.
            SQLCommand.ExecuteNonQuery()
            Return (True)
        Catch tmpEE As Exception
            MessageBox.Show(TmpSQL & vbCrLf & tmpEE.Message, "刪除資料表時錯誤", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End Try
    End Function

End Class
