' Keeps a list of song numbers paired with the dates they were added, and loads it from or saves
' it to a text file of number=date lines. Number and AddDate are parallel arrays holding Count
' entries at shared positions. Add updates an existing number or appends a new one,
' LoadNewSongData replaces the list from the file, and SaveNewSongDate sorts the two arrays
' together before writing them back. Both file methods use Path unless given a location, and
' setting Path to an existing folder points it at NEWSONGS.TXT inside that folder.
Imports System
Imports System.IO
Imports System.Text
Public Class ClassNewSong
    ''' <summary>
    ''' Number(i) and AddDate(i) describe one entry; every method here resizes both arrays together,
    ''' keeping their lengths equal to Count.
    ''' </summary>
    Public Number() As String = {}
    Public AddDate() As String = {}
    Public Count As Integer = 0
    Private _Path As String = ""
    ''' <summary>
    ''' The setter trims the value and, when it names an existing folder, replaces it with that
    ''' folder joined to NEWSONGS.TXT by App.AddPath; any other value is kept as a file path.
    ''' </summary>
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value.Trim
            If Directory.Exists(_Path) = True Then
                _Path = App.AddPath(_Path) & "NEWSONGS.TXT"
            End If
        End Set
    End Property

    Public Sub New(Optional ByVal TmpPath As String = "")
        Path = TmpPath.Trim
    End Sub
    Public Sub Add(ByVal TmpNumber As String, ByVal TmpDate As String)
        TmpNumber = TmpNumber.Trim : TmpDate = TmpDate.Trim
        ' Dates are numeric yyMM stamps, as the library's date column holds them. A number already in
        ' the list has its date replaced rather than being added twice.
        If TmpNumber <> "" AndAlso TmpDate <> "" AndAlso IsNumeric(TmpDate) Then
            Dim TmpIndex As Integer = -1
            ' The Count check skips the search while the list is empty.
            If Count > 0 Then TmpIndex = Array.IndexOf(Number, TmpNumber)
            If TmpIndex > -1 Then
                AddDate(TmpIndex) = TmpDate
            Else
                ' Grows both arrays by one slot for each new number.
                ReDim Preserve Number(Count), AddDate(Count)
                Number(Count) = TmpNumber
                AddDate(Count) = TmpDate
                Count += 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the file with Encoding.Default as CRLF-separated number=date lines. Lines without
    ''' exactly one "=", or with either side blank, are skipped, and duplicate numbers stay as
    ''' separate entries, unlike in Add. A missing or blank file leaves the current list untouched.
    ''' </summary>
    Public Sub LoadNewSongData(Optional ByVal TmpPath As String = "")
        If TmpPath = "" Then
            TmpPath = Path.Trim
        Else
            Path = TmpPath
        End If
        If Directory.Exists(_Path) = True Then TmpPath = App.AddPath(TmpPath) & "NEWSONGS.TXT"
        If File.Exists(TmpPath) = True Then
            Dim TmpFile As New StreamReader(TmpPath, Encoding.Default)
            Dim TmpStr As String = TmpFile.ReadToEnd.Trim
            TmpFile.Close()
            If TmpStr <> "" Then
                Dim TmpArray1() As String = Split(TmpStr, vbCrLf), TmpArray2() As String = {}
                Dim TmpCount As Integer = 0, I As Integer = 0
                ' Both arrays are first sized for every line and then cut back to the valid ones,
                ' so 5 lines with 3 valid give Count 3.
                ReDim Number(TmpArray1.Length - 1), AddDate(TmpArray1.Length - 1)

                For I = 0 To TmpArray1.Length - 1
                    TmpArray2 = TmpArray1(I).Split("=")
                    If TmpArray2.Length = 2 Then
                        TmpArray2(0) = TmpArray2(0).Trim : TmpArray2(1) = TmpArray2(1).Trim
                        If TmpArray2(0) <> "" AndAlso TmpArray2(1) <> "" Then
                            Number(TmpCount) = TmpArray2(0) : AddDate(TmpCount) = TmpArray2(1)
                            TmpCount += 1
                        End If
                    End If
                Next

                If TmpCount > 0 Then
                    ReDim Preserve Number(TmpCount - 1), AddDate(TmpCount - 1)
                    Count = TmpCount
                Else
                    ' A file with no valid lines clears the list.
                    ReDim Number(-1), AddDate(-1)
                    Count = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes every entry as number=date plus CRLF, overwriting the file with Encoding.Default so
    ''' that LoadNewSongData reads it back the same way. With Count 0, nothing is written and any
    ''' existing file stays as it was.
    ''' </summary>
    Public Sub SaveNewSongDate(Optional ByVal TmpPath As String = "")
        If TmpPath = "" Then
            TmpPath = Path.Trim
        Else
            Path = TmpPath
        End If
        If Directory.Exists(_Path) = True Then TmpPath = App.AddPath(TmpPath) & "NEWSONGS.TXT"

        Try

            If Count > 0 Then
                Dim TmpBuilder As New StringBuilder(""), TmpMaxIndex As Integer = Count - 1, I As Integer = 0
                ' AddDate is sorted as the keys with Number carried along, so pairs stay intact;
                ' the in-memory arrays keep this new order after the save.
                Array.Sort(AddDate, Number, New ClassMySortReverserStr)
                For I = 0 To TmpMaxIndex
                    TmpBuilder.Append(Number(I) & "=" & AddDate(I) & vbCrLf)
                Next
                Dim TmpFile As New StreamWriter(TmpPath, False, Encoding.Default)
                TmpFile.Write(TmpBuilder.ToString)
                TmpFile.Close()
            End If
        Catch ex As Exception
           ' Errors while writing are shown in a message box and not passed on to the caller.
           MessageBox.Show(ex.Message, "Save NewSong Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
