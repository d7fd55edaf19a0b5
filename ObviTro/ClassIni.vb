Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.ApplicationServices

Public Class ClassIni
    Private _IniFile As String = ""
    Property IniFile() As String
        Get
            Return _IniFile
        End Get
        Set(ByVal value As String)
            ' An empty path is ignored. An existing file is loaded, replacing all entries. A
            ' missing one is created empty in UTF-16, and the entries already in memory are kept.
            ' If creation throws, the error is dropped and the previous path stays.
            value = value.Trim
            If value <> "" Then
                If System.IO.File.Exists(value) Then
                    _IniFile = value
                    Call LoadFile()
                Else
                    Try
                        Dim Str As New StreamWriter(value, False, System.Text.Encoding.Unicode)
                        Str.Close()
                        _IniFile = value
                    Catch ex As Exception

                    End Try
                End If
            End If
        End Set
    End Property

#Region "二个数组，没有用 字典，是因为要求一行必须一个参数。需要按头尾，而不是按照特定的顺序。不好按循环体来控制。"
    Private Name(0) As String
    Private Val(0) As String
#End Region

    ''' <summary>
    ''' Name and Val are parallel arrays: entry i is Name(i) with Val(i), and both start with one
    ''' empty slot.
    ''' </summary>
    Sub New()
        Name(0) = ""
        Val(0) = ""
    End Sub

    Sub New(ByVal TmpFileName As String)
        Name(0) = ""
        Val(0) = ""
        TmpFileName = TmpFileName.Trim
        IniFile = TmpFileName
    End Sub

    Default Property Column(ByVal TmpName As String) As String
        Get
            ' Names are stored upper-case, so lookups ignore case. Stored text keeps line breaks
            ' and tabs as the two-character sequences \n and \t, which are turned back here: a
            ' stored a\nb returns a, a CRLF and b. Unknown names give an empty string.
            If TmpName <> "" Then
                TmpName = TmpName.ToUpper
                Dim i As Integer = Array.IndexOf(Name, TmpName)
                Dim Result As String = ""
                If i >= 0 Then Result = Val(i).Replace("\n", Chr(13) + Chr(10)).Replace("\t", Chr(9))
                Return Result.Trim
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If TmpName <> "" Then
                TmpName = TmpName.ToUpper
                ' An existing name has its value overwritten; a new name is appended by growing
                ' both arrays by one.
                Dim i As Integer = Array.IndexOf(Name, TmpName)
                Dim Result As String = TmpName
                If i >= 0 Then
                    Val(i) = value.Trim.Replace(Chr(13) + Chr(10), "\n").Replace(Chr(9), "\t")
                Else
                    i = Name.Length
                    ReDim Preserve Name(i)
                    ReDim Preserve Val(i)
                    Name(i) = TmpName
                    Val(i) = value.Replace(Chr(13) + Chr(10), "\n").Replace(Chr(9), "\t")
                End If
            End If
        End Set
    End Property

    Public Sub SaveFile()
        If IniFile <> "" Then
            Dim TmpStr As String = ""
            Dim MaxUBound As Integer = Name.Length - 1
            For i As Integer = 0 To MaxUBound
                ' Entries with an empty name, or a name starting with a slash, are written as the
                ' bare name, so comment lines read by LoadFile go back out as they came. Others
                ' become NAME = value. The text is trimmed, so blank lines at the start and end
                ' are not written.
                If Name(i) <> "" AndAlso Name(i).Substring(0, 1) <> "/" Then
                    TmpStr = TmpStr & Name(i) & " = " & Val(i) & vbCrLf
                Else
                    TmpStr = TmpStr & Name(i) & vbCrLf
                End If
            Next
            If TmpStr <> "" Then
                Dim Str As New StreamWriter(IniFile, False, System.Text.Encoding.Unicode)
                Str.Write(TmpStr.Trim)
                Str.Close()
            End If
        End If
    End Sub

    Private Sub LoadFile()
        ReDim Name(0)
        ReDim Val(0)
        Name(0) = ""
        Val(0) = ""
        If IniFile <> "" Then
            If System.IO.File.Exists(IniFile) Then
                ' The reader honours a byte order mark and falls back to UTF-16 without one. Lines
                ' are split only on CRLF.
                Dim Str As New StreamReader(IniFile, Encoding.Unicode, True)
                Dim TmpStr As String = Str.ReadToEnd().Trim()
                Str.Close()
                If TmpStr <> "" Then
                    Dim Tmp() As String
                    Tmp = Split(TmpStr, vbCrLf)
                    Dim MaxUBound As Integer = UBound(Tmp)
                    Dim k As Integer = 0
                    ReDim Preserve Name(MaxUBound)
                    ReDim Preserve Val(MaxUBound)
                    For i As Integer = 0 To MaxUBound
                        Dim TmpName As String = ""
                        Dim TmpVal As String = ""
                        Tmp(i) = Tmp(i).Trim
                        If Tmp(i) <> "" Then
                            ' A line starting with a slash is kept whole as a comment entry with
                            ' an empty value. Otherwise the text before the first equals sign is
                            ' the name, upper-cased and trimmed, and the rest is the value, so
                            ' Width = 10 gives WIDTH and 10. A line with no equals sign is a name
                            ' with an empty value, and one starting with an equals sign is
                            ' dropped.
                            If Tmp(i).Substring(0, 1) <> "/" Then
                                Dim p As Integer = Tmp(i).IndexOf("=")
                                If p = -1 OrElse p > 0 Then
                                    If p = -1 Then
                                        TmpName = Tmp(i)
                                    Else
                                        TmpName = Tmp(i).Substring(0, p)
                                        If p < Tmp(i).Length - 1 Then
                                            TmpVal = Tmp(i).Substring(p + 1)
                                        End If
                                    End If
                                    Name(k) = TmpName.ToUpper.Trim
                                    Val(k) = TmpVal.Trim
                                    k += 1
                                End If
                            Else
                                Name(k) = Tmp(i).Trim
                                Val(k) = ""
                                k += 1
                            End If
                        End If
                    Next

                    ' Both arrays were sized for every line and are cut back to the k entries
                    ' actually kept.
                    If k > 0 Then
                        Dim MaxUBound2 As Integer = k - 1
                        ReDim Preserve Name(MaxUBound2)
                        ReDim Preserve Val(MaxUBound2)
                    End If
                End If
            End If
        End If
    End Sub
End Class
