''' <summary>
''' Builds the text forms of a song record from trimmed field strings: a fixed-width song-list line,
''' one or more append lines, and a relative path. It also reports characters missing from an
''' allowed-character set, which is read from EnabledChar.Txt on first use. The three builders share
''' one rule: language, index, name and secondary part (plus the number, where it is used) must be
''' non-empty, or the result is an empty string. A non-empty singer is joined to the name with '_'.
''' GetSongAppendStr can also emit extra lines built from the array SplitFileName returns for the
''' relative path.
''' </summary>
Public Class ClassDa168Tools
    Public CheckCharBase As String = ""
    ''' <summary>
    ''' The file is read as UTF-16 (Encoding.Unicode); if it is absent the set stays empty.
    ''' </summary>
    Public Sub LoadCheckCharBase()
        Dim TmpText As System.IO.TextReader

        If IO.File.Exists(App.Relation & "EnabledChar.Txt") Then
            TmpText = New System.IO.StreamReader(App.Relation & "EnabledChar.Txt", System.Text.Encoding.Unicode)
            CheckCharBase = TmpText.ReadToEnd()
            TmpText.Close()
        Else
            CheckCharBase = ""
        End If
    End Sub
    ''' <summary>
    ''' Returns each character of TmpStr that is absent from CheckCharBase, comma-separated and
    ''' repeated per occurrence; with base "abc", "abxyx" gives "x,y,x". An empty input returns ""
    ''' without loading. While the base stays empty, every call retries the load and every character
    ''' is reported.
    ''' </summary>
    Public Function CheckEnabledChar(ByVal TmpStr As String) As String
        Dim TmpList As String = ""
        Dim I As Integer
        Dim TmpChar As String

        If TmpStr <> "" Then
            If CheckCharBase = "" Then LoadCheckCharBase()

            For I = 0 To TmpStr.Length - 1
                ' Walks UTF-16 code units one at a time, so a character outside the basic plane is
                ' tested as two halves.
                TmpChar = TmpStr.Substring(I, 1)
                If CheckCharBase.IndexOf(TmpChar) = -1 Then
                    If TmpList <> "" Then TmpList &= ","
                    TmpList &= TmpChar
                End If
            Next
        End If

        Return TmpList
    End Function


    Public Function GetSongListLineStr(ByVal TmpNumber As String, ByVal TmpGender As String, ByVal TmpLang As String, ByVal TmpNdx As String, ByVal TmpName As String, ByVal TmpSinger As String, ByVal TmpSecondary As String) As String
        Dim TmpStr As String = ""
        TmpStr = TmpNumber.Trim
        ' The number is right-aligned in six columns: "123" becomes "   123", and "12345678" is
        ' cut to its first six characters, "123456".
        If TmpStr.Length < 6 Then
            TmpStr = Space(6 - TmpStr.Length) & TmpStr
        Else
            TmpStr = Left(TmpStr, 6)
        End If

        TmpNumber = TmpStr

        TmpStr = TmpGender.Trim
        If (TmpStr.Length < 1) Then
            ' A missing gender becomes "=" so this column always holds one character; longer
            ' values keep only their first character.
            TmpStr = "="
        Else
            TmpStr = Left(TmpStr, 1)
        End If
        TmpGender = TmpStr

        TmpLang = TmpLang.Trim
        TmpNdx = TmpNdx.Trim
        TmpName = TmpName.Trim

        TmpSinger = TmpSinger.Trim
        TmpSecondary = TmpSecondary.Trim

        ' A blank number survives padding as six spaces, so the Trim here still rejects it.
        If TmpNumber.Trim <> "" AndAlso TmpLang <> "" AndAlso TmpNdx <> "" AndAlso TmpName <> "" AndAlso TmpSecondary <> "" Then
            ' Example: number "123", gender "", language "CH", index "A", name "Song", no singer
            ' and secondary "MP3" give "   123=\CH\A\Song.MP3".
            TmpStr = TmpNumber & TmpGender & "\" & TmpLang & "\" & TmpNdx & "\"

            If (TmpSinger = "") Then
                TmpStr = TmpStr & TmpName & "." & TmpSecondary
            Else
                TmpStr = TmpStr & TmpName & "_" & TmpSinger & "." & TmpSecondary
            End If
        Else
            TmpStr = ""
        End If

        GetSongListLineStr = TmpStr

    End Function

    Public Function GetSongAppendStr(ByVal TmpNumber As String, ByVal TmpGender As String, ByVal TmpLang As String, ByVal TmpNdx As String, ByVal TmpName As String, ByVal TmpSinger As String, ByVal TmpSecondary As String, Optional ByVal TmpIsDcc As Boolean = False) As String
        Dim FileStr() As String
        Dim TmpStr As String = ""
        Dim SaveStr As String
        Dim TmpResult As String = ""

        ' Unlike GetSongListLineStr, the number is neither padded nor cut, so it is joined at its
        ' trimmed length.
        TmpNumber = TmpNumber.Trim
        FileStr = Nothing

        SaveStr = TmpGender.Trim
        If SaveStr.Length < 1 Then
            SaveStr = "="
        Else
            SaveStr = Left(SaveStr, 1)
        End If
        TmpGender = SaveStr

        TmpLang = TmpLang.Trim
        TmpNdx = TmpNdx.Trim
        TmpName = TmpName.Trim

        TmpSinger = TmpSinger.Trim
        TmpSecondary = TmpSecondary.Trim

        If TmpNumber.Trim <> "" AndAlso TmpLang <> "" AndAlso TmpNdx <> "" AndAlso TmpName <> "" AndAlso TmpSecondary <> "" Then
            TmpStr = TmpGender & "\" & TmpLang & "\" & TmpNdx & "\"


            If (TmpSinger = "") Then
                TmpStr = TmpStr & TmpName & "." & TmpSecondary
            Else
                TmpStr = TmpStr & TmpName & "_" & TmpSinger & "." & TmpSecondary
            End If

            If TmpIsDcc Then
                FileStr = SplitFileName(TmpStr)
                ' The comparisons are case-sensitive, so "mp3" falls to the last branch and yields
                ' one line. "MP3" yields three CRLF-separated lines and "MD0" two. Each extra line
                ' starts with "A" plus the number, the MP3 .LYF line adds "9", and the rest comes
                ' from the first two elements of FileStr.
                If TmpSecondary = "MP3" Then
                    TmpResult = TmpNumber & TmpStr & vbCrLf
                    TmpResult &= "A" & TmpNumber & FileStr(0) & FileStr(1) & ".MD0" & vbCrLf
                    TmpResult &= "A" & TmpNumber & "9" & FileStr(0) & FileStr(1) & ".LYF"
                ElseIf TmpSecondary = "MD0" Then
                    TmpResult = TmpNumber & TmpStr & vbCrLf
                    TmpResult &= "A" & TmpNumber & FileStr(0) & FileStr(1) & ".LYF"
                Else
                    TmpResult = TmpNumber & TmpStr
                End If
            Else
                TmpResult = TmpNumber & TmpStr
            End If
        End If
        ' Returns "" when any required field is empty.
        GetSongAppendStr = TmpResult
    End Function

    ''' <summary>
    ''' Builds only language\index\name[_singer].secondary, with no number or gender prefix and no
    ''' trimming, so whitespace from the caller stays in the path.
    ''' </summary>
    Public Function GetSongPathStr(ByVal TmpLang As String, ByVal TmpNdx As String, ByVal TmpSongName As String, ByVal TmpSinger As String, ByVal TmpSecondary As String) As String
        Dim TmpStr As String = ""

        If TmpLang <> "" AndAlso TmpNdx <> "" AndAlso TmpSongName <> "" AndAlso TmpSecondary <> "" Then
            TmpStr = TmpLang & "\" & TmpNdx & "\"

            If (TmpSinger = "") Then
                TmpStr = TmpStr & TmpSongName & "." & TmpSecondary
            Else
                TmpStr = TmpStr & TmpSongName & "_" & TmpSinger & "." & TmpSecondary
            End If

        End If

        GetSongPathStr = TmpStr
    End Function
End Class
