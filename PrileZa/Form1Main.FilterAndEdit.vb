' Filters the song grid and applies edits from the edit panel to the selected songs. The filter
' handlers turn the selected filter entry into a column index through FilterIndexs. They build a
' filter string from a combo box or the filter text box and pass it to the grid for a full filter
' or a sub-filter. The apply handler reads the edit controls once. It writes them into one
' selected row after CheckChange accepts them, or into every selected row with a note per row,
' then saves with SaveUdb.
Imports JkDataView
Imports PrileZa.ModuleBase
Imports WMPLib

Partial Public Class Form1Main
    Inherits System.Windows.Forms.Form

#Region "过滤"
    Friend Sub ButtonFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilter.Click
        ' Applies the primary filter. The column index comes from FilterIndexs at the filter
        ' list's selected position, and the value comes from whichever control belongs to that
        ' column.
        Dim FilterIndex As Integer
        ' The add-songs window's filter comes here too, with its own controls of the same names.
        Dim JkDataView1 As JkDataView.JkDataView = FmControl(sender, "JkDataView1"), ListBoxFilter As ListBox = FmControl(sender, "ListBoxFilter"), TextBoxFilter As TextBox = FmControl(sender, "TextBoxFilter")
        Dim ComboBoxLangFilter As ComboBox = FmControl(sender, "ComboBoxLangFilter"), ComboBoxNdxFilter As ComboBox = FmControl(sender, "ComboBoxNdxFilter"), ComboBoxGroupsFilter As ComboBox = FmControl(sender, "ComboBoxGroupsFilter"), ComboBoxPartyFilter As ComboBox = FmControl(sender, "ComboBoxPartyFilter")
        Dim SIndex As Integer
        SIndex = ListBoxFilter.SelectedIndex
        ' Bounds-checks the list position against FilterIndexs, so a cleared selection (-1) or a
        ' list longer than the mapping does nothing instead of throwing.
        If SIndex > -1 AndAlso SIndex < FilterIndexs.Count Then
            FilterIndex = FilterIndexs.Item(SIndex)
            ' A negative entry in FilterIndexs leaves the current filter untouched. The sub-filter
            ' handler has no such check.
            If FilterIndex >= 0 Then
                Dim t As String = ""
                ' The column index is set before the string is built, and FilterAll runs only
                ' after both are assigned.
                JkDataView1.FilterColumnIndex = FilterIndex
                ' Columns 4, 6, 15 and 17 take their value from a dedicated combo box. Every other
                ' column uses the free-text box.
                Select Case FilterIndex
                    Case 4
                        t = ComboBoxLangFilter.Text.Trim
                    Case 6
                        t = ComboBoxNdxFilter.Text.Trim
                    Case 15
                        t = ComboBoxGroupsFilter.Text.Trim
                    Case 17
                        t = ComboBoxPartyFilter.Text.Trim
                    Case Else
                        ' The free text is not trimmed here; only the comma-separated pieces of
                        ' columns 9 and 7 are trimmed below.
                        t = TextBoxFilter.Text
                        If t <> "" Then
                            Select Case FilterIndex
                                Case 9, 7 '按歌名及歌手过滤时，可由逗号隔开
                                    ' Each comma-separated piece is trimmed, and empty pieces are
                                    ' dropped. A piece with no asterisk at either end is wrapped
                                    ' in asterisks, and the kept pieces are rejoined with commas.
                                    ' For example, "abc, *x, y*, , z" becomes "*abc*,*x,y*,*z*".
                                    Dim TmpStrSplit As String() = t.Split(","c)
                                    Dim TmpCount As Integer = TmpStrSplit.Length - 1
                                    Dim TmpL As Integer
                                    t = ""
                                    For TmpI As Integer = 0 To TmpCount
                                        TmpStrSplit(TmpI) = TmpStrSplit(TmpI).Trim
                                        If TmpStrSplit(TmpI) <> "" Then
                                            TmpL = TmpStrSplit(TmpI).Length
                                            ' A one-character piece other than "*" is always
                                            ' wrapped. So "a" becomes "*a*", even though the
                                            ' two-character rule below would leave a piece like
                                            ' "a*" alone.
                                            If TmpL = 1 Then
                                                If TmpStrSplit(TmpI) <> "*" Then
                                                    TmpStrSplit(TmpI) = "*" & TmpStrSplit(TmpI) & "*"
                                                Else
                                                    ' A lone "*" piece replaces the whole string with
                                                    ' "*" and skips the remaining pieces. For example,
                                                    ' "abc,*,def" yields just "*".
                                                    t = "*"
                                                    GoTo JumpOut
                                                End If
                                            ElseIf TmpL > 1 Then
                                                ' Wrapping happens only when neither end already has
                                                ' an asterisk. So "ab*" and "*ab" stay as typed, and
                                                ' "a*b" becomes "*a*b*".
                                                If TmpStrSplit(TmpI).Substring(0, 1) <> "*" AndAlso TmpStrSplit(TmpI).Substring(TmpL - 1, 1) <> "*" Then
                                                    TmpStrSplit(TmpI) = "*" & TmpStrSplit(TmpI) & "*"
                                                End If
                                            End If
                                            ' The separator is added only after the first kept
                                            ' piece, so the result never starts with a comma or
                                            ' contains empty slots.
                                            If t <> "" Then
                                                t &= ","
                                            End If
                                            t &= TmpStrSplit(TmpI)
                                        End If
                                    Next
                            End Select
                        End If
                End Select
