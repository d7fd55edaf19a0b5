' Stand-in for the Jet / ACE OLE DB provider, which Mono's System.Data.OleDb does not implement
' (it throws NotImplementedException even in New OleDbConnection()). Compiled as source into each
' project that uses OleDb; its Friend types take precedence over System.Data's. It holds only the
' members the code calls and hands the work on: an .mdb/.ubt data source is a SQLite database file
' opened with Mono.Data.Sqlite, and an Excel data source is read with ExcelDataReader into an
' in-memory SQLite database with Jet's names (sheet table "Sheet1$", columns F1, F2, ...).
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Partial Friend Class OleDbConnection
        Implements IDisposable

        ''' <summary>
        ''' Fills the in-memory database from an Excel workbook; written in OleDbExcel.vb, which only
        ''' the projects that read Excel compile.
        ''' </summary>
        Partial Private Sub LoadExcel(ByVal Source As String, ByVal HasHeader As Boolean)
        End Sub

        Friend Sqlite As SqliteConnection
        Private _ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        ''' <summary>
        ''' Reads "Name = value" pairs of an OLE DB connection string; a value may be quoted with '.
        ''' </summary>
        Private Function GetValue(ByVal Name As String) As String
            Dim M As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(_ConnectionString, "(?:^|;)\s*" & Name & "\s*=\s*('[^']*'|[^;]*)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not M.Success Then Return ""
            Return M.Groups(1).Value.Trim.Trim("'"c).Trim
        End Function

        Public Sub Open()
            Dim Source As String = GetValue("Data Source")
            Dim Extended As String = GetValue("Extended Properties")
            If Not IO.File.Exists(Source) Then
                Throw New OleDbException("Could not find file '" & Source & "'.")
            End If
            If Extended.ToUpper.Contains("EXCEL") Then
                Sqlite = New SqliteConnection("Data Source=:memory:")
                Sqlite.Open()
                LoadExcel(Source, Not Extended.ToUpper.Replace(" ", "").Contains("HDR=NO"))
            Else
                Sqlite = New SqliteConnection("Data Source=" & Source & ";Version=3")
                Sqlite.Open()
            End If
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then
                Sqlite.Close()
                Sqlite = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' Tables: TABLE_NAME is column 2. Columns: TABLE_NAME column 2, COLUMN_NAME column 3.
        ''' Restriction 2 selects one table.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal Schema As Guid, ByVal Restrictions As Object()) As DataTable
            Dim Table As New DataTable
            For Each Name As String In New String() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "TABLE_TYPE"}
                Table.Columns.Add(Name)
            Next
            Dim Only As String = ""
            If Restrictions IsNot Nothing AndAlso Restrictions.Length > 2 AndAlso Restrictions(2) IsNot Nothing Then Only = Restrictions(2).ToString
            Dim TableNames As New List(Of String)
            Using Cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' ORDER BY name", Sqlite)
                Using Reader As SqliteDataReader = Cmd.ExecuteReader
                    While Reader.Read
                        If Only = "" OrElse String.Compare(Only, Reader.GetString(0), True) = 0 Then TableNames.Add(Reader.GetString(0))
                    End While
                End Using
            End Using
            For Each TableName As String In TableNames
                If Schema = OleDbSchemaGuid.Columns Then
                    Using Cmd As New SqliteCommand("PRAGMA table_info(""" & TableName.Replace("""", """""") & """)", Sqlite)
                        Using Reader As SqliteDataReader = Cmd.ExecuteReader
                            While Reader.Read
                                Table.Rows.Add(Nothing, Nothing, TableName, Reader("name").ToString, Nothing)
                            End While
                        End Using
                    End Using
                Else
                    Table.Rows.Add(Nothing, Nothing, TableName, Nothing, "TABLE")
                End If
            Next
            Return Table
        End Function
    End Class

    Friend Class OleDbException
        Inherits Exception
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Friend Class OleDbParameterCollection
        Friend Values As New List(Of Object)

        Public Sub Clear()
            Values.Clear()
        End Sub

        ''' <summary>
        ''' OLE DB binds "?" placeholders by position; the name is not used.
        ''' </summary>
        Public Function AddWithValue(ByVal Name As String, ByVal Value As Object) As Object
            Values.Add(Value)
            Return Value
        End Function
    End Class

    Friend Class OleDbCommand
        Implements IDisposable

        Public CommandText As String = ""
        Public Connection As OleDbConnection
        Public ReadOnly Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        ''' <summary>
        ''' Jet's "ALTER TABLE t ALTER COLUMN id COUNTER (1,1)" starts the table's autonumber again;
        ''' other SQL runs as it is.
        ''' </summary>
        Private Function MakeCommand() As SqliteCommand
            Dim Sql As String = CommandText
            Dim Counter As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Sql, "^\s*ALTER\s+TABLE\s+[`\[""]?([^`\]""\s]+)[`\]""]?\s+ALTER\s+COLUMN\s+\S+\s+COUNTER\s*\(\s*1\s*,\s*1\s*\)\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim Cmd As New SqliteCommand("", Connection.Sqlite)
            If Counter.Success Then
                Cmd.CommandText = "DELETE FROM sqlite_sequence WHERE name = ?"
                Cmd.Parameters.Add(New SqliteParameter With {.Value = Counter.Groups(1).Value})
            Else
                Cmd.CommandText = Sql
                For Each Value As Object In Parameters.Values
                    Cmd.Parameters.Add(New SqliteParameter With {.Value = Value})
                Next
            End If
            Return Cmd
        End Function

        Public Function ExecuteReader(Optional ByVal Behavior As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            Return New OleDbDataReader(MakeCommand.ExecuteReader(Behavior))
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using Cmd As SqliteCommand = MakeCommand()
                Return Cmd.ExecuteNonQuery
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class OleDbDataReader
        Implements IDisposable

        Private Reader As SqliteDataReader

        Friend Sub New(ByVal Reader As SqliteDataReader)
            Me.Reader = Reader
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read
        End Function

        Public Sub Close()
            Reader.Close()
        End Sub

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return Reader.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return Reader.GetName(i)
        End Function

        Public Function GetFieldType(ByVal i As Integer) As Type
            Return Reader.GetFieldType(i)
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return Reader.GetValue(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Return Reader.GetValue(Reader.GetOrdinal(Name))
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
