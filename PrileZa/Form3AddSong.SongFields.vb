' Lets the user edit song rows shown in JkDataView1, either one row through text boxes or every
' selected row at once through combo boxes and buttons. Each editor turns the row's view index
' into a source item id with IndexToSourceItemId and writes both the id columns and their matching
' display-string columns, then calls ReShowView to redraw. InputChange lets edits reach the grid,
' and the bulk buttons clear it while they rewrite rows. The two singer boxes share one
' InputSelectList popup. IsEditTextBox stops text set in code from re-running the singer lookup or
' recomputing attributes.
Imports PrileZa.ModuleBase.UdbBase
Imports PrileZa.ModuleBase
Imports JkDataView

Partial Public Class Form3AddSong
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While False, the edit controls change only themselves and write nothing to JkDataView1. The
    ''' bulk buttons set it False while they rewrite rows and set it True again afterwards.
    ''' </summary>
    Private InputChange As Boolean
    ''' <summary>
    ''' While True, typing a singer name runs the lookup, and combo changes recompute the attribute
    ''' text. ChangeSingerControl clears it while filling the fields from stored singer data.
    ''' </summary>
    Private IsEditTextBox As Boolean
    ''' <summary>
    ''' Column ids in the same order as the items of ComboBoxColumn1 to ComboBoxColumn4. A combo's
    ''' SelectedIndex is used directly as an index into this list, so both must be filled in the
    ''' same order.
    ''' </summary>
    Public AssayId As New List(Of Integer)

    Friend WithEvents ComboBoxGender As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxNumber As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSongName As System.Windows.Forms.TextBox
    Friend WithEvents ActInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ProgressBarAct As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ComboBoxColumn4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxColumn3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxColumn2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxColumn1 As System.Windows.Forms.ComboBox
    Friend WithEvents JkDataView1 As JkDataView.JkDataView
    Friend WithEvents TextBoxSinger2ID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger1ID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger2PinYin As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger1PinYin As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger2Attr As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger1Attr As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSinger1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSongNamePinYin As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxSinger2Gender As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSinger1Gender As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxParty As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxGroups As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSinger2Country As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSinger1Country As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' One popup list shared by both singer boxes. Its TextControl is whichever singer box last got
    ''' focus, and that decides which singer a pick fills in.
    ''' </summary>
    Public WithEvents InputSelectList As New ClassInputSelectList

    Private Sub ComboBoxGroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGroups.SelectedIndexChanged
        ' Index and text are read before ChangeGroupsToParty runs, so the value written to the
        ' rows is the group the user picked.
        Dim NewGroupNdxIndex As Integer = ComboBoxGroups.SelectedIndex
        Dim NewGroupNdxText As String = ComboBoxGroups.Text
        ChangeGroupsToParty()
        If NewGroupNdxIndex > -1 Then
            ' The combo index is used directly as an index into GroupsParty.Lang, so the combo
            ' items must be in the same order as that list.
            Dim NewGroupNdxId As Integer = UdbBase.GroupsParty.Lang.Item(NewGroupNdxIndex).Id
            Dim SelectCount As Integer = JkDataView1.SelectedCount - 1
            ' Writes to every selected row, but only when at least one row is selected and
            ' InputChange is set. A group change made by code while InputChange is False changes
            ' only the combo.
            If SelectCount >= 0 AndAlso InputChange Then
                Dim ItemId As Integer = -1
                For i As Integer = 0 To SelectCount
                    ItemId = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(i))
                    JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing) = NewGroupNdxId
                    ' The group's display string is stored next to its id, so the grid shows text
                    ' without looking it up again.
                    JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.GroupsStr, False, Nothing) = UdbBase.GroupsParty.AllDataLangId2Str(NewGroupNdxId)
                Next
                JkDataView1.ReShowView(False)
            End If
        End If
    End Sub

    Private Sub ComboBoxParty_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxParty.SelectedIndexChanged
        Dim NewPartyNdxIndex As Integer = ComboBoxParty.SelectedIndex
        Dim NewGroupNdxIndex As Integer = ComboBoxGroups.SelectedIndex
        If NewPartyNdxIndex > -1 AndAlso NewGroupNdxIndex > -1 Then
            Dim NewGroupNdxId As Integer = UdbBase.GroupsParty.Lang.Item(NewGroupNdxIndex).Id
            ' GroupId picks which party group in GroupsParty.Ndx holds the parties for this group.
            ' Id is the value written to the rows.
            Dim NewGroupNdxNdxId As Integer = UdbBase.GroupsParty.Lang.Item(NewGroupNdxIndex).GroupId
            Dim NewPartyNdxId As Integer = 0
            ' A party index past the end of that group's list leaves the party id at 0. For
            ' example, with 3 parties and SelectedIndex 5, the rows get party 0 and the string for
            ' 0.
            If NewPartyNdxIndex < UdbBase.GroupsParty.Ndx.Group(NewGroupNdxNdxId).Count Then
                NewPartyNdxId = UdbBase.GroupsParty.Ndx.Group(NewGroupNdxNdxId).Item(NewPartyNdxIndex).Id
            End If
            Dim SelectCount As Integer = JkDataView1.SelectedCount - 1
            If SelectCount >= 0 AndAlso InputChange Then
                Dim ItemId As Integer = -1
                For i As Integer = 0 To SelectCount
                    ItemId = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(i))
                    JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing) = NewGroupNdxId
                    JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.Party, False, Nothing) = NewPartyNdxId
                    JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.GroupsStr, False, Nothing) = UdbBase.GroupsParty.AllDataLangId2Str(NewGroupNdxId)
                    ' The party string is looked up from the group id together with the party id.
                    JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.PartyStr, False, Nothing) = UdbBase.GroupsParty.AllDataNdxId2Str(NewGroupNdxId, NewPartyNdxId)
                Next
                JkDataView1.ReShowView(False)
            End If
        End If
    End Sub


    Private Sub TextBoxNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxNumber.TextChanged
        ' Only a single selection takes typed text. With several rows selected,
        ' ButtonAutoNumber_Click numbers them instead.
        If JkDataView1.SelectedCount = 1 AndAlso InputChange Then
            Dim ItemId As Integer
            ItemId = JkDataView1.SelectIndex
            JkDataView1.Item(ItemId, ClassColumnIndex.ColumnIndexType.Number, True, "") = TextBoxNumber.Text.Trim
        End If
    End Sub

    Private Sub ButtonAutoNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAutoNumber.Click
        ' Needs at least two selected rows. A single row is already set by
        ' TextBoxNumber_TextChanged while typing.
        If JkDataView1.SelectedCount > 1 AndAlso InputChange Then
            Dim SelectedCount As Integer = JkDataView1.SelectedCount - 1
            ' The length of the typed text sets the zero-padded width. For example, "007" gives
            ' width 3 and a start of 7, so three rows get "007", "008" and "009".
            Dim NumLen As Integer = TextBoxNumber.Text.Trim.Length
            Dim ItemId As Integer
            ' A number box that does not hold a whole number numbers nothing.
            Dim Num As Integer
            If Not Integer.TryParse(TextBoxNumber.Text.Trim, Num) Then Exit Sub
            Dim NumStr As String = ""
            For i As Integer = 0 To SelectedCount
                ItemId = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(i))
                NumStr = Num.ToString
                ' Numbers longer than the width are not cut. Starting from "98" over three rows
                ' gives "98", "99" and "100".
                If NumStr.Length < NumLen Then
                    NumStr = StrDup(NumLen - NumStr.Length, "0") & NumStr
                End If
                JkDataView1.SourceItem(ItemId, ClassColumnIndex.ColumnIndexType.Number, True, "") = NumStr
                ' Rows are numbered in the order of SelectIndices.
                Num += 1
            Next
            JkDataView1.ReShowView(False)
        End If
    End Sub

    Private Sub ComboBoxGender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGender.SelectedIndexChanged
        Dim NewGenderNdxIndex As Integer = ComboBoxGender.SelectedIndex
        If NewGenderNdxIndex > -1 Then
            ' SongKeyIndexToByte turns the combo position into the stored gender byte. The byte is
            ' written as its decimal string.
            Dim NewGenderNdxId As Byte = UdbBase.SongType.SongKeyIndexToByte(NewGenderNdxIndex)
            Dim NewGenderNdxById As String = NewGenderNdxId.ToString
            Dim SelectedCount As Integer = JkDataView1.SelectedCount - 1
            If SelectedCount >= 0 AndAlso InputChange Then
                Dim SelectItemId As Integer
                For i As Integer = 0 To SelectedCount
                    SelectItemId = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(i))
                    JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.Gender, True, "") = NewGenderNdxById
                Next
                JkDataView1.ReShowView(False)
            End If
        End If
    End Sub


    Private Sub TextBoxSongName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxSongName.KeyPress
        ' Any typed character found in CantUserChar is dropped, and a message lists the whole set,
        ' joined by spaces.
        If e.KeyChar.ToString.IndexOfAny(CantUserChar) >= 0 Then
            e.Handled = True
            System.Windows.Forms.MessageBox.Show(App.Lang("HaveCantUserChar") & "( " & CantUserCharStr(" ") & " )", App.Lang("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub TextBoxSongName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSongName.TextChanged
        If JkDataView1.SelectedCount = 1 AndAlso InputChange Then
            Dim ItemId As Integer
            ItemId = JkDataView1.SelectIndex
            ' The name is stored trimmed, so leading and trailing spaces never reach the row.
            JkDataView1.Item(ItemId, ClassColumnIndex.ColumnIndexType.Name, True, "") = TextBoxSongName.Text.Trim
            Dim PinYin As String
            Dim Str As String = TextBoxSongName.Text.Trim
            PinYin = ""
            ' PinyinIsCn chooses which pinyin conversion runs.
            If BaseVar.PinyinIsCn Then
                PinYin = MyPinYin.GetPinyinQuick(Str)
            Else
                PinYin = MyPinYin.GetPinyinTwQuick(Str)
            End If
            ' Setting the pinyin box fires TextBoxSongNamePinYin_TextChanged, and that handler
            ' writes the pinyin into the row. A name change therefore updates both columns.
            TextBoxSongNamePinYin.Text = PinYin
        End If
    End Sub

    Private Sub TextBoxSongNamePinYin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSongNamePinYin.TextChanged
        If JkDataView1.SelectedCount = 1 AndAlso InputChange Then
            Dim ItemId As Integer
            ItemId = JkDataView1.SelectIndex
            ' Also runs when the user edits the pinyin by hand, so a manual correction replaces
            ' the generated value.
            JkDataView1.Item(ItemId, ClassColumnIndex.ColumnIndexType.PinYin, True, "") = TextBoxSongNamePinYin.Text.Trim
        End If
    End Sub

    ''' <summary>
    ''' Builds the column id list for BaseVar.Assay from the four column combos, keeping their order
    ''' and skipping empty ones. For example, if only ComboBoxColumn1 at index 2 and ComboBoxColumn3
    ''' at index 0 have a selection, AssayColumnIndex becomes {AssayId(2), AssayId(0)}.
    ''' </summary>
    Private Sub ComboboxAssayColumn2ClassAssay()
        Dim SplitStr As String = My.Settings.AddSongSplitStr.Trim
        ' Four slots, one for each column combo. Num counts how many are filled, minus one.
        Dim Tmp(3) As Integer
        Dim Num As Integer = -1
        If ComboBoxColumn1.SelectedIndex > -1 Then
            Num += 1
            Tmp(Num) = AssayId(ComboBoxColumn1.SelectedIndex)
        End If
        If ComboBoxColumn2.SelectedIndex > -1 Then
            Num += 1
            Tmp(Num) = AssayId(ComboBoxColumn2.SelectedIndex)
        End If
        If ComboBoxColumn3.SelectedIndex > -1 Then
            Num += 1
            Tmp(Num) = AssayId(ComboBoxColumn3.SelectedIndex)
        End If
        If ComboBoxColumn4.SelectedIndex > -1 Then
            Num += 1
            Tmp(Num) = AssayId(ComboBoxColumn4.SelectedIndex)
        End If
        ' The array is cut to the filled slots. With no selection, ReDim Tmp(-1) gives an empty
        ' array, so ButtonAssay_Click sees Length 0 and does nothing.
        If Num > -1 Then
            ReDim Preserve Tmp(Num)
        Else
            ReDim Tmp(-1)
        End If
        ' BaseVar.Assay gets its own array copy, and the split text is stored with its spaces
        ' trimmed.
        BaseVar.Assay.AssayColumnIndex = CType(Tmp.Clone, Integer())
        BaseVar.Assay.AssaySplitStr = SplitStr
    End Sub

    Private Sub ButtonAssay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAssay.Click
        ' The form is disabled and InputChange cleared, so controls refreshed during the loop do
        ' not write back into the rows being rewritten.
        FormEnabled = False
        InputChange = False
        ComboboxAssayColumn2ClassAssay()
        Dim SelectCount As Integer = JkDataView1.SelectedCount
        ' Runs only with at least one column chosen, no column chosen twice (repeated zeros are
        ' allowed), a non-empty split text, and at least one selected row.
        If BaseVar.Assay.AssayColumnIndex.Length > 0 AndAlso CheckComboBoxColumnOver(BaseVar.Assay.AssayColumnIndex, 0) = False AndAlso BaseVar.Assay.AssaySplitStr <> "" AndAlso SelectCount > 0 Then
            Dim SelectedCountRows As Integer = SelectCount - 1
            Dim ProgressNdx As Integer
            Dim ItemId As Integer
            Dim ItemNdx As Integer
            ActInfo.Text = App.Lang("Assaying")
            ProgressBarAct.Minimum = 0
            ProgressBarAct.Value = 0
            ' The progress maximum is the last row index, so the bar is full when the last row
            ' starts.
            ProgressBarAct.Maximum = SelectedCountRows
            ProgressBarAct.Visible = True
            For i As Integer = 0 To SelectedCountRows
                ProgressBarAct.Value = i
                ' DoEvents lets the progress bar and status text repaint during a long loop.
                My.Application.DoEvents()
                ItemNdx = JkDataView1.SelectIndices(i)
                ItemId = JkDataView1.IndexToSourceItemId(ItemNdx)
                ' The view is redrawn only for rows where AssayFileName2JkDataView returned True.
                If BaseVar.Assay.AssayFileName2JkDataView(ItemId, JkDataView1) Then
                    JkDataView1.ReShowView(False)
                End If
            Next
            ' Reloads the edit controls from the current selection, so they show the values
            ' written by the assay.
            ShowSelSongData(JkDataView1.SelectIndex)
        End If
        ' These restore steps run whether or not the assay ran.
        FormEnabled = True
        InputChange = True
        ProgressBarAct.Visible = False
        ActInfo.Text = ""
        Jkdataview1_Select_Click()
    End Sub

    ''' <summary>
    ''' Returns True when some value in TmpObj occurs again later in the array. When TmpOther is
    ''' given, values equal to it may repeat. For example, with TmpOther = 0, {3, 0, 0} gives False
    ''' and {3, 5, 3} gives True. An array with zero or one element gives False. TmpObj is
    ''' late-bound, so comparisons run on whatever element type the array has.
    ''' </summary>
    Private Function CheckComboBoxColumnOver(ByRef TmpObj As Object, Optional ByVal TmpOther As Object = Nothing) As Boolean
        Dim Status As Boolean = False
        Dim Ubd As Integer = UBound(TmpObj)
        If Ubd > 0 Then
            For i As Integer = 0 To Ubd - 1
                If IsNothing(TmpOther) Then
                    ' IndexOf searches only after position i, so each pair is compared once. The
                    ' outer loop stops one before the end because the last element has nothing
                    ' after it.
                    If Array.IndexOf(TmpObj, TmpObj(i), i + 1) >= 0 Then
                        Status = True
                        Exit For
                    End If
                Else
                    ' Elements equal to TmpOther are skipped as the start of a pair, but they can
                    ' still match a later element that is not skipped.
                    If TmpObj(i) <> TmpOther Then
                        If Array.IndexOf(TmpObj, TmpObj(i), i + 1) >= 0 Then
                            Status = True
                            Exit For
                        End If
                    End If
                End If
            Next
        End If
        Return Status
    End Function


    Private Sub ButtonFileNameIsSongName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFileNameIsSongName.Click
        FormEnabled = False
        ' InputChange stays False during the loop, so the edit controls do not write back while
        ' rows change. The Try makes sure the flags are restored after an error.
        InputChange = False
        Try
            If JkDataView1.SelectedCount > 0 Then
                Dim SelectCountS As Integer = JkDataView1.SelectedCount - 1
                Dim SelectItemNdx As Integer
                Dim SelectItemId As Integer
                Dim tempstr As String
                For i As Integer = 0 To SelectCountS
                    SelectItemNdx = JkDataView1.SelectIndices(i)
                    SelectItemId = JkDataView1.IndexToSourceItemId(SelectItemNdx)
                    ' Takes element 1 of the split of the row's file path as the new name.
                    tempstr = SplitFileName(JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.FilePath, True, "").ToString.Trim)(1).Trim
                    tempstr = MyStr.ReplaceJapanCharF0to30(tempstr).Trim
                    Dim FileName As String = tempstr
                    ' Rows whose file path gives an empty name keep their existing name and
                    ' pinyin.
                    If FileName <> "" Then
                        JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.Name, False, Nothing) = FileName
                        Dim Str As String
                        Str = FileName
                        Dim PinYin As String
                        PinYin = ""
                        If BaseVar.PinyinIsCn Then
                            PinYin = MyPinYin.GetPinyinQuick(Str)
                        Else
                            PinYin = MyPinYin.GetPinyinTwQuick(Str)
                        End If
                        ' The pinyin is written directly, because no text box event runs for bulk
                        ' edits.
                        JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.PinYin, False, Nothing) = PinYin
                    End If
                Next
                JkDataView1.ReShowView(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, App.Lang("error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        InputChange = True
        FormEnabled = True
        Jkdataview1_Select_Click()
    End Sub

    Private Sub ButtonFileNameIsNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFileNameIsNumber.Click
        FormEnabled = False
        InputChange = False
        Try
            If JkDataView1.SelectedCount > 0 Then
                Dim SelectCountS As Integer = JkDataView1.SelectedCount - 1
                Dim SelectItemNdx As Integer
                Dim SelectItemId As Integer
                Dim tempstr As String
                For i As Integer = 0 To SelectCountS
                    SelectItemNdx = JkDataView1.SelectIndices(i)
                    SelectItemId = JkDataView1.IndexToSourceItemId(SelectItemNdx)
                    tempstr = SplitFileName(JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.FilePath, True, "").ToString.Trim)(1).Trim
                    ' Only values that IsNumeric accepts are copied. They are stored as the
                    ' original text, so "0123" keeps its leading zero. Other rows keep their
                    ' number.
                    If IsNumeric(tempstr) Then
                        JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) = tempstr
                    End If
                Next
                JkDataView1.ReShowView(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, App.Lang("error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        InputChange = True
        FormEnabled = True
        Jkdataview1_Select_Click()
    End Sub

    Private Sub ButtonPathIsLangNdx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPathIsLangWord.Click
        FormEnabled = False
        InputChange = False
        Try
            If JkDataView1.SelectedCount > 0 Then
                ' Lang and Ndx lookups both come from the LangNdx tables.
                Dim LangCount As Integer = LangNdx.Lang.Count - 1
                Dim SelectCountS As Integer = JkDataView1.SelectedCount - 1
                Dim SelectItemNdx As Integer
                Dim SelectItemId As Integer
                Dim tempstr As String
                Dim path(), Lang, Ndx As String
                Dim GroupId As Integer
                Dim TmpLangId As Integer
                Dim TmpLangNdx As Integer
                Dim TmpNdxNdx As Integer
                Dim TmpNdxId As Integer
                For i As Integer = 0 To SelectCountS
                    SelectItemNdx = JkDataView1.SelectIndices(i)
                    SelectItemId = JkDataView1.IndexToSourceItemId(SelectItemNdx)
                    ' Works on element 1 of the split of the row's directory path, not on the file
                    ' name.
                    tempstr = SplitFileName(JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.DirPath, True, "").ToString.Trim)(1).Trim
                    tempstr = MyStr.ReplaceJapanCharF0to30(tempstr)
                    ' At least three parts are needed. Part 1 is the language and part 2 is the
                    ' index, both upper-cased for lookup, and part 0 is skipped. For example,
                    ' "\CN\POP" splits into "", "CN" and "POP".
                    path = Split(tempstr, "\", -1, CompareMethod.Binary)
                    If path.Length > 2 Then
                        Lang = path(1).ToUpper
                        Ndx = path(2).ToUpper
                        TmpLangId = -1
                        TmpLangNdx = -1
                        TmpLangNdx = LangNdx.LangIndexOf(Lang)
                        ' An unknown language leaves the row unchanged, including its index.
                        If TmpLangNdx > -1 Then
                            TmpLangId = LangNdx.Lang.Item(TmpLangNdx).Id
                            JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = TmpLangId
                            JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = LangNdx.Lang.Item(TmpLangNdx).Text
                            GroupId = LangNdx.Lang.Item(TmpLangNdx).GroupId
                            ' The index is looked up only inside the language's own group. If it
                            ' is not found, the row gets the new language but keeps its old index.
                            TmpNdxNdx = LangNdx.NdxIndexOf(GroupId, Ndx)
                            If TmpNdxNdx > -1 Then
                                TmpNdxId = LangNdx.Ndx.Group(GroupId).Item(TmpNdxNdx).Id
                                JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = TmpNdxId
                                JkDataView1.SourceItem(SelectItemId, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = LangNdx.Ndx.Group(GroupId).Item(TmpNdxNdx).Text
                            End If
                        End If
                    End If
                Next
                JkDataView1.ReShowView(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, App.Lang("error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        InputChange = True
        FormEnabled = True
        Jkdataview1_Select_Click()
    End Sub

    Private Sub TextBoxSinger1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSinger1.GotFocus
        ' Points the shared popup at this box, so a later pick fills singer 1.
        InputSelectList.TextControl = TextBoxSinger1
    End Sub
    Private Sub TextBoxSinger1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSinger1.LostFocus
        ' The popup stays open when focus moves into the popup itself, so a click on it can still
        ' make a selection.
        If InputSelectList.MyList.Focused = False Then
            InputSelectList.MyList.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Runs only while IsEditTextBox is True, so the text set by ChangeSingerControl does not loop
    ''' back into this lookup. A known singer name fills every singer 1 field from UdbBase.SingerData. An
    ''' unknown name resets the fields and filters the shared list.
    ''' </summary>
    Private Sub TextBoxSinger1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSinger1.TextChanged
        If IsEditTextBox Then
            Dim tmptext As TextBox = TextBoxSinger1
            Dim tmp As String = tmptext.Text.Trim
            If tmp <> "" Then
                Dim TmpId As Integer = UdbBase.SingerData.IndexOf(tmp)
                If TmpId > -1 Then
                    ChangeSingerControl(TmpId, True)
                Else
                    ' These SelectedIndex changes can fire ChangeSinger1AttrText, which recomputes
                    ' the attribute text. Setting it to 0 afterwards overrides that, so an unknown
                    ' singer always starts with attribute 0.
                    ComboBoxSinger1Gender.SelectedIndex = 0
                    ComboBoxSinger1Country.SelectedIndex = 0
                    TextBoxSinger1Attr.Text = 0
                    Dim MyPinYinStr As String = ""
                    If BaseVar.PinyinIsCn Then
                        MyPinYinStr = MyPinYin.GetPinyinQuick(tmp)
                    Else
                        MyPinYinStr = MyPinYin.GetPinyinTwQuick(tmp)
                    End If
                    TextBoxSinger1PinYin.Text = MyPinYinStr
                    ' Clearing the id marks the name as one not found in SingerData.
                    TextBoxSinger1ID.Text = ""
                    ' The popup is filtered by the typed text, so the user can pick a known singer
                    ' that partly matches.
                    InputSelectList.FilterText = tmp
                End If
            Else
                ' An empty box resets every singer 1 field and clears the popup filter.
                ComboBoxSinger1Gender.SelectedIndex = 0
                ComboBoxSinger1Country.SelectedIndex = 0
                TextBoxSinger1Attr.Text = 0
                TextBoxSinger1PinYin.Text = ""
                TextBoxSinger1ID.Text = ""
                InputSelectList.FilterText = ""
            End If
        End If
    End Sub

    Private Sub TextBoxSinger2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSinger2.GotFocus
        InputSelectList.TextControl = TextBoxSinger2
    End Sub
    Private Sub TextBoxSinger2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSinger2.LostFocus
        If InputSelectList.MyList.Focused = False Then
            InputSelectList.MyList.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Works the same way as TextBoxSinger1_TextChanged, but fills the singer 2 fields and passes
    ''' False to ChangeSingerControl.
    ''' </summary>
    Private Sub TextBoxSinger2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSinger2.TextChanged
        If IsEditTextBox Then
            Dim tmptext As TextBox = TextBoxSinger2
            Dim tmp As String = tmptext.Text.Trim
            If tmp <> "" Then
                Dim TmpId As Integer = UdbBase.SingerData.IndexOf(tmp)
                If TmpId > -1 Then
                    ChangeSingerControl(TmpId, False)
                Else
                    ComboBoxSinger2Gender.SelectedIndex = 0
                    ComboBoxSinger2Country.SelectedIndex = 0
                    ' Set after the combo resets so that a recomputed value cannot stay. An
                    ' unknown singer 2 starts with attribute 0.
                    TextBoxSinger2Attr.Text = 0
                    Dim MyPinYinStr As String = ""
                    If BaseVar.PinyinIsCn Then
                        MyPinYinStr = MyPinYin.GetPinyinQuick(tmp)
                    Else
                        MyPinYinStr = MyPinYin.GetPinyinTwQuick(tmp)
                    End If
                    TextBoxSinger2PinYin.Text = MyPinYinStr
                    TextBoxSinger2ID.Text = ""
                    InputSelectList.FilterText = tmp
                End If
            Else
                ComboBoxSinger2Gender.SelectedIndex = 0
                ComboBoxSinger2Country.SelectedIndex = 0
                TextBoxSinger2Attr.Text = 0
                TextBoxSinger2PinYin.Text = ""
                TextBoxSinger2ID.Text = ""
                InputSelectList.FilterText = ""
            End If
        End If
    End Sub

    Private Sub InputSelectList_ChangeSelected() Handles InputSelectList.ChangeSelected
        ' TagInt holds the picked item's index into UdbBase.SingerData. ChangeSingerControl
        ' ignores it if it is out of range.
        Dim id As Integer = InputSelectList.SelectShowItem.TagInt
        ' Reference comparison with the box that last got focus decides which singer's fields are
        ' filled. If TextControl is neither box, nothing happens.
        If InputSelectList.TextControl Is TextBoxSinger1 Then
            ChangeSingerControl(id, True)
        ElseIf InputSelectList.TextControl Is TextBoxSinger2 Then
            ChangeSingerControl(id, False)
        End If
    End Sub
    ''' <summary>
    ''' Ids outside 0 to UdbBase.SingerData.Count - 1 are ignored. IsEditTextBox is False while filling, so
    ''' setting the name does not re-run the TextChanged lookup. It also stops the combo changes
    ''' from replacing the stored AttrValue with a recomputed one.
    ''' </summary>
    Private Sub ChangeSingerControl(ByVal TmpId As Integer, ByVal TmpIsSinger1 As Boolean)
        If TmpId > -1 AndAlso TmpId < UdbBase.SingerData.Count Then
            IsEditTextBox = False
            If TmpIsSinger1 Then
                TextBoxSinger1.Text = UdbBase.SingerData.Name(TmpId)
                TextBoxSinger1Attr.Text = UdbBase.SingerData.Attr(TmpId).AttrValue
                ' The pinyin shown is always the stored PinYinTw value, whatever PinyinIsCn is set
                ' to.
                TextBoxSinger1PinYin.Text = UdbBase.SingerData.PinYinTw(TmpId)
                ' The id box holds the singer's index in UdbBase.SingerData.
                TextBoxSinger1ID.Text = TmpId
                ' The gender and country positions are both taken from the same stored AttrValue,
                ' so the combos match the attribute text set just above.
                ComboBoxSinger1Gender.SelectedIndex = UdbBase.SingerData.AttrBase.GetGenderIndex(UdbBase.SingerData.Attr(TmpId).AttrValue)
                ComboBoxSinger1Country.SelectedIndex = UdbBase.SingerData.AttrBase.GetCountryIndex(UdbBase.SingerData.Attr(TmpId).AttrValue)
            Else
                TextBoxSinger2.Text = UdbBase.SingerData.Name(TmpId)
                TextBoxSinger2Attr.Text = UdbBase.SingerData.Attr(TmpId).AttrValue
                TextBoxSinger2PinYin.Text = UdbBase.SingerData.PinYinTw(TmpId)
                TextBoxSinger2ID.Text = TmpId
                ComboBoxSinger2Gender.SelectedIndex = UdbBase.SingerData.AttrBase.GetGenderIndex(UdbBase.SingerData.Attr(TmpId).AttrValue)
                ComboBoxSinger2Country.SelectedIndex = UdbBase.SingerData.AttrBase.GetCountryIndex(UdbBase.SingerData.Attr(TmpId).AttrValue)
            End If
            ' Only reached when the id is in range, so IsEditTextBox is always restored after
            ' being cleared.
            IsEditTextBox = True
        End If
    End Sub

    Private Sub ComboBoxSinger1Gender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSinger1Gender.SelectedIndexChanged
        ' Any change to singer 1's gender or country rebuilds the attribute text through
        ' ChangeSinger1AttrText.
        ChangeSinger1AttrText()
    End Sub

    Private Sub ComboBoxSinger1Country_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSinger1Country.SelectedIndexChanged
        ChangeSinger1AttrText()
    End Sub

    Private Sub ComboBoxSinger2Gender_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSinger2Gender.SelectedIndexChanged
        ' Singer 2's combos rebuild the attribute text the same way through ChangeSinger2AttrText.
        ChangeSinger2AttrText()
    End Sub

    Private Sub ComboBoxSinger2Country_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSinger2Country.SelectedIndexChanged
        ChangeSinger2AttrText()
    End Sub

    ''' <summary>
    ''' Maps both combo positions to their gender and country ids, then combines them with
    ''' GetAttrValue into the attribute number shown. It does nothing while ChangeSingerControl is
    ''' filling the fields.
    ''' </summary>
    Private Sub ChangeSinger1AttrText()
        If IsEditTextBox Then
            Dim h As ComboBox = ComboBoxSinger1Gender
            Dim j As ComboBox = ComboBoxSinger1Country
            Dim GenderIndex As Integer = h.SelectedIndex
            Dim CountryIndex As Integer = j.SelectedIndex
            Dim GenderID As Integer = UdbBase.SingerData.AttrBase.GetGenderID(GenderIndex)
            ' The country id is held as UInt16 before it is passed to GetAttrValue.
            Dim CountryID As UInt16 = UdbBase.SingerData.AttrBase.GetCountryID(CountryIndex)
            Dim AttrValue As Integer = UdbBase.SingerData.AttrBase.GetAttrValue(GenderID, CountryID)
            TextBoxSinger1Attr.Text = AttrValue
        End If
    End Sub
    ''' <summary>
    ''' Does the same for singer 2, using singer 2's combos and attribute box.
    ''' </summary>
    Private Sub ChangeSinger2AttrText()
        If IsEditTextBox Then
            Dim h As ComboBox = ComboBoxSinger2Gender
            Dim j As ComboBox = ComboBoxSinger2Country
            Dim GenderIndex As Integer = h.SelectedIndex
            Dim CountryIndex As Integer = j.SelectedIndex
            Dim GenderID As Integer = UdbBase.SingerData.AttrBase.GetGenderID(GenderIndex)
            Dim CountryID As UInt16 = UdbBase.SingerData.AttrBase.GetCountryID(CountryIndex)
            Dim AttrValue As Integer = UdbBase.SingerData.AttrBase.GetAttrValue(GenderID, CountryID)
            ' The attribute box holds the number as text, converted implicitly from the integer.
            TextBoxSinger2Attr.Text = AttrValue
        End If
    End Sub

End Class