' Both the normal path and the lone-asterisk jump arrive here, so FilterStr is always assigned
' before FilterAll runs.
JumpOut:
                JkDataView1.FilterStr = t
                JkDataView1.FilterAll()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the primary filter by setting the column index to -1, a value the filter handler
    ''' never assigns. It then reruns FilterAll and leaves FilterStr as it was.
    ''' </summary>
    Friend Sub ButtonUnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnFilter.Click
        Dim JkDataView1 As JkDataView.JkDataView = FmControl(sender, "JkDataView1")
        JkDataView1.FilterColumnIndex = -1
        JkDataView1.FilterAll()
    End Sub

    ''' <summary>
    ''' Builds the string exactly as the primary filter does, but stores it in SubFilterColumnIndex
    ''' and SubFilterStr and calls FilterSub, so it narrows the existing primary result.
    ''' </summary>
    Friend Sub ButtonFilterSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilterSub.Click
        Dim FilterIndex As Integer
        ' The add-songs window's filter comes here too, with its own controls of the same names.
        Dim JkDataView1 As JkDataView.JkDataView = FmControl(sender, "JkDataView1"), ListBoxFilter As ListBox = FmControl(sender, "ListBoxFilter"), TextBoxFilter As TextBox = FmControl(sender, "TextBoxFilter")
        Dim ComboBoxLangFilter As ComboBox = FmControl(sender, "ComboBoxLangFilter"), ComboBoxNdxFilter As ComboBox = FmControl(sender, "ComboBoxNdxFilter"), ComboBoxGroupsFilter As ComboBox = FmControl(sender, "ComboBoxGroupsFilter"), ComboBoxPartyFilter As ComboBox = FmControl(sender, "ComboBoxPartyFilter")
        Dim SIndex As Integer
        SIndex = ListBoxFilter.SelectedIndex
        If SIndex > -1 AndAlso SIndex < FilterIndexs.Count Then
            FilterIndex = FilterIndexs.Item(SIndex)
            Dim t As String = ""
            ' Unlike the primary handler, any value read from FilterIndexs is passed on here,
            ' negative entries included.
            JkDataView1.SubFilterColumnIndex = FilterIndex
            Select Case FilterIndex
                Case 4
                    t = ComboBoxLangFilter.Text.Trim
                Case 6
                    t = ComboBoxNdxFilter.Text.Trim
                Case 15
                    t = ComboBoxGroupsFilter.Text.Trim
                Case 17
                    t = ComboBoxPartyFilter.Text.Trim
                Case Else
                    t = TextBoxFilter.Text
                    If t <> "" Then
                        Select Case FilterIndex
                            ' The same wrapping rules apply as in the primary handler. For
                            ' example, "x, ab" gives "*x*,*ab*", and a lone "*" piece gives "*".
                            Case 9, 7 '按歌名及歌手过滤时，可由逗号隔开
                                Dim TmpStrSplit As String() = t.Split(","c)
                                Dim TmpCount As Integer = TmpStrSplit.Length - 1
                                Dim TmpL As Integer
                                t = ""
                                For TmpI As Integer = 0 To TmpCount
                                    TmpStrSplit(TmpI) = TmpStrSplit(TmpI).Trim
                                    If TmpStrSplit(TmpI) <> "" Then
                                        TmpL = TmpStrSplit(TmpI).Length
                                        If TmpL = 1 Then
                                            If TmpStrSplit(TmpI) <> "*" Then
                                                TmpStrSplit(TmpI) = "*" & TmpStrSplit(TmpI) & "*"
                                            Else
                                                t = "*"
                                                GoTo JumpOut
                                            End If
                                        ElseIf TmpL > 1 Then
                                            If TmpStrSplit(TmpI).Substring(0, 1) <> "*" AndAlso TmpStrSplit(TmpI).Substring(TmpL - 1, 1) <> "*" Then
                                                TmpStrSplit(TmpI) = "*" & TmpStrSplit(TmpI) & "*"
                                            End If
                                        End If
                                        If t <> "" Then
                                            t &= ","
                                        End If
                                        t &= TmpStrSplit(TmpI)
                                    End If
                                Next
                        End Select
                    End If
            End Select
