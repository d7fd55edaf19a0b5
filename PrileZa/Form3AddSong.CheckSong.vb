' Batch-assigns singers to the selected rows of the add-song grid, keeps the grid's columns sized
' to its panel, and validates one grid row as a song entry. ButtonSingerChange_Click reads the
' singer text boxes and turns each into a singer index, either taken from an ID box or returned by
' UdbBase.SingerData.CheckAndAddSinger. It then writes those indices and a joined display name
' into every selected row, with automatic redraw off. CheckSong reads one row's cells, checks its
' files and target folder under Form1Main.SelectHD, and compares the ID with Form1Main's grid,
' returning failure bits and two ByRef results.
Imports PrileZa.ModuleBase
Imports JkDataView
Imports System.IO
Partial Public Class Form3AddSong
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When both singer boxes are blank, this box decides whether the selected rows get their
    ''' singers erased or are left untouched.
    ''' </summary>
    Friend WithEvents Form1CheckBoxEraseSinger As System.Windows.Forms.CheckBox

    Private Sub ButtonSingerChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSingerChange.Click
        Dim SelectedCount As Integer = JkDataView1.SelectedCount
        If SelectedCount > 0 Then
            ' The form stays disabled for the whole batch and is re-enabled at the end; nothing
            ' happens when no row is selected.
            Me.MeEnabled = False
            Dim DoChange As Boolean = False
            Dim EraseBoth As Boolean = False
            Dim AllIndex As Integer = SelectedCount - 1

            Dim x As Integer
            Dim tSingerType1 As Integer
            Dim tSingerType2 As Integer
            Dim tSingerIndex1 As Integer
            Dim tSingerIndex2 As Integer
            Dim tSongBelong1 As Integer
            Dim tSongBelong2 As Integer
            Dim tSinger1Pinyin As String
            Dim tSinger2Pinyin As String

            Dim TextBoxSinger1Str As String
            Dim TextBoxSinger2Str As String
            Dim tNameStr As String

            Dim SafeI As Integer
            Dim SafeLast As Integer
            ' Progress is refreshed only when SafeLast passes SafeI by more than 999: starting at
            ' SafeI 0, the first refresh is at row 1000, the next at 2000.
            Const One As Integer = 999

            ' Turning automatic redraw off stops each cell write from repainting the grid; it is
            ' switched back on with one ReShowView after the loop.
            JkDataView1.IsAutoReShowItem = False

            tSinger1Pinyin = TextBoxSinger1PinYin.Text.Trim
            tSinger2Pinyin = TextBoxSinger2PinYin.Text.Trim


            TextBoxSinger1Attr.Text = TextBoxSinger1Attr.Text.Trim
            TextBoxSinger2Attr.Text = TextBoxSinger2Attr.Text.Trim
            ' An empty or non-numeric attribute box is reset to "0", and the text box shows the
            ' corrected value.
            If TextBoxSinger1Attr.Text <> "" Then
                If Not IsNumeric(TextBoxSinger1Attr.Text) Then
                    TextBoxSinger1Attr.Text = "0"
                End If
            Else
                TextBoxSinger1Attr.Text = "0"
            End If
            If TextBoxSinger2Attr.Text <> "" Then
                If Not IsNumeric(TextBoxSinger2Attr.Text) Then
                    TextBoxSinger2Attr.Text = "0"
                End If
            Else
                TextBoxSinger2Attr.Text = "0"
            End If

            ' The text is parsed as an unsigned 16-bit value, so it has to be a whole number from
            ' 0 to 65535.
            tSingerType1 = Convert.ToUInt16(TextBoxSinger1Attr.Text)
            tSingerType2 = Convert.ToUInt16(TextBoxSinger2Attr.Text)

            ' An index of -1 means "no singer": it is written to the row as is and gives an empty
            ' display name.
            tSingerIndex1 = -1
            tSingerIndex2 = -1

            tSongBelong1 = -1
            tSongBelong2 = -1

            TextBoxSinger1ID.Text = TextBoxSinger1ID.Text.Trim
            TextBoxSinger2ID.Text = TextBoxSinger2ID.Text.Trim

            ' A numeric ID box selects an existing singer directly; otherwise the belong value
            ' stays -1 and the name box is used instead.
            If IsNumeric(TextBoxSinger1ID.Text) Then
                tSongBelong1 = Convert.ToInt32(TextBoxSinger1ID.Text)
            End If
            If IsNumeric(TextBoxSinger2ID.Text) Then
                tSongBelong2 = Convert.ToInt32(TextBoxSinger2ID.Text)
            End If

            TextBoxSinger1Str = TextBoxSinger1.Text.Trim
            TextBoxSinger2Str = TextBoxSinger2.Text.Trim


            ' Both boxes blank and unchecked: rows are untouched. Both blank and checked: both
            ' slots are erased. Any other case writes the resolved singers.
            If Not (TextBoxSinger1Str = "" AndAlso TextBoxSinger2Str = "" AndAlso Not Form1CheckBoxEraseSinger.Checked) Then
                DoChange = True
                If TextBoxSinger1Str = "" AndAlso TextBoxSinger2Str = "" Then
                    EraseBoth = True
                End If
            End If

            If EraseBoth Then
                '清空歌星
                tSingerIndex1 = -1
                tSingerIndex2 = -1
            Else
                ' Without an ID, the name is passed to CheckAndAddSinger. A non-negative index is
                ' added to this form's and Form1Main's input lists, so the name is offered in
                ' both.
                If tSongBelong1 < 0 Then
                    tSingerIndex1 = UdbBase.SingerData.CheckAndAddSinger(TextBoxSinger1Str, BaseVar.PinyinIsCn, tSinger1Pinyin, tSingerType1, 0, 0)
                    If tSingerIndex1 >= 0 Then
                        InputSelectList.Add(TextBoxSinger1Str.Trim, "", tSingerIndex1, "", True)

                        Form1Main.InputSelectList.Add(TextBoxSinger1Str.Trim, "", tSingerIndex1, "", True)

                    End If
                Else
                    ' With an ID, the name box is ignored and that singer record's PinYinTw and
                    ' attribute are overwritten with this form's values.
                    tSingerIndex1 = tSongBelong1
                    UdbBase.SingerData.PinYinTw(tSingerIndex1) = tSinger1Pinyin
                    UdbBase.SingerData.Attr(tSingerIndex1).AttrValue = tSingerType1
                End If
                If tSongBelong2 < 0 Then
                    tSingerIndex2 = UdbBase.SingerData.CheckAndAddSinger(TextBoxSinger2Str, BaseVar.PinyinIsCn, tSinger2Pinyin, tSingerType2, 0, 0)
                    If tSingerIndex2 >= 0 Then
                        InputSelectList.Add(TextBoxSinger2Str.Trim, "", tSingerIndex2, "", True)

                        Form1Main.InputSelectList.Add(TextBoxSinger2Str.Trim, "", tSingerIndex2, "", True)
                    End If
                Else
                    tSingerIndex2 = tSongBelong2
                    UdbBase.SingerData.PinYinTw(tSongBelong2) = tSinger2Pinyin
                    UdbBase.SingerData.Attr(tSongBelong2).AttrValue = tSingerType2
                End If
                '歌星1空,歌星2非空
                If tSingerIndex1 = -1 AndAlso tSingerIndex2 > -1 Then
                    ' A lone second singer moves into the first slot. For example, box 1 giving -1
                    ' and box 2 giving 57 writes Singer1Index 57 and Singer2Index -1.
                    tSingerIndex1 = tSingerIndex2
                    tSingerIndex2 = -1
                End If
            End If

            ProgressBarAct.Minimum = 0
            ProgressBarAct.Value = 0
            ProgressBarAct.Maximum = AllIndex
            ProgressBarAct.Visible = True
            ActInfo.Text = " 0 / " & AllIndex.ToString
            ' DoEvents lets the progress bar and label paint before the loop starts.
            My.Application.DoEvents()

            SafeI = 0

            For SafeLast = 0 To AllIndex

                If SafeI < SafeLast - One Then
                    SafeI = SafeLast
                    ProgressBarAct.Value = SafeLast
                    ActInfo.Text = SafeLast.ToString & " / " & AllIndex.ToString
                    My.Application.DoEvents()
                End If

                ' SelectIndices maps a position in the selection to the actual row index written
                ' below.
                x = JkDataView1.SelectIndices(SafeLast)

                If DoChange Then

                    JkDataView1.Item(x, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing) = tSingerIndex1
                    JkDataView1.Item(x, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing) = tSingerIndex2
                    ' Display name is "A&B" with two singers, "A" with only the first, and "" when
                    ' the first slot is -1.
                    If tSingerIndex1 > -1 Then
                        tNameStr = UdbBase.SingerData.Name(tSingerIndex1)
                        If tSingerIndex2 > -1 Then
                            tNameStr &= "&" & UdbBase.SingerData.Name(tSingerIndex2)
                        End If
                    Else
                        tNameStr = ""
                    End If
                    JkDataView1.Item(x, ClassColumnIndex.ColumnIndexType.Singer, False, Nothing) = tNameStr

                End If

            Next

            JkDataView1.IsAutoReShowItem = True
            JkDataView1.ReShowView(False)


            Me.MeEnabled = True

        End If
    End Sub

    Private Sub PanelShowList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelShowList.Resize
        ' Column widths are recalculated whenever the hosting panel changes size.
        JkDataView1.ReCheckColumnWidth(Nothing)
    End Sub

    ''' <summary>
    ''' Returns bit flags, 0 when the row passes: 1 bad ID, 2 gender outside 0-3, 4 no language or
    ''' index, 8 name empty or too long, 16 file missing, 32 folder unavailable, 64 ID
    ''' exists with another name, 128 same ID and name with a clashing file type.
    ''' </summary>
    Private Function CheckSong(ByVal TmpIndex As Integer, ByRef TmpReturnId As Integer, ByRef TmpReturnTypeID As Integer) As Integer
        Dim i As Integer
        Dim tStr As String
        Dim tSongName As String
        Dim tGender As Integer
        Dim tNdx As Integer
        Dim tLang As Integer
        Dim tSongPath As String
        Dim tFileList() As String

        Dim tOldName As String
        Dim HadIndex As Integer
        Dim OldTypeID As Integer

        Dim tFileType As ClassElriliaSongFileType
        Dim NowTypeID As Integer

        Dim tFileNameString As String = ""

        Dim tFileStr As String

        Dim tCheckBit As Integer = 0

        ' These defaults, -1 and 0, reach the caller unless an existing song with the same ID is
        ' found below.
        TmpReturnId = -1
        TmpReturnTypeID = 0

        'Id ID 要填写
        tStr = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Number, True, "")
        tStr = tStr.Trim
        If tStr = "" Then
            tCheckBit = tCheckBit Or 1
        Else
            ' The ID must be numeric text of at most six characters; "1234567" sets bit 1.
            If Not IsNumeric(tStr) OrElse tStr.Length > 6 Then
                tCheckBit = tCheckBit Or 1
            End If
        End If

        'Gender 0-3
        tGender = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing)
        If tGender < 0 OrElse tGender > 3 Then
            tCheckBit = tCheckBit Or 2
        End If

        'Language
        tLang = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing)
        'Index
        tNdx = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing)
        ' Bit 4 is set if either language or index is negative.
        If tLang < 0 OrElse tNdx < 0 Then
            tCheckBit = tCheckBit Or 4
        End If

        'Song Name
        tSongName = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Name, True, "")
        tSongName = tSongName.Trim
        If tSongName = "" Then
            tCheckBit = tCheckBit Or 8
        ElseIf tSongName.Length > UdbBase.SongNameMaxLen Then
            tCheckBit = tCheckBit Or 8
        End If

        tFileStr = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.FilePath, True, "")
        tFileStr = tFileStr.Trim
        ' The path cell may hold several paths separated by CRLF. An empty cell still yields one
        ' empty entry, which fails File.Exists and sets bit 16.
        tFileList = Split(tFileStr, vbCrLf)

        For i = 0 To tFileList.Length - 1
            If Not File.Exists(tFileList(i)) Then
                ' A missing path is retried after ReplaceJapanChar30toF0. The changed path is
                ' stored only in this local array, not back into the grid.
                tFileList(i) = MyStr.ReplaceJapanChar30toF0(tFileList(i))
                If Not File.Exists(tFileList(i)) Then
                    tCheckBit = tCheckBit Or 16
                End If
            End If
        Next

        'filename
        tFileNameString = StrDup(Math.Max(0, 6 - tStr.Length), "F") & tStr

        ' The first two and next two characters of the padded ID pick the folder, so "FF1234" maps
        ' to Songs\FF\12\ under SelectHD.
        tSongPath = Form1Main.SelectHD & "Songs\" & tFileNameString.Substring(0, 2) & "\" & tFileNameString.Substring(2, 2) & "\"

        If Not Directory.Exists(tSongPath) Then
            ' Any exception from creating the folder is ignored; the existence check after it is
            ' what sets bit 32.
            Try
                Directory.CreateDirectory(tSongPath)
            Catch ex As Exception
            End Try
            If Not Directory.Exists(tSongPath) Then
                tCheckBit = tCheckBit Or 32
            End If
        End If

        ' The raw trimmed ID text is searched in the Number column of Form1Main's grid from row 0,
        ' and a hit's index is returned through TmpReturnId.
        HadIndex = Form1Main.JkDataView1.FindAllItem(ClassColumnIndex.ColumnIndexType.Number, tStr, 0)

        If HadIndex > -1 Then
            TmpReturnId = HadIndex

            tOldName = CStr(Form1Main.JkDataView1.SourceItem(HadIndex, ClassColumnIndex.ColumnIndexType.Name, False, Nothing))
            tOldName = tOldName.Trim
            ' Same ID under a different trimmed name sets bit 64; only a matching name goes on to
            ' the file-type comparison.
            If tOldName <> tSongName Then
                tCheckBit = tCheckBit Or 64
            Else
                NowTypeID = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing)
                OldTypeID = CInt(Form1Main.JkDataView1.SourceItem(HadIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing))

                ' Both type IDs go into one ClassElriliaSongFileType; a MaximumCount above 1 is
                ' taken as the new and old song sharing a file type.
                tFileType = New ClassElriliaSongFileType
                tFileType.TypeIdToClassType(NowTypeID, True)

                tFileType.TypeIdToClassType(OldTypeID, True)


                If tFileType.MaximumCount() > 1 Then

                    ' CountOver's result is handed back through TmpReturnTypeID together with bit
                    ' 128.
                    TmpReturnTypeID = tFileType.CountOver()
                    tCheckBit = tCheckBit Or 128


                End If
            End If
        End If

        ' Failures are ORed together, so a bad gender plus a missing file returns 2 Or 16 = 18.
        CheckSong = tCheckBit
    End Function


End Class
