' Stand-in for the Excel side of the Jet / ACE OLE DB provider (part of the OLE DB stand-in in
' OleDb.vb). The NuGet package ExcelDataReader reads the .xls or .xlsx workbook; each sheet becomes a
' table of the in-memory SQLite database under Jet's names: the sheet name and "$" ("Sheet1$"),
' columns F1, F2, ... (with HDR=YES the first row names the columns). Compiled only into the
' projects that read Excel.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Partial Friend Class OleDbConnection

        Private Sub LoadExcel(ByVal Source As String, ByVal HasHeader As Boolean)
            Using Stream As IO.FileStream = IO.File.Open(Source, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Using Reader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(Stream)
                    Do
                        Dim Names As New List(Of String)
                        Dim IsFirst As Boolean = True
                        While Reader.Read
                            If IsFirst Then
                                For I As Integer = 0 To Reader.FieldCount - 1
                                    Dim Name As String = "F" & (I + 1).ToString
                                    If HasHeader AndAlso Reader.GetValue(I) IsNot Nothing Then Name = Reader.GetValue(I).ToString
                                    Names.Add("""" & Name.Replace("""", """""") & """")
                                Next
                                Using Cmd As New SqliteCommand("CREATE TABLE """ & Reader.Name.Replace("""", """""") & "$"" (" & String.Join(", ", Names) & ")", Sqlite)
                                    Cmd.ExecuteNonQuery()
                                End Using
                                IsFirst = False
                                If HasHeader Then Continue While
                            End If
                            Using Cmd As New SqliteCommand("INSERT INTO """ & Reader.Name.Replace("""", """""") & "$"" VALUES (" & String.Join(", ", Enumerable.Repeat("?", Names.Count)) & ")", Sqlite)
                                For I As Integer = 0 To Names.Count - 1
                                    Cmd.Parameters.Add(New SqliteParameter With {.Value = If(Reader.GetValue(I), DBNull.Value)})
                                Next
                                Cmd.ExecuteNonQuery()
                            End Using
                        End While
                    Loop While Reader.NextResult
                End Using
            End Using
        End Sub

    End Class

End Namespace