' Reached both after the loop and from the lone-asterisk jump, so SubFilterStr is always set
' before FilterSub runs.
JumpOut:
            JkDataView1.SubFilterStr = t
            JkDataView1.FilterSub()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Regenerates the pinyin box from the trimmed song name only when exactly one row is selected.
    ''' With several rows selected, whatever is typed in the pinyin box is left alone.
    ''' </summary>
    Private Sub TextBoxSongName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSongName.TextChanged
        If JkDataView1.SelectedCount = 1 Then
            Dim tmpSongNamePinYin As String = ""
            ' BaseVar.PinyinIsCn chooses between GetPinYinQuick and GetPinYinTwQuick. The same
            ' flag is passed to CheckAndAddSinger when the edit is applied.
            If BaseVar.PinyinIsCn Then
                tmpSongNamePinYin = MyPinYin.GetPinYinQuick(TextBoxSongName.Text.Trim)
            Else
                tmpSongNamePinYin = MyPinYin.GetPinYinTwQuick(TextBoxSongName.Text.Trim)
            End If
            TextBoxSongNamePinYin.Text = tmpSongNamePinYin
        End If
    End Sub

    ''' <summary>
    ''' Applies the edit panel to the selected rows. It first resolves the language/index and
    ''' groups/party combo boxes into ids, using -1 for "not chosen". It then takes a single-row
    ''' path or a multi-row path, and both paths end with SaveUdb and the restoring of the UI state.
    ''' </summary>
    Private Sub FormButtonEditChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormButtonEditChange.Click
        ' Clears the player's URL before any song number change below can call ChangeFile.
        AxWindowsMediaPlayer1.URL = ""
        ' IsShowSongListRun is held False and Me.Enabled is False until the tail of the method,
        ' where both are set back together.
        IsShowSongListRun = False
        Dim TmpGenderNdx As Integer
        Dim TmpGroupsId As Integer
        Dim TmpLangId As Integer
        Dim TmpPartyId As Integer
        Dim TmpGroupsPartyId As Integer
        Dim TmpSingerId1 As Integer
        Dim TmpSingerId2 As Integer
        Dim TmpLangNdx As Integer
        Dim TmpNdxIndex As Integer
        Dim TmpGroups As Integer
        Dim TmpGroupsNdx As Integer
        Dim TmpPartyNdx As Integer
        Dim TmpSongName As String
        Dim TmpSongNamePinYin As String
        Dim TmpSelCount As Integer
        Dim TmpNewSingerName As String = ""
        TmpSelCount = JkDataView1.SelectedCount
        Dim TmpReMessage As String = ""
        Me.Enabled = False
        Dim IsSetFav As Boolean = False
        Dim IsSetProtect As Boolean = False
        Dim TmpProtect As String = ""
        Dim TmpFav As String = ""

#Region "设置收藏与保护标记"
        ' The three-state boxes decide whether a flag is written at all. Hidden or indeterminate
        ' leaves every row's value as it is, checked writes "0", and unchecked writes an empty
        ' string.
        If CheckBoxProtect.Visible AndAlso CheckBoxProtect.CheckState <> CheckState.Indeterminate Then
            IsSetProtect = True
            If CheckBoxProtect.CheckState = CheckState.Checked Then
                TmpProtect = "0"
            Else
                TmpProtect = ""
            End If
        Else
            IsSetProtect = False
        End If
        ' The same three-way rule is applied to the favourites mark.
        If CheckBoxFavorites.Visible AndAlso CheckBoxFavorites.CheckState <> CheckState.Indeterminate Then
            IsSetFav = True
            If CheckBoxFavorites.CheckState = CheckState.Checked Then
                TmpFav = "0"
            Else
                TmpFav = ""
            End If
        Else
            IsSetFav = False
        End If
#End Region

        If TmpSelCount > 0 Then
            ActInfo.Text = App.Lang.Item("SongEditing")
            Dim TmpNumber As String = TextBoxNumber.Text.Trim
            TmpGenderNdx = ComboBoxGender.SelectedIndex
            TmpNdxIndex = ComboBoxLang.SelectedIndex
            ' A language selection yields both its Id and its GroupId. The GroupId picks which
            ' list in LangNdx.Ndx is used to look up the index combo box's selection.
            If TmpNdxIndex > -1 Then
                TmpLangId = LangNdx.Lang.Item(TmpNdxIndex).Id
                TmpLangNdx = LangNdx.Lang.Item(TmpNdxIndex).GroupId
                TmpPartyNdx = ComboBoxNdx.SelectedIndex
                ' The index selection is checked against that group's Count. For example, with
                ' three entries in the group, a stale selection of 3 gives -1 instead of an
                ' out-of-range read.
                If TmpPartyNdx > -1 AndAlso TmpPartyNdx < LangNdx.Ndx.Group(TmpLangNdx).Count Then
                    TmpPartyId = LangNdx.Ndx.Group(TmpLangNdx).Item(TmpPartyNdx).Id
                Else
                    TmpPartyId = -1
                End If
            Else
                TmpLangId = -1
                TmpPartyId = -1
            End If
            TmpGroupsNdx = ComboBoxGroups.SelectedIndex
            ' The groups/party pair is resolved the same way through UdbBase.GroupsParty. Either
            ' id stays -1 when nothing valid is selected.
            If TmpGroupsNdx > -1 Then
                TmpGroupsId = UdbBase.GroupsParty.Lang.Item(TmpGroupsNdx).Id
                TmpGroups = UdbBase.GroupsParty.Lang.Item(TmpGroupsNdx).GroupId
                TmpPartyNdx = ComboBoxParty.SelectedIndex
                If TmpPartyNdx > -1 AndAlso TmpPartyNdx < UdbBase.GroupsParty.Ndx.Group(TmpGroups).Count Then
                    TmpGroupsPartyId = UdbBase.GroupsParty.Ndx.Group(TmpGroups).Item(TmpPartyNdx).Id
                Else
                    TmpGroupsPartyId = -1
                End If
            Else
                TmpGroupsId = -1
                TmpGroupsPartyId = -1
            End If

            TmpSongName = TextBoxSongName.Text.Trim
            TmpSongNamePinYin = TextBoxSongNamePinYin.Text.Trim
            If TmpSelCount = 1 Then
                Dim IsChangeSinger As Boolean = False
                Dim TmpSelIndex As Integer
                Dim TmpOType As String
                TmpSelIndex = JkDataView1.SelectIndex '得到单选时的序号
                ' The row's current number is read before anything is written, so it can be
                ' compared with the new number and given to ChangeFile as the old value.
                TmpOType = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) '原序号

                ' In the single-row path, gender, language and index always receive a concrete
                ' value: a missing selection becomes 0. Groups and party are instead left
                ' unchanged when not chosen.
                If TmpGenderNdx < 0 Then TmpGenderNdx = 0
                If TmpLangId = -1 Then TmpLangId = 0
                If TmpPartyId = -1 Then TmpPartyId = 0
                ' CheckChange returns an empty string when the input is acceptable. Otherwise
                ' nothing is written to the row and its message is shown below.
                TmpReMessage = CheckChange(TmpSelIndex, TmpNumber, TmpSongName)
                If TmpReMessage = "" Then
                    If TmpOType <> TmpNumber Then '有修改，处理音频文件
                        ' ChangeFile runs only when the number actually differs, and it runs
                        ' before the new number is written into the row.
                        ChangeFile(TmpSelIndex, TmpOType, TmpNumber)
                    End If

                    ' Automatic reshow is switched off while the cells are written. The row is
                    ' redrawn once through ReShowItem after all the writes.
                    JkDataView1.IsAutoReShowItem = False
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) = TmpNumber
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing) = TmpGenderNdx
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Name, False, Nothing) = TmpSongName
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.PinYin, False, Nothing) = TmpSongNamePinYin
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = TmpLangId
                    ' Each id column has a matching text column. It is refilled from the id
                    ' through LangNdx, so the two stay consistent.
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = LangNdx.AllDataLangId2Str(TmpLangId)
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = TmpPartyId
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = LangNdx.AllDataNdxId2Str(TmpLangId, TmpPartyId)
                    ' Groups are written only when a group is selected, and party only when a
                    ' group and a valid party are both selected.
                    If TmpGroupsId > -1 Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing) = TmpGroupsId
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.GroupsStr, False, Nothing) = UdbBase.GroupsParty.AllDataLangId2Str(TmpGroupsId)
                        If TmpGroupsPartyId > -1 Then
                            JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Party, False, Nothing) = TmpGroupsPartyId
                            JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.PartyStr, False, Nothing) = UdbBase.GroupsParty.AllDataNdxId2Str(TmpGroupsId, TmpGroupsPartyId)
                        End If
                    End If
                    If IsSetFav Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Favorites, False, Nothing) = TmpFav
                    End If

                    If IsSetProtect Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Protect, False, Nothing) = TmpProtect
                    End If
                    ' The row's stored singer ids are read so that the singer columns are
                    ' rewritten only when the resolved ids differ from them.
                    Dim TmpSinger1Id As Integer = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing)
                    Dim TmpSinger2Id As Integer = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing)

                    TextBoxSinger1PinYin.Text = TextBoxSinger1PinYin.Text.Trim
                    TextBoxSinger2PinYin.Text = TextBoxSinger2PinYin.Text.Trim

                    TextBoxSinger1Attr.Text = TextBoxSinger1Attr.Text.Trim
                    TextBoxSinger2Attr.Text = TextBoxSinger2Attr.Text.Trim
                    ' An empty or non-numeric attribute box is reset to "0", so the UInt16
                    ' conversion below receives a numeric string.
                    If TextBoxSinger1Attr.Text <> "" Then
                        If Not IsNumeric(TextBoxSinger1Attr.Text) Then TextBoxSinger1Attr.Text = "0"
                    Else
                        TextBoxSinger1Attr.Text = "0"
                    End If

                    If TextBoxSinger2Attr.Text <> "" Then
                        If Not IsNumeric(TextBoxSinger2Attr.Text) Then TextBoxSinger2Attr.Text = "0"
                    Else
                        TextBoxSinger2Attr.Text = "0"
                    End If

                    ' An empty id box means the typed name has not been matched to a singer.
                    ' CheckAndAddSinger is asked to find or add it, and a non-negative result is
                    ' also added to InputSelectList.
                    If TextBoxSinger1ID.Text = "" Then
                        TmpSingerId1 = UdbBase.SingerData.CheckAndAddSinger(TextBoxSinger1.Text, BaseVar.PinyinIsCn, TextBoxSinger1PinYin.Text, Convert.ToUInt16(TextBoxSinger1Attr.Text), 0, 0)
                        If TmpSingerId1 > -1 Then
                            InputSelectList.Items.Add(TextBoxSinger1.Text.Trim, "", TmpSingerId1, "", True)
                        End If
                    Else
                        ' A filled id box reuses that singer and overwrites its stored pinyin and
                        ' attribute value with the panel's values.
                        TmpSingerId1 = Convert.ToInt32(TextBoxSinger1ID.Text)
                        UdbBase.SingerData.PinYinTw(TmpSingerId1) = TextBoxSinger1PinYin.Text.Trim
                        UdbBase.SingerData.Attr(TmpSingerId1).AttrValue = Convert.ToUInt16(TextBoxSinger1Attr.Text)
                    End If
                    If TextBoxSinger2ID.Text = "" Then
                        TmpSingerId2 = UdbBase.SingerData.CheckAndAddSinger(TextBoxSinger2.Text, BaseVar.PinyinIsCn, TextBoxSinger2PinYin.Text, Convert.ToUInt16(TextBoxSinger2Attr.Text), 0, 0)
                        If TmpSingerId2 > -1 Then
                            InputSelectList.Add(TextBoxSinger2.Text.Trim, "", TmpSingerId2, "", True)
                        End If
                    Else
                        TmpSingerId2 = Convert.ToInt32(TextBoxSinger2ID.Text)
                        UdbBase.SingerData.PinYinTw(TmpSingerId2) = TextBoxSinger2PinYin.Text.Trim
                        UdbBase.SingerData.Attr(TmpSingerId2).AttrValue = Convert.ToUInt16(TextBoxSinger2Attr.Text)
                    End If
                    ' When only the second slot resolves, that singer moves into the first slot.
                    ' For example, ids -1 and 12 become 12 and -1, so a lone singer is always
                    ' stored as singer 1.
                    If TmpSingerId1 = -1 AndAlso TmpSingerId2 > -1 Then
                        TmpSingerId1 = TmpSingerId2
                        TmpSingerId2 = -1
                    End If
                    IsChangeSinger = False
                    If TmpSingerId1 <> TmpSinger1Id Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing) = TmpSingerId1

                        IsChangeSinger = True
                    End If
                    If TmpSingerId2 <> TmpSinger2Id Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing) = TmpSingerId2
                        IsChangeSinger = True
                    End If
                    ' The combined Singer text is rebuilt only when an id changed. It is
                    ' "name1&name2", or "name1" alone, or empty when singer 1 is -1.
                    If IsChangeSinger Then
                        If TmpSingerId1 > -1 Then
                            TmpNewSingerName = UdbBase.SingerData.Name(TmpSingerId1)
                            If TmpSingerId2 > -1 Then
                                TmpNewSingerName = TmpNewSingerName & "&" & UdbBase.SingerData.Name(TmpSingerId2)
                            End If
                        Else
                            TmpNewSingerName = ""
                        End If
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer, False, Nothing) = TmpNewSingerName
                    End If
                    JkDataView1.IsAutoReShowItem = True
                    JkDataView1.ReShowItem(TmpSelIndex)
                    ' ShowSelSongData reloads the edit panel from the updated row.
                    ShowSelSongData(TmpSelIndex)
                Else
                    MessageBox.Show(TmpReMessage, App.Lang.Item("error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            ElseIf TmpSelCount > 1 Then
                ' In the multi-row path, the singers are resolved once, before the loop, and the
                ' same ids are applied to every selected row. Fields left unchosen in the panel
                ' keep each row's own value.
                Dim IsLookInSinger As Boolean = False
                Dim IsDeleteSinger As Boolean = False
                Dim TmpIMax As Integer
                Dim TmpSelIndex As Integer
                Dim TmpType As String
                Dim TmpNewType As String
                Dim TmpOldtIndex As Integer
                Dim TmpOGender As Integer
                Dim TmpOLang As Integer
                Dim TmpONdx As Integer
                Dim TmpGender As Integer
                Dim TmpLang As Integer
                Dim TmpNdx As Integer
                Dim TmpSinger1Id As Integer
                Dim TmpSinger2Id As Integer
                Dim TmpSingerName1 As String
                Dim TmpSingerPinYin1 As String
                Dim TmpAttr1 As Integer
                Dim TmpSingerName2 As String
                Dim TmpSingerPinYin2 As String
                Dim TmpAttr2 As Integer
                Dim TmpSingerId1u As Integer = -1
                Dim TmpSingerId2u As Integer = -1

                TmpIMax = TmpSelCount - 1
                JkDataView1.IsAutoReShowItem = False
                TmpSingerPinYin1 = TextBoxSinger1PinYin.Text.Trim
                TmpSingerPinYin2 = TextBoxSinger2PinYin.Text.Trim
                TextBoxSinger1Attr.Text = TextBoxSinger1Attr.Text.Trim
                TextBoxSinger2Attr.Text = TextBoxSinger2Attr.Text.Trim
                ' The same attribute clean-up as the single-row path is used, and the results are
                ' converted once into TmpAttr1 and TmpAttr2.
                If TextBoxSinger1Attr.Text <> "" Then
                    If Not IsNumeric(TextBoxSinger1Attr.Text) Then TextBoxSinger1Attr.Text = "0"
                Else
                    TextBoxSinger1Attr.Text = "0"
                End If

                If TextBoxSinger2Attr.Text <> "" Then
                    If Not IsNumeric(TextBoxSinger2Attr.Text) Then TextBoxSinger2Attr.Text = "0"
                Else
                    TextBoxSinger2Attr.Text = "0"
                End If
                TmpAttr1 = Convert.ToUInt16(TextBoxSinger1Attr.Text)
                TmpAttr2 = Convert.ToUInt16(TextBoxSinger2Attr.Text)

                TmpSingerId1 = -1
                TmpSingerId2 = -1
                TextBoxSinger1ID.Text = TextBoxSinger1ID.Text.Trim
                TextBoxSinger2ID.Text = TextBoxSinger2ID.Text.Trim
                ' Id boxes are used only when numeric. Otherwise the id stays -1 and the typed
                ' name is resolved through CheckAndAddSinger.
                If IsNumeric(TextBoxSinger1ID.Text) Then
                    TmpSingerId1 = Convert.ToInt32(TextBoxSinger1ID.Text)
                End If
                If IsNumeric(TextBoxSinger2ID.Text) Then
                    TmpSingerId2 = Convert.ToInt32(TextBoxSinger2ID.Text)
                End If
                TmpSingerName1 = TextBoxSinger1.Text.Trim
                TmpSingerName2 = TextBoxSinger2.Text.Trim
                ' Singers are touched only if a name is typed or the erase box is checked. Both
                ' names empty with erase checked sets IsDeleteSinger, which clears the singers of
                ' every selected row.
                If TmpSingerName1 = "" AndAlso TmpSingerName2 = "" AndAlso Not Form1CheckBoxEraseSinger.Checked Then
                Else
                    IsLookInSinger = True
                    If TmpSingerName1 = "" AndAlso TmpSingerName2 = "" Then
                        IsDeleteSinger = True
                    End If
                End If
                If IsDeleteSinger Then
                    TmpSingerId1u = -1
                    TmpSingerId2u = -1
                Else
                    If TmpSingerId1 < 0 Then
                        TmpSingerId1u = UdbBase.SingerData.CheckAndAddSinger(TmpSingerName1, BaseVar.PinyinIsCn, TmpSingerPinYin1, CUShort(TmpAttr1), 0, 0)
                        If TmpSingerId1u >= 0 Then InputSelectList.Items.Add(TmpSingerName1.Trim, "", TmpSingerId1u, "", True)
                    Else
                        TmpSingerId1u = TmpSingerId1
                        UdbBase.SingerData.PinYinTw(TmpSingerId1u) = TmpSingerPinYin1
                        UdbBase.SingerData.Attr(TmpSingerId1u).AttrValue = CUShort(TmpAttr1)
                    End If
                    If TmpSingerId2 < 0 Then
                        TmpSingerId2u = UdbBase.SingerData.CheckAndAddSinger(TmpSingerName2, BaseVar.PinyinIsCn, TmpSingerPinYin2, CUShort(TmpAttr2), 0, 0)
                        If TmpSingerId2u >= 0 Then InputSelectList.Items.Add(TmpSingerName2.Trim, "", TmpSingerId2u, "", True)
                    Else
                        TmpSingerId2u = TmpSingerId2
                        UdbBase.SingerData.PinYinTw(TmpSingerId2) = TmpSingerPinYin2
                        UdbBase.SingerData.Attr(TmpSingerId2).AttrValue = CUShort(TmpAttr2)
                    End If
                    ' As in the single-row path, a lone second singer is moved into the first
                    ' slot.
                    If TmpSingerId1u = -1 AndAlso TmpSingerId2u > -1 Then
                        TmpSingerId1u = TmpSingerId2u
                        TmpSingerId2u = -1
                    End If
                End If

                ' The progress bar runs from 0 to the last selection position, so for 2500
                ' selected rows its Maximum is 2499.
                ProgressBarAct.Minimum = 0
                ProgressBarAct.Value = 0
                ProgressBarAct.Maximum = TmpIMax
                ProgressBarAct.Visible = True
                ActInfo.Text = " 0 / " & TmpIMax.ToString
                My.Application.DoEvents()
                Dim TmpActI As Integer = 0

                For TmpIndex As Integer = 0 To TmpIMax
                    ' The UI is refreshed about once per thousand rows. With TmpActI at 0, the
                    ' first refresh happens at index 1000 and the next at 2000, and DoEvents lets
                    ' the disabled form repaint in between.
                    If TmpActI < TmpIndex - 999 Then
                        TmpActI = TmpIndex
                        ProgressBarAct.Value = TmpIndex
                        ActInfo.Text = TmpIndex.ToString & " / " & TmpIMax.ToString
                        My.Application.DoEvents()
                    End If
                    ' TmpReMessage is cleared for each row, so the Note written at the end of the
                    ' loop holds only that row's problems, or nothing.
                    TmpReMessage = ""
                    TmpSelIndex = JkDataView1.SelectIndices(TmpIndex)
                    TmpType = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing)
                    TmpOGender = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing)
                    TmpOLang = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing)
                    TmpONdx = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing)
                    TmpSinger1Id = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing)
                    TmpSinger2Id = JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing)

                    ' When a number is typed, each row takes the current TmpNumber, and TmpNumber
                    ' is then replaced by MyStr.AddNumeric of itself for the next row. An empty
                    ' box keeps every row's own number.
                    If TmpNumber <> "" Then
                        TmpNewType = TmpNumber
                        TmpNumber = MyStr.AddNumeric(TmpNumber)
                    Else
                        TmpNewType = TmpType
                    End If
                    If TmpType <> TmpNewType Then
                        ' The new number is searched for across the whole Number column. A match
                        ' adds InputNumberIsHave to this row's note and leaves its number and file
                        ' unchanged.
                        TmpOldtIndex = Array.IndexOf(JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number), TmpNewType)
                        If TmpOldtIndex <> -1 Then
                            TmpReMessage &= App.Lang.Item("InputNumberIsHave") & ","
                        Else
                            JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) = TmpNewType '显示
                            ' ChangeFile is given the row's old number and the new one, after the
                            ' new number has been written into the row.
                            ChangeFile(TmpSelIndex, TmpType, TmpNewType)
                        End If
                    End If

                    ' 对“性别”、“语言/方言/地区”、“年份/分类”、“明日社/原创群星”进行修改，
                    If TmpGenderNdx >= 0 Then
                        TmpGender = TmpGenderNdx
                    Else
                        TmpGender = TmpOGender
                    End If
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing) = TmpGender
                    ' A language chosen without an index keeps the row's old index when it is
                    ' below the new group's entry count, and otherwise uses 0. For example, an old
                    ' index of 5 with three entries becomes 0, while an old index of 2 is kept.
                    If TmpLangId > -1 Then
                        If TmpLangId > -1 Then
                            TmpLang = TmpLangId
                            TmpNdx = TmpPartyId
                            If TmpPartyId = -1 Then
                                If TmpONdx < LangNdx.Ndx.Group(LangNdx.Lang.Item(LangNdx.AllDataLangId2Index(TmpLang)).GroupId).Count Then
                                    TmpNdx = TmpONdx
                                Else
                                    TmpNdx = 0
                                End If
                            End If
                        End If
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = TmpLang
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = TmpNdx
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = LangNdx.AllDataLangId2Str(TmpLang)
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = LangNdx.AllDataNdxId2Str(TmpLang, TmpNdx)
                    End If
                    ' Groups and party follow the single-row rules and are written only when
                    ' selected.
                    If TmpGroupsId > -1 Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing) = TmpGroupsId
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.GroupsStr, False, Nothing) = UdbBase.GroupsParty.AllDataLangId2Str(TmpGroupsId)
                        If TmpGroupsPartyId > -1 Then
                            JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Party, False, Nothing) = TmpGroupsPartyId
                            JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.PartyStr, False, Nothing) = UdbBase.GroupsParty.AllDataNdxId2Str(TmpGroupsId, TmpGroupsPartyId)
                        End If
                    End If

                    If IsSetFav Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Favorites, False, Nothing) = TmpFav
                    End If
                    If IsSetProtect Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Protect, False, Nothing) = TmpProtect
                    End If

                    ' When singers are applied, both id columns are overwritten even if unchanged,
                    ' and the Singer text is rebuilt from the shared ids.
                    If IsLookInSinger Then
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing) = TmpSingerId1u
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing) = TmpSingerId2u
                        If TmpSingerId1u > -1 Then
                            TmpNewSingerName = UdbBase.SingerData.Name(TmpSingerId1u)
                            If TmpSingerId2u > -1 Then
                                TmpNewSingerName = TmpNewSingerName & "&" & UdbBase.SingerData.Name(TmpSingerId2u)
                            End If
                        Else
                            TmpNewSingerName = ""
                        End If
                        JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Singer, False, Nothing) = TmpNewSingerName
                    End If
                    ' The note is written on every row, so a row without problems has any earlier
                    ' note cleared.
                    JkDataView1.Item(TmpSelIndex, ClassColumnIndex.ColumnIndexType.Note, False, Nothing) = TmpReMessage
                Next
                JkDataView1.IsAutoReShowItem = True
                ' Automatic reshow is restored and the whole view is redrawn once after the loop,
                ' instead of row by row.
                JkDataView1.ReShowView(False) '刷新所有显示的数据
            End If
            ActInfo.Text = ""
            ' Runs after either branch, including when the single-row check rejected the edit and
            ' nothing was written.
            SaveUdb(ClassUdbBase.EnumOutPutSortType.None)
        Else
            MessageBox.Show(App.Lang.Item("NoSelectSingerType"), App.Lang.Item("error"), MessageBoxButtons.OK)
        End If
        ' Reached on both the edit path and the empty-selection path. It hides the progress bar,
        ' re-enables the form and sets IsShowSongListRun back before CheckEditEnable runs.
        ActInfo.Text = ""
        ProgressBarAct.Visible = False
        Me.Enabled = True
        IsShowSongListRun = True
        CheckEditEnable()
    End Sub

    ''' <summary>
    ''' 检查更改时可能出现的错误
    ''' </summary>
    Private Function CheckChange(ByVal TmpIndex As Integer, ByVal TmpChangeNumber As String, ByVal TmpChangeSongName As String) As String
        ' Collects every problem at once, each on its own line, and returns an empty string when
        ' none are found. For example, an empty number together with an empty name gives two
        ' lines.
        Dim TmpMsg As String = ""
        Dim TmpOldtIndex As Integer = 0
        ' The row's current number is used only to decide whether the duplicate search is needed.
        Dim TmpOType As String = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing)
        '对于所有的歌曲，不允许更改后的序号为空；长度不得超过六个字符；数字序号应为整数。
        If TmpChangeNumber = "" Then
            ' The number is required. A non-empty number is rejected if it is longer than six
            ' characters or if IsNumeric refuses it. For example, "1234567" fails on length and
            ' "12a" fails as non-numeric.
            TmpMsg &= App.Lang.Item("NoInputNumber") & vbCrLf
        ElseIf TmpChangeNumber.Length > 6 OrElse Not IsNumeric(TmpChangeNumber) Then
            TmpMsg &= App.Lang.Item("songnumber") & App.Lang.Item("error") & vbCrLf
        End If

        ' Keeping the same number is never reported as a duplicate, because the search only runs
        ' when the number changes. For example, changing "1001" to "1002" while another row holds
        ' "1002" is reported.
        If TmpOType <> TmpChangeNumber Then
            TmpOldtIndex = Array.IndexOf(JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number), TmpChangeNumber)

            If TmpOldtIndex <> -1 Then
                TmpMsg &= App.Lang.Item("InputNumberIsHave") & vbCrLf
            End If
        End If

        ' An empty name is reported here. The length check below still runs for every name.
        If TmpChangeSongName = "" Then
            TmpMsg &= App.Lang.Item("NoInputSongName") & vbCrLf
        End If
        ' The name length is limited by UdbBase.SongNameMaxLen.
        If TmpChangeSongName.Length > UdbBase.SongNameMaxLen Then
            TmpMsg &= App.Lang.Item("ChengeFileNameTooLength") & vbCrLf
        End If
        ' The caller treats any non-empty result as a rejection and shows it in a message box.
        Return TmpMsg
    End Function

End Class
