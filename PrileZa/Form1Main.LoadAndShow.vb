' Loads a song library from the chosen drive into the JkDataView grid one column at a time, then
' keeps the editing panel in step with the grid's selection. LoadUdb ends by rebuilding the singer
' input list and calling CheckEditEnable. CheckEditEnable clears the editors, shows a mixed state
' for several rows, or passes a single row to ShowSelSongData. ShowSelSongData reads that row's
' cells, looks for a playable MPG or DVD file under SelectHD, and sets the paired language/Ndx and
' groups/party combos, filling the first of each pair before the second. SelectHD holds the loaded
' drive root, or "" when no library was recognised, and the date/ranking loader checks it before
' doing anything. The filter and alike-name handlers also serve another window, whose controls
' FmControl finds by name on the sender's own form.
Partial Public Class Form1Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid from the library on the drive selected in Form1ListBoxHd. If no valid
    ''' drive is selected, the grid is still emptied and SetMeText still runs, but nothing is
    ''' loaded.
    ''' </summary>
    Private Sub LoadUdb()
        ' With the form disabled, the DoEvents call below can repaint the status text without the
        ' user being able to start another action partway through the load.
        Me.Enabled = False
        Me.Form1MenuTransform4Menu.Enabled = False
        Me.Form1MenuTransform8Menu.Enabled = False
        ' The grid is emptied before the drive check, so an invalid selection leaves an empty grid
        ' rather than the previous library.
        JkDataView1.RemoveAllItem()
        ' SelectedIndex is -1 when nothing is chosen, and it must also fall below
        ' App.Drive.DriveCount before Data() is indexed with it.
        If Me.Form1ListBoxHd.SelectedIndex >= 0 AndAlso Me.Form1ListBoxHd.SelectedIndex < App.Drive.DriveCount Then
            ActInfo.Text = App.Lang("SonglistLoading")
            ' Lets the loading message paint before the load, which blocks the UI thread.
            My.Application.DoEvents()
            Dim tmpLoadData As New ClassLoadUDBSongList
            tmpLoadData.Drive = App.AddPath(App.Drive.Data(Me.Form1ListBoxHd.SelectedIndex).Name) & UdbBase.UdbFilePath
            Dim tmpSongType As New ClassSongDataType
            ' Fills tmpSongType's column arrays and UdbBase.SingerData, and returns the detected
            ' format, which is kept in UdbBase.UdbFormat for the rest of the program.
            UdbBase.UdbFormat = tmpLoadData.LoadUdb(tmpSongType, UdbBase.SingerData, False, tmpLoadData.Drive, True, False)
            ' Format None means no library was recognised, so SelectHD is set to "" and
            ' ToolStripMenuItemLoad_Click will exit at once.
            If UdbBase.UdbFormat = ClassUdbSongType.UdbFormatType.None Then
                SelectHD = ""
            Else
                SelectHD = App.AddPath(App.Drive.Data(Me.Form1ListBoxHd.SelectedIndex).Name)
                ' With zero songs the columns are left unassigned, and the grid stays as
                ' RemoveAllItem left it.
                If tmpSongType.SongCount > 0 Then
                    ' Each assignment replaces a whole column with one of tmpSongType's arrays.
                    ' The arrays run in parallel, so index i in every column belongs to the same
                    ' song, and ShowSelSongData depends on this when it reads one row across all
                    ' columns.
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Groups) = tmpSongType.Groups
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Party) = tmpSongType.Party
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.GroupsStr) = tmpSongType.GroupsStr
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PartyStr) = tmpSongType.PartyStr
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.RecordVolume) = tmpSongType.RecordVolume
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.NewDate) = tmpSongType.SongNewDate
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Favorites) = tmpSongType.SongFavorites
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Gender) = tmpSongType.SongGender
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Lang) = tmpSongType.SongLang
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.LangStr) = tmpSongType.SongLangStr
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Ndx) = tmpSongType.SongNdx
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.NdxStr) = tmpSongType.SongNdxStr
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number) = tmpSongType.SongNumber
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.DirPath) = tmpSongType.SongFilePath
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FilePath) = tmpSongType.SongFilePathName
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer) = tmpSongType.SongSinger
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer1Index) = tmpSongType.SongSinger1Index
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer2Index) = tmpSongType.SongSinger2Index
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Name) = tmpSongType.SongName
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PinYin) = tmpSongType.SongNamePH
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FileTypeId) = tmpSongType.SongFileTypeId
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FileTypeIdStr) = tmpSongType.SongFileTypeIdStr
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FileHave) = tmpSongType.SongFileIsHave
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Protect) = tmpSongType.SongProtect
                    JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Hot) = tmpSongType.SongHot
                End If
            End If
            ' RowAllCount counts every loaded row and RowCount only the rows currently shown; the
            ' selected count restarts at 0 because the grid was rebuilt.
            Form1SongCountValue.Text = JkDataView1.RowAllCount
            Form1SongShowCountValue.Text = JkDataView1.RowCount
            Form1SelectSongCountValue.Text = 0
            ' The singer list must be rebuilt after LoadUdb has replaced UdbBase.SingerData, and
            ' only then can CheckEditEnable refresh the editors for whatever selection the grid
            ' now reports.
            ChangeInputSelectListData()
            CheckEditEnable()
            ActInfo.Text = ""
        End If
        ' Runs whether or not a drive was loaded, so the title reflects the new state either way.
        SetMeText()
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Fills InputSelectList with the loaded singers: display names, upper-case names for matching,
    ''' and a parallel array that maps each entry back to its index in UdbBase.SingerData.
    ''' </summary>
    Public Sub ChangeInputSelectListData()
        ' With no singers the list is left empty.
        InputSelectList.Items.RemoveAll()
        If UdbBase.SingerData.Count > 0 Then
            ' An identity map, since entries are added in SingerData order: with three singers
            ' SelIndex is {0, 1, 2}.
            Dim SelIndex(UdbBase.SingerData.Count - 1) As Int32
            For Index As Int32 = 0 To UdbBase.SingerData.Count - 1
                SelIndex(Index) = Index
            Next
            InputSelectList.Items.AddRange(UdbBase.SingerData.Name, UdbBase.SingerData.NameUpper, Nothing, SelIndex, True)
        End If
    End Sub
    ''' <summary>
    ''' TmpIndex is a row position in the shown view, checked against RowCount rather than
    ''' RowAllCount. An out-of-range value changes nothing, so the editors keep their old contents.
    ''' </summary>
    Private Sub ShowSelSongData(ByVal TmpIndex As Int32)
        If TmpIndex >= 0 AndAlso TmpIndex < JkDataView1.RowCount Then

            Dim FileCount As Int32
            Dim TmpFile As String
            Dim FileTypeLen As Int32
            Dim TmpFileTypeId As Int32
            Dim FilePathName() As String
            Dim TmpValueStr As String
            Dim TmpPath As String
            Dim TmpDefExtension As String
            Dim TmpFilePathTools As ClassFilePathTools
            Dim TmpGroupsID As Int32
            Dim TmpGroupsIndex As Int32
            Dim TmpNdxType As Int32
            Dim TmpPartyID As Int32
            Dim TmpPartyIndex As Int32
            Dim TmpNdxIndex As Int32
            Dim TmpSingerIndex As Int32
            Dim TmpFileTypeData As ClassElriliaSongTypeItem

            TmpValueStr = ""
            TmpPath = ""
            ' For now TmpGroupsID holds the row's FileTypeId. TypeIdToClassType turns it into the
            ' MPG and DVD entries whose IsHave flags are read below, and the variable is reused
            ' later for the Groups id.
            TmpGroupsID = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.FileTypeId, True, Nothing)
            ToolStripStatusLabelFilePath.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.DirPath, False, Nothing)
            ' TextBoxNumber has to be filled before the file search, because GetFilePathStr takes
            ' the song number from TextBoxNumber.Text.
            TextBoxNumber.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Number, False, Nothing)
            TmpFilePathTools = New ClassFilePathTools
            TmpFile = ""
            UdbBase.SongFileType.TypeIdToClassType(TmpGroupsID, True)
            ' Songs of neither type skip the search, so TmpFile stays "" and the player is
            ' cleared.
            If UdbBase.SongFileType.MPG.IsHave = True OrElse UdbBase.SongFileType.DVD.IsHave = True Then
                FileCount = 0
                ' Pass 0 searches with the MPG entry and pass 1 with the DVD entry. Both passes
                ' run whenever either flag is set. Because the DVD pass comes second, a DVD match
                ' replaces an MPG match.
                While FileCount <= 1
                    If FileCount = 0 Then
                        TmpFileTypeData = UdbBase.SongFileType.MPG
                    Else
                        TmpFileTypeData = UdbBase.SongFileType.DVD
                    End If
                    ' Only the first listed extension counts; it is upper-cased and given a
                    ' leading dot, so "mpg" becomes ".MPG". FileExtension(0) must be non-empty for
                    ' Substring(0, 1) to succeed.
                    TmpDefExtension = TmpFileTypeData.FileExtension(0).ToUpper
                    If TmpDefExtension.Substring(0, 1) <> "." Then TmpDefExtension = "." & TmpDefExtension
                    ' Candidates are searched under the drive's Songs folder and returned as one
                    ' string separated by vbNewLine; "" means there are none.
                    TmpPath = UdbBase.SongFileType.GetFilePathStr(SelectHD & "Songs", TextBoxNumber.Text, TmpFileTypeData.ID, False)
                    If TmpPath <> "" Then
                        FilePathName = Split(TmpPath, vbNewLine)
                        For FileTypeLen = 0 To FilePathName.Length - 1
                            TmpFilePathTools.FileFullName = FilePathName(FileTypeLen)
                            ' Both sides are upper-cased, so "x.mpg" matches ".MPG". When several
                            ' candidates match, the last one wins.
                            If TmpFilePathTools.FileExtension.ToUpper = TmpDefExtension Then
                                TmpFile = FilePathName(FileTypeLen)
                            End If
                        Next
                    End If
                    FileCount = FileCount + 1
                End While
            End If
            ' URL is assigned only when it differs, so selecting the same song again does not
            ' reload it; assigning "" clears the player.
            If AxWindowsMediaPlayer1.URL <> TmpFile Then AxWindowsMediaPlayer1.URL = TmpFile
            If TmpFile <> "" Then
                PanelShowMediaPlay.Enabled = True
            Else
                PanelShowMediaPlay.Enabled = False
            End If
            ' A numeric gender string becomes the combo position directly, so "2" selects index 2.
            ' A blank or non-numeric value falls back to index 0.
            TmpValueStr = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing)
            If TmpValueStr <> "" AndAlso IsNumeric(TmpValueStr) Then
                ComboBoxGender.SelectedIndex = Convert.ToInt16(TmpValueStr)
            Else
                ComboBoxGender.SelectedIndex = 0
            End If
            ' The language is set first because the Ndx list depends on it. ChangeLangToNdx is
            ' also called directly because SelectedIndexChanged does not fire when the index is
            ' already the same, and the Ndx list would then stay stale.
            TmpNdxType = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing)
            TmpNdxIndex = LangNdx.AllDataLangId2Index(TmpNdxType)
            ComboBoxLang.SelectedIndex = TmpNdxIndex
            ChangeLangToNdx()
            ' Despite their names, TmpFileTypeId holds the row's Ndx id here and TmpSingerIndex
            ' holds that id's position in the Ndx combo, looked up within the row's language.
            TmpFileTypeId = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing)
            TmpSingerIndex = LangNdx.AllDataNdxId2Index(TmpNdxType, TmpFileTypeId)
            ' The Ndx list was just rebuilt with nothing selected, so a position outside it leaves
            ' the Ndx combo blank.
            If TmpSingerIndex > -1 AndAlso TmpSingerIndex < ComboBoxNdx.Items.Count Then
                ComboBoxNdx.SelectedIndex = TmpSingerIndex
            End If
            ' Groups and party follow the same two-step order as language and Ndx, using
            ' UdbBase.GroupsParty, which has the same Lang/Ndx layout as LangNdx.
            TmpGroupsID = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing)
            TmpGroupsIndex = UdbBase.GroupsParty.AllDataLangId2Index(TmpGroupsID)
            ComboBoxGroups.SelectedIndex = TmpGroupsIndex
            ChangeGroupsToParty()
            TmpPartyID = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Party, False, Nothing)
            TmpPartyIndex = UdbBase.GroupsParty.AllDataNdxId2Index(TmpGroupsID, TmpPartyID)
            If TmpPartyIndex > -1 AndAlso TmpPartyIndex < ComboBoxParty.Items.Count Then
                ComboBoxParty.SelectedIndex = TmpPartyIndex
            End If
            TextBoxSongName.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Name, False, Nothing)
            TextBoxSongNamePinYin.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.PinYin, False, Nothing)
            ' Any value that is not blank after trimming counts as favourite; an empty or
            ' whitespace cell unchecks the box. Protect below follows the same rule.
            TmpValueStr = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Favorites, True, "")
            TmpValueStr = TmpValueStr.Trim
            If TmpValueStr <> "" Then
                CheckBoxFavorites.CheckState = CheckState.Checked
            Else
                CheckBoxFavorites.CheckState = CheckState.Unchecked
            End If
            TmpValueStr = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Protect, True, "")
            TmpValueStr = TmpValueStr.Trim
            If TmpValueStr <> "" Then
                CheckBoxProtect.CheckState = CheckState.Checked
            Else
                CheckBoxProtect.CheckState = CheckState.Unchecked
            End If
            ' A singer index of -1, which is also the default for an empty cell, means no first
            ' singer. Any other value indexes the UdbBase.SingerData arrays directly.
            TmpSingerIndex = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, True, -1)
            If TmpSingerIndex >= 0 Then
                TextBoxSinger1.Text = UdbBase.SingerData.Name(TmpSingerIndex)
                TextBoxSinger1Attr.Text = UdbBase.SingerData.Attr(TmpSingerIndex).AttrValue
                TextBoxSinger1PinYin.Text = UdbBase.SingerData.PinYinTw(TmpSingerIndex)
                ' The ID box shows the singer's position in SingerData, not a separate identifier.
                TextBoxSinger1ID.Text = TmpSingerIndex
                ' The gender and country positions are both derived from the singer's AttrValue by
                ' AttrBase.
                ComboBoxSinger1Gender.SelectedIndex = UdbBase.SingerData.AttrBase.GetGenderIndex(UdbBase.SingerData.Attr(TmpSingerIndex).AttrValue)
                ComboBoxSinger1Country.SelectedIndex = UdbBase.SingerData.AttrBase.GetCountryIndex(UdbBase.SingerData.Attr(TmpSingerIndex).AttrValue)
            Else
                TextBoxSinger1.Text = ""
                TextBoxSinger1Attr.Text = ""
                TextBoxSinger1PinYin.Text = ""
                TextBoxSinger1ID.Text = ""
                ComboBoxSinger1Gender.SelectedIndex = -1
                ComboBoxSinger1Country.SelectedIndex = -1
            End If
            ' The second singer is filled the same way as the first, from the Singer2Index column.
            TmpSingerIndex = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, True, -1)
            If TmpSingerIndex >= 0 Then
                TextBoxSinger2.Text = UdbBase.SingerData.Name(TmpSingerIndex)
                TextBoxSinger2Attr.Text = UdbBase.SingerData.Attr(TmpSingerIndex).AttrValue
                TextBoxSinger2PinYin.Text = UdbBase.SingerData.PinYinTw(TmpSingerIndex)
                TextBoxSinger2ID.Text = TmpSingerIndex
                ComboBoxSinger2Gender.SelectedIndex = UdbBase.SingerData.AttrBase.GetGenderIndex(UdbBase.SingerData.Attr(TmpSingerIndex).AttrValue)
                ComboBoxSinger2Country.SelectedIndex = UdbBase.SingerData.AttrBase.GetCountryIndex(UdbBase.SingerData.Attr(TmpSingerIndex).AttrValue)
            Else
                TextBoxSinger2.Text = ""
                TextBoxSinger2Attr.Text = ""
                TextBoxSinger2PinYin.Text = ""
                TextBoxSinger2ID.Text = ""
                ComboBoxSinger2Gender.SelectedIndex = -1
                ComboBoxSinger2Country.SelectedIndex = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Puts the editing panel into one of three states based on the selection. With one row,
    ''' everything is editable and filled from that row. With several rows, only the shared flags
    ''' stay editable and the per-song fields are blanked. With no rows, everything is cleared and
    ''' the flags are disabled.
    ''' </summary>
    Private Sub CheckEditEnable()
        Dim CurTabIndex As Int32
        ' The panel needs both a selection and at least one shown row.
        If JkDataView1.SelectedCount > 0 AndAlso JkDataView1.RowCount > 0 Then
            CheckBoxFavorites.Enabled = True
            CheckBoxProtect.Enabled = True
            If JkDataView1.SelectedCount = 1 Then
                TextBoxSongName.Enabled = True
                TextBoxSongNamePinYin.Enabled = True
                ' SelectIndex is passed on as the shown-row position that ShowSelSongData expects.
                CurTabIndex = JkDataView1.SelectIndex
                ' Erase-singer and song-join only apply to a multiple selection, so they are
                ' hidden or disabled here and turned back on in the Else branch.
                Form1CheckBoxEraseSinger.Visible = False
                Form1CheckBoxEraseSinger.Checked = False
                ButtonSongJoin.Enabled = False
                ShowSelSongData(CurTabIndex)
            Else
                PanelShowMediaPlay.Enabled = False
                TextBoxSongName.Enabled = False
                TextBoxSongNamePinYin.Enabled = False
                ButtonSongJoin.Enabled = True
                TextBoxNumber.Text = ""
                TextBoxSongName.Text = ""
                TextBoxSongNamePinYin.Text = ""
                ComboBoxGender.SelectedIndex = -1
                ComboBoxLang.SelectedIndex = -1
                ' The Ndx items are removed, not just deselected, because they belong to a single
                ' language and no one language applies to several rows.
                ComboBoxNdx.Items.Clear()
                ComboBoxNdx.Text = ""
                ComboBoxNdx.SelectedIndex = -1
                ComboBoxParty.Text = ""
                ComboBoxGroups.Text = ""
                ComboBoxParty.SelectedIndex = -1
                ComboBoxGroups.SelectedIndex = -1
                TextBoxSinger1.Text = ""
                TextBoxSinger1Attr.Text = ""
                TextBoxSinger1PinYin.Text = ""
                TextBoxSinger1ID.Text = ""

                TextBoxSinger2.Text = ""
                TextBoxSinger2Attr.Text = ""
                TextBoxSinger2PinYin.Text = ""
                TextBoxSinger2ID.Text = ""

                ComboBoxSinger1Gender.SelectedIndex = -1
                ComboBoxSinger1Country.SelectedIndex = -1
                ComboBoxSinger2Gender.SelectedIndex = -1
                ComboBoxSinger2Country.SelectedIndex = -1
                Form1CheckBoxEraseSinger.Visible = True
                ToolStripStatusLabelFilePath.Text = "  "
                ' Indeterminate marks that the selected rows may differ in these flags, while
                ' leaving the boxes enabled.
                CheckBoxFavorites.CheckState = CheckState.Indeterminate
                CheckBoxProtect.CheckState = CheckState.Indeterminate
            End If
            ' Holds the grid's SelectIndex for both the single and the multiple case.
            ToolStripStatusLabelSelIndexVal.Text = JkDataView1.SelectIndex
        Else
            ' Nothing is selected or shown: every field is cleared and the flag boxes and player
            ' panel are disabled.
            ToolStripStatusLabelSelIndexVal.Text = ""
            ToolStripStatusLabelFilePath.Text = ""
            TextBoxNumber.Text = ""
            ComboBoxGender.SelectedIndex = -1
            ComboBoxLang.SelectedIndex = -1
            ComboBoxNdx.SelectedIndex = -1
            ComboBoxParty.Text = ""
            ComboBoxGroups.Text = ""
            ComboBoxParty.SelectedIndex = -1
            ComboBoxGroups.SelectedIndex = -1
            TextBoxSongName.Text = ""
            TextBoxSongNamePinYin.Text = ""
            TextBoxSinger1.Text = ""
            TextBoxSinger1Attr.Text = ""
            TextBoxSinger1PinYin.Text = ""
            TextBoxSinger1ID.Text = ""
            TextBoxSinger2.Text = ""
            TextBoxSinger2Attr.Text = ""
            TextBoxSinger2PinYin.Text = ""
            TextBoxSinger2ID.Text = ""
            ComboBoxSinger1Gender.SelectedIndex = -1
            ComboBoxSinger1Country.SelectedIndex = -1
            ComboBoxSinger2Gender.SelectedIndex = -1
            ComboBoxSinger2Country.SelectedIndex = -1
            CheckBoxProtect.Enabled = False
            CheckBoxFavorites.Enabled = False
            PanelShowMediaPlay.Enabled = False
        End If
    End Sub
    Private Sub Form1ComboBoxLang_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLang.SelectedIndexChanged
        ChangeLangToNdx()
    End Sub
    ''' <summary>
    ''' Rebuilds the Ndx combo from the chosen language: the combo position picks a LangNdx.Lang
    ''' item, and that item's GroupId picks the group of strings in LangNdx.Ndx. The combo is
    ''' cleared first, so it always ends with nothing selected, and callers must select afterwards.
    ''' </summary>
    Private Sub ChangeLangToNdx()
        Dim ChangeIndex As Int32
        Dim TmpIndex As Int32
        ComboBoxNdx.Items.Clear()
        ComboBoxNdx.Text = ""
        ChangeIndex = ComboBoxLang.SelectedIndex
        ' The combo position is used directly as an index into LangNdx.Lang, so the combo's items
        ' must be in the same order as that list.
        If ChangeIndex > -1 AndAlso ChangeIndex < LangNdx.Lang.Count Then
            TmpIndex = LangNdx.Lang.Item(ChangeIndex).GroupId
            ' A group id outside the range bounded by Ndx.GroupCount leaves the list empty.
            If TmpIndex > -1 AndAlso TmpIndex < LangNdx.Ndx.GroupCount Then
                ComboBoxNdx.Items.AddRange(LangNdx.Ndx.GetAllStr(TmpIndex))
            End If
        End If
    End Sub
    Private Sub ComboBoxGroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGroups.SelectedIndexChanged
        ChangeGroupsToParty()
    End Sub
    ''' <summary>
    ''' Does the same for groups and party, reading UdbBase.GroupsParty instead of LangNdx. An
    ''' out-of-range GroupId leaves the party list empty.
    ''' </summary>
    Private Sub ChangeGroupsToParty()
        Dim ChangeIndex As Int32
        Dim TmpIndex As Int32
        ComboBoxParty.Items.Clear()
        ComboBoxParty.Text = ""
        ChangeIndex = ComboBoxGroups.SelectedIndex
        If ChangeIndex > -1 AndAlso ChangeIndex < UdbBase.GroupsParty.Lang.Count Then
            TmpIndex = UdbBase.GroupsParty.Lang.Item(ChangeIndex).GroupId
            If TmpIndex > -1 AndAlso TmpIndex < UdbBase.GroupsParty.Ndx.GroupCount Then
                ComboBoxParty.Items.AddRange(UdbBase.GroupsParty.Ndx.GetAllStr(TmpIndex))
            End If
        End If
    End Sub
    Private Sub ButtonMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMemory.Click
        JkDataView1.ShowItemMemory()
        ' App.Lang looks up the status text by its English key.
        ActInfo.Text = App.Lang("The song tabulation has already been remembered at present")
    End Sub

    Private Sub ButtonRMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRMemory.Click
        JkDataView1.ShowItemReturnMemory()
        ActInfo.Text = App.Lang("The song tabulation had already reduced memory until last time")
    End Sub
    ''' <summary>
    ''' Shows the filter input that suits the column chosen in ListBoxFilter. GroupsStr, PartyStr,
    ''' LangStr and NdxStr get a combo of that column's distinct non-empty values in sorted order,
    ''' and every other column gets the free-text box. The local declarations hide the form's fields
    ''' of the same names, so everything below works on the sender's window.
    ''' </summary>
    Friend Sub ListBoxFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxFilter.SelectedIndexChanged
        Dim TmpIndex As Int32
        ' The add-songs window's filter comes here too, with its own controls of the same names.
        Dim JkDataView1 As JkDataView.JkDataView = FmControl(sender, "JkDataView1"), ListBoxFilter As ListBox = FmControl(sender, "ListBoxFilter"), TextBoxFilter As TextBox = FmControl(sender, "TextBoxFilter")
        Dim ComboBoxLangFilter As ComboBox = FmControl(sender, "ComboBoxLangFilter"), ComboBoxNdxFilter As ComboBox = FmControl(sender, "ComboBoxNdxFilter"), ComboBoxGroupsFilter As ComboBox = FmControl(sender, "ComboBoxGroupsFilter"), ComboBoxPartyFilter As ComboBox = FmControl(sender, "ComboBoxPartyFilter")
        TmpIndex = ListBoxFilter.SelectedIndex
        ' FilterIndexs maps each ListBoxFilter position to a column type.
        If TmpIndex > -1 AndAlso TmpIndex < FilterIndexs.Count Then
            Dim TmpNdxType As Int32
            TmpNdxType = FilterIndexs(TmpIndex)

            Select Case TmpNdxType
                Case ClassColumnIndex.ColumnIndexType.GroupsStr
                    Dim OldData As String
                    Dim ChangeStr() As String
                    Dim StrIndex As Int32
                    Dim TmpStrLen As Int32
                    ComboBoxGroupsFilter.Items.Clear()
                    ' Sorting places equal strings next to each other, so keeping a value only
                    ' when it differs from the last one kept removes duplicates in one pass. For
                    ' example {"B", "", "A", "B"} sorts to {"", "A", "B", "B"} and yields {"A",
                    ' "B"}.
                    Dim tmpObject() As Object = JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.GroupsStr)
                    Array.Sort(tmpObject)
                    TmpStrLen = tmpObject.Length - 1
                    OldData = ""
                    ' ChangeStr is sized for the case where every value is distinct, then trimmed
                    ' to StrIndex + 1 entries. If StrIndex stays -1, nothing is added and the
                    ' combo stays empty.
                    ReDim ChangeStr(TmpStrLen)
                    StrIndex = -1
                    For Index As Int32 = 0 To TmpStrLen
                        If tmpObject(Index) <> OldData AndAlso tmpObject(Index) <> "" Then
                            OldData = tmpObject(Index)
                            StrIndex = StrIndex + 1
                            ChangeStr(StrIndex) = OldData
                        End If
                    Next
                    If StrIndex > -1 Then
                        ReDim Preserve ChangeStr(StrIndex)
                        ComboBoxGroupsFilter.Items.AddRange(ChangeStr)
                    End If
                    ' All five filter inputs are hidden first and then only the matching one is
                    ' shown, so a single input is visible afterwards.
                    ComBoBoxFilterDisable(sender)
                    ComboBoxGroupsFilter.Visible = True
                ' Builds the same sorted distinct list as for GroupsStr, here for PartyStr.
                Case ClassColumnIndex.ColumnIndexType.PartyStr
                    Dim OldData As String
                    Dim ChangeStr() As String
                    Dim StrIndex As Int32
                    Dim TmpStrLen As Int32
                    ComboBoxPartyFilter.Items.Clear()
                    Dim tmpObject() As Object = JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PartyStr)
                    Array.Sort(tmpObject)
                    TmpStrLen = tmpObject.Length - 1
                    OldData = ""
                    ReDim ChangeStr(TmpStrLen)
                    StrIndex = -1
                    For Index As Int32 = 0 To TmpStrLen
                        If tmpObject(Index) <> OldData AndAlso tmpObject(Index) <> "" Then
                            OldData = tmpObject(Index)
                            StrIndex = StrIndex + 1
                            ChangeStr(StrIndex) = OldData
                        End If
                    Next
                    If StrIndex > -1 Then
                        ReDim Preserve ChangeStr(StrIndex)
                        ComboBoxPartyFilter.Items.AddRange(ChangeStr)
                    End If
                    ComBoBoxFilterDisable(sender)
                    ComboBoxPartyFilter.Visible = True
                ' Builds the same sorted distinct list, here for LangStr.
                Case ClassColumnIndex.ColumnIndexType.LangStr
                    Dim OldData As String
                    Dim ChangeStr() As String
                    Dim StrIndex As Int32
                    Dim TmpStrLen As Int32
                    ComboBoxLangFilter.Items.Clear()
                    Dim tmpObject() As Object = JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.LangStr)
                    Array.Sort(tmpObject)
                    TmpStrLen = tmpObject.Length - 1
                    OldData = ""
                    ReDim ChangeStr(TmpStrLen)
                    StrIndex = -1
                    For Index As Int32 = 0 To TmpStrLen
                        If tmpObject(Index) <> OldData AndAlso tmpObject(Index) <> "" Then
                            OldData = tmpObject(Index)
                            StrIndex = StrIndex + 1
                            ChangeStr(StrIndex) = OldData
                        End If
                    Next
                    If StrIndex > -1 Then
                        ReDim Preserve ChangeStr(StrIndex)
                        ComboBoxLangFilter.Items.AddRange(ChangeStr)
                    End If
                    ComBoBoxFilterDisable(sender)
                    ComboBoxLangFilter.Visible = True
                ' Builds the same sorted distinct list, here for NdxStr.
                Case ClassColumnIndex.ColumnIndexType.NdxStr
                    Dim OldData As String
                    Dim ChangeStr() As String
                    Dim StrIndex As Int32
                    Dim TmpStrLen As Int32
                    ComboBoxNdxFilter.Items.Clear()
                    Dim tmpObject() As Object = JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.NdxStr)
                    Array.Sort(tmpObject)
                    TmpStrLen = tmpObject.Length - 1
                    OldData = ""
                    ReDim ChangeStr(TmpStrLen)
                    StrIndex = -1
                    For Index As Int32 = 0 To TmpStrLen
                        If tmpObject(Index) <> OldData AndAlso tmpObject(Index) <> "" Then
                            OldData = tmpObject(Index)
                            StrIndex = StrIndex + 1
                            ChangeStr(StrIndex) = OldData
                        End If
                    Next
                    If StrIndex > -1 Then
                        ReDim Preserve ChangeStr(StrIndex)
                        ComboBoxNdxFilter.Items.AddRange(ChangeStr)
                    End If
                    ComBoBoxFilterDisable(sender)
                    ComboBoxNdxFilter.Visible = True

                ' Any other column is filtered with free text.
                Case Else
                    ComBoBoxFilterDisable(sender)
                    TextBoxFilter.Visible = True
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Hides the four filter combos and the filter text box on the sender's window.
    ''' </summary>
    Private Sub ComBoBoxFilterDisable(ByVal sender As Object)
        FmControl(sender, "ComboBoxLangFilter").Visible = False
        FmControl(sender, "ComboBoxNdxFilter").Visible = False
        FmControl(sender, "ComboBoxGroupsFilter").Visible = False
        FmControl(sender, "ComboBoxPartyFilter").Visible = False
        FmControl(sender, "TextBoxFilter").Visible = False
    End Sub

    ''' <summary>
    ''' The control of that name on the window that holds sender.
    ''' </summary>
    Private Function FmControl(ByVal sender As Object, ByVal TmpName As String) As Control
        ' Controls.Find with True searches nested containers too, and (0) takes the first match.
        ' The sender must be on a form, and that form must contain a control with this name, or
        ' the lookup throws.
        Return CType(sender, Control).FindForm.Controls.Find(TmpName, True)(0)
    End Function
    Private Sub ComboBoxLangFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLangFilter.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Shows only the songs alike in name: the same song name and the same singer. With
    ''' CheckBoxSingerSpaceIsAlike the singers are compared without their spaces.
    ''' </summary>
    Friend Sub ButtonAlikeSongName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAlikeSongName.Click
        ' The add-songs window's button comes here too, with its own controls of the same names.
        Dim JkDataView1 As JkDataView.JkDataView = FmControl(sender, "JkDataView1"), CheckBoxSingerSpaceIsAlike As CheckBox = FmControl(sender, "CheckBoxSingerSpaceIsAlike")
        ' Groups the shown rows by a key made of song name and singer; only groups with more than
        ' one member are kept.
        Dim TmpGroups As New Dictionary(Of String, List(Of Integer))
        Dim TmpKey As String
        For TmpIndex As Integer = 0 To JkDataView1.RowCount - 1
            ' Singer comparison ignores case and surrounding spaces. With the checkbox checked,
            ' inner spaces are removed too, so "A B" and "AB" count as the same singer.
            TmpKey = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Singer, True, "").ToString.Trim.ToUpper
            If CheckBoxSingerSpaceIsAlike.Checked Then TmpKey = TmpKey.Replace(" ", "")
            ' The tab separates the two parts so that name and singer cannot run together: "AB" +
            ' "C" and "A" + "BC" give different keys. Example key: "HELLO" & vbTab & "AB".
            TmpKey = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Name, True, "").ToString.Trim.ToUpper & vbTab & TmpKey
            If Not TmpGroups.ContainsKey(TmpKey) Then TmpGroups.Add(TmpKey, New List(Of Integer))
            ' Source item ids are stored rather than view positions, because the view is rebuilt
            ' from ShowItemID and the positions change.
            TmpGroups(TmpKey).Add(JkDataView1.IndexToSourceItemId(TmpIndex))
        Next
        ' The selection is cleared before the view is replaced, since the old row positions no
        ' longer apply.
        JkDataView1.SelectedClear()
        JkDataView1.DataItem.ShowItemID = TmpGroups.Values.Where(Function(TmpIds) TmpIds.Count > 1).SelectMany(Function(TmpIds) TmpIds).ToArray
        JkDataView1.ReShowView()
    End Sub

    ''' <summary>
    ''' The status bar shows the chosen song's folder; a click copies it for pasting elsewhere.
    ''' </summary>
    Private Sub ToolStripStatusLabelFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabelFilePath.Click
        ' Clipboard.SetText throws on an empty string, so an empty label is skipped.
        If ToolStripStatusLabelFilePath.Text <> "" Then Clipboard.SetText(ToolStripStatusLabelFilePath.Text)
    End Sub

    ''' <summary>
    ''' Loads the new-song dates (NEWSONGS.TXT, "number=date") or the ranking (HITSONGS.TXT,
    ''' "number(rank)") from the library's UDB folder into the NewDate or Hot column of the songs
    ''' they name; the next save writes them into the library.
    ''' </summary>
    Private Sub ToolStripMenuItemLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAddDate.Click, ToolStripMenuItemTop.Click
        ' Requires a recognised library (SelectHD not "") and at least one loaded row.
        If SelectHD = "" OrElse JkDataView1.RowAllCount = 0 Then Exit Sub
        Dim TmpLoadData As New ClassLoadUDBSongList
        Dim TmpSongData As New ClassSongDataType
        TmpLoadData.Drive = App.AddPath(App.AddPath(SelectHD) & UdbBase.UdbFilePath)
        ' One slot per loaded row: with 500 rows the arrays run from 0 to 499. SourceItem reads by
        ' source position, so rows hidden by a filter are included.
        TmpSongData.ReDimArray(JkDataView1.RowAllCount - 1, False)
        For TmpIndex As Integer = 0 To JkDataView1.RowAllCount - 1
            TmpSongData.SongNumber(TmpIndex) = JkDataView1.SourceItem(TmpIndex, ClassColumnIndex.ColumnIndexType.Number, True, "").ToString
            TmpSongData.SongNewDate(TmpIndex) = JkDataView1.SourceItem(TmpIndex, ClassColumnIndex.ColumnIndexType.NewDate, True, "").ToString
            ' Val reads the leading number and gives 0 for non-numeric text, so "12abc" becomes 12
            ' and "" becomes 0.
            TmpSongData.SongHot(TmpIndex) = CInt(Val(JkDataView1.SourceItem(TmpIndex, ClassColumnIndex.ColumnIndexType.Hot, True, 0)))
        Next
        ' One handler serves both menu items, and the sender decides which file is read.
        If sender Is ToolStripMenuItemAddDate Then
            TmpLoadData.LoadNewSong(TmpSongData)
            ' Only the column the file feeds is written back, replacing it whole with index i
            ' matching source row i.
            JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.NewDate) = TmpSongData.SongNewDate
        Else
            TmpLoadData.LoadHitSong(TmpSongData)
            JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Hot) = TmpSongData.SongHot
        End If
    End Sub

    ''' <summary>
    ''' The pinyin new songs and singers get: TW or CN, kept in the ini as DefaultPinyin.
    ''' </summary>
    Private Sub ToolStripMenuItemDefPinyin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDefPinyinTw.Click, ToolStripMenuItemDefPinyinCn.Click
        ' One handler serves both menu items: the CN item sets CN and any other sender sets TW.
        ' The two check marks are kept opposite, and the choice is saved as "CN" or "TW".
        BaseVar.PinyinIsCn = (sender Is ToolStripMenuItemDefPinyinCn)
        ToolStripMenuItemDefPinyinCn.Checked = BaseVar.PinyinIsCn
        ToolStripMenuItemDefPinyinTw.Checked = Not BaseVar.PinyinIsCn
        App.Ini("DefaultPinyin") = If(BaseVar.PinyinIsCn, "CN", "TW")
    End Sub
End Class
