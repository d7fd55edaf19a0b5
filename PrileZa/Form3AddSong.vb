' Builds a working list of songs from a chosen folder or from files dropped onto JkDataView1, then
' lets the user inspect and edit the selected rows. Both ways in go through ClassLoadUDBSongList,
' which returns a ClassSongDataType of parallel per-song arrays. TmpDataToJkView replaces the
' list's columns with these arrays, and TmpDataAddToJkView appends them as new rows. Selecting
' rows fills the edit panel through Jkdataview1_Select_Click and ShowSelSongData. The language and
' Ndx combo boxes then write the user's choice back into every selected row, and the InputChange
' flag keeps the form's own filling of those boxes from counting as an edit.
Imports PrileZa.ModuleBase
Imports PrileZa.ModuleFile


Partial Public Class Form3AddSong
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the list, then tries each source format on the chosen folder in turn and keeps the
    ''' first that yields at least one song. The order is UDB, song list, the APPENDSL, APPENDcc and
    ''' APPENDBK text files, an Excel sheet, a VCD file list, and finally loose media files. Only
    ''' the last branch re-enables CheckBoxIsMP3G, whether or not it found files; every earlier hit
    ''' disables it.
    ''' </summary>
    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        '载入曲库搜索模式	
        ComboboxAssayColumn2ClassAssay()

        Dim TmpLoadUDBSongList As ClassLoadUDBSongList
        Dim TmpSongListData As ClassSongDataType
        Dim TmpFileCount As Integer
        Dim TmpRetValue As ClassUdbSongType.UdbFormatType
        Dim TmpFileStr As String = ""
        ' Searches the top level only unless CheckBoxIoSearchOption is ticked; the choice reaches
        ' only LoadMediaFile at the end of the cascade.
        Dim TmpSearchOption As System.IO.SearchOption = System.IO.SearchOption.TopDirectoryOnly

        If Me.CheckBoxIoSearchOption.Checked Then TmpSearchOption = System.IO.SearchOption.AllDirectories
        FolderBrowserDialog1.Description = ModuleBase.App.Lang("SelectSourceFolder")
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop

        ' Cancelling returns before the list is cleared or the window is disabled.
        If FolderBrowserDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
        ActInfo.Text = ModuleBase.App.Lang("SonglistLoading")
        ' Pumps pending messages so the loading text is painted before the load blocks the UI
        ' thread.
        My.Application.DoEvents()

        TextBoxSource.Text = ModuleBase.App.AddPath(FolderBrowserDialog1.SelectedPath)
        JkDataView1.RemoveAllItem()
        ' The whole window stays disabled for the load and is re-enabled only at the end of this
        ' handler.
        MeEnabled = False

        TmpLoadUDBSongList = New ClassLoadUDBSongList
        TmpLoadUDBSongList.Drive = ModuleBase.App.AddPath(TextBoxSource.Text) & UdbBase.UdbFilePath

        ' Singer count before loading. The loaders receive the shared UdbBase.SingerData, and the
        ' block after the cascade treats every entry past this count as a singer added by this
        ' load.
        TmpFileCount = UdbBase.SingerData.Count

        TmpSongListData = New ClassSongDataType
        TmpRetValue = ClassUdbSongType.UdbFormatType.None
        ' First UDB attempt looks under UdbBase.UdbFilePath inside the chosen folder; a result of
        ' None is taken to mean no UDB was found there.
        TmpRetValue = TmpLoadUDBSongList.LoadUdb(TmpSongListData, UdbBase.SingerData, True, TmpLoadUDBSongList.Drive, False, True)

        If TmpRetValue = ClassUdbSongType.UdbFormatType.None Then

            ' Second UDB attempt uses the chosen folder itself and loads into the same
            ' TmpSongListData.
            TmpLoadUDBSongList.Drive = TextBoxSource.Text
            TmpRetValue = TmpLoadUDBSongList.LoadUdb(TmpSongListData, UdbBase.SingerData, True, TmpLoadUDBSongList.Drive, False, True)

        End If

        ' The result is judged by song count, not by TmpRetValue, so a UDB that loads with zero
        ' songs falls through to the song-list loaders.
        If TmpSongListData.SongCount > 0 Then
            TmpDataToJkView(TmpSongListData, JkDataView1)
            LabelSourceType.Text = "Is UDB " & TmpRetValue.ToString
            CheckBoxIsMP3G.Enabled = False
        Else
            TmpLoadUDBSongList.Drive = TextBoxSource.Text
            ' Song-list loader on the folder; the three calls after it differ by passing True and
            ' naming a specific text file in the folder.
            TmpSongListData = TmpLoadUDBSongList.LoadSongList(UdbBase.SingerData, BaseVar.PinyinIsCn, False, Nothing, True, False, False, ActInfo, ProgressBarAct)

            If TmpSongListData.SongCount > 0 Then
                TmpDataToJkView(TmpSongListData, JkDataView1)
                LabelSourceType.Text = "Is SongList"
                CheckBoxIsMP3G.Enabled = False
            Else
                TmpSongListData = TmpLoadUDBSongList.LoadSongList(UdbBase.SingerData, BaseVar.PinyinIsCn, True, TextBoxSource.Text & "APPENDSL.Txt", True, False, False, ActInfo, ProgressBarAct)

                If TmpSongListData.SongCount > 0 Then
                    TmpDataToJkView(TmpSongListData, JkDataView1)
                    LabelSourceType.Text = "DA168 APPEND Disc"
                    CheckBoxIsMP3G.Enabled = False
                Else
                    TmpSongListData = TmpLoadUDBSongList.LoadSongList(UdbBase.SingerData, BaseVar.PinyinIsCn, True, TextBoxSource.Text & "APPENDcc.Txt", True, False, False, ActInfo, ProgressBarAct)

                    If TmpSongListData.SongCount > 0 Then
                        TmpDataToJkView(TmpSongListData, JkDataView1)
                        LabelSourceType.Text = "DA168 APPEND DCC Disc"
                        CheckBoxIsMP3G.Enabled = False
                    Else
                        TmpSongListData = TmpLoadUDBSongList.LoadSongList(UdbBase.SingerData, BaseVar.PinyinIsCn, True, TextBoxSource.Text & "APPENDBK.Txt", True, False, False, ActInfo, ProgressBarAct)

                        If TmpSongListData.SongCount > 0 Then
                            TmpDataToJkView(TmpSongListData, JkDataView1)
                            LabelSourceType.Text = "DA168 APPENDBK Disc"
                            CheckBoxIsMP3G.Enabled = False
                        Else
                            TmpLoadUDBSongList.Drive = TextBoxSource.Text
                            ' Drive is reset to the plain folder before the Excel attempt, because
                            ' the UDB branch may have left it pointing at the UDB subpath.
                            TmpSongListData = TmpLoadUDBSongList.LoadExcelXls(UdbBase.SingerData, BaseVar.PinyinIsCn, ActInfo, ProgressBarAct)

                            If TmpSongListData.SongCount > 0 Then
                                TmpDataToJkView(TmpSongListData, JkDataView1)
                                LabelSourceType.Text = "Is xLS " & TmpRetValue.ToString
                                CheckBoxIsMP3G.Enabled = False
                            Else
                                TmpSongListData = TmpLoadUDBSongList.LoadVCDFileList(TextBoxSource.Text)
                                If TmpSongListData.SongCount > 0 Then
                                    TmpDataToJkView(TmpSongListData, JkDataView1)
                                    LabelSourceType.Text = "VCD"
                                    CheckBoxIsMP3G.Enabled = False
                                Else
                                    ' Last resort: scans for media files, with the MP3G checkbox
                                    ' state and the search depth chosen above.
                                    TmpSongListData = TmpLoadUDBSongList.LoadMediaFile(TextBoxSource.Text, CheckBoxIsMP3G.Checked, TmpSearchOption)
                                    If TmpSongListData.SongCount > 0 Then
                                        TmpDataToJkView(TmpSongListData, JkDataView1)
                                        LabelSourceType.Text = "File"
                                    Else
                                        LabelSourceType.Text = ""
                                    End If
                                    CheckBoxIsMP3G.Enabled = True
                                End If
                            End If

                        End If
                    End If
                End If
            End If
        End If

        ' Copies only the appended singers. For example, with 120 singers before and 125 after,
        ' the three arrays have 5 slots and J = 0..4 maps to SingerData indices 120..124.
        If UdbBase.SingerData.Count > TmpFileCount Then

            Dim TmpSingerStr(UdbBase.SingerData.Count - TmpFileCount - 1) As String
            Dim TmpSingerStrUpper(UdbBase.SingerData.Count - TmpFileCount - 1) As String
            Dim TmpSingerIndex(UdbBase.SingerData.Count - TmpFileCount - 1) As Integer
            Dim I, J As Integer

            For J = 0 To UdbBase.SingerData.Count - TmpFileCount - 1
                I = TmpFileCount + J
                TmpSingerStr(J) = UdbBase.SingerData.Name(I)
                TmpSingerStrUpper(J) = UdbBase.SingerData.NameUpper(I)
                TmpSingerIndex(J) = I
            Next

            ' Both this form's input list and the main form's receive the new singers' names,
            ' upper-case names and SingerData indices.
            InputSelectList.AddRange(TmpSingerStr, TmpSingerStrUpper, Nothing, TmpSingerIndex, True)
            Form1Main.InputSelectList.AddRange(TmpSingerStr, TmpSingerStrUpper, Nothing, TmpSingerIndex, True)

        End If

        ' Status fields show the total rows and the rows currently shown; the selection count
        ' resets to zero because the list was rebuilt.
        Form1SongCountValue.Text = JkDataView1.RowAllCount
        Form1SongShowCountValue.Text = JkDataView1.RowCount
        Form1SelectSongCountValue.Text = CStr(0)

        ActInfo.Text = ""
        ProgressBarAct.Visible = False
        MeEnabled = True

    End Sub

    ''' <summary>
    ''' False disables the panels and the tabs while a batch job works on the list; the window
    ''' itself stays enabled.
    ''' </summary>
    Private Property FormEnabled() As Boolean
        Get
            ' Only PanelShowList is read back. PanelEdit is also toggled on its own by the
            ' selection handler, so it can differ from this value.
            Return PanelShowList.Enabled
        End Get
        Set(ByVal value As Boolean)
            PanelSearch.Enabled = value
            PanelEdit.Enabled = value
            TabControl1.Enabled = value
            PanelShowList.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' False disables the whole window while a list loads.
    ''' </summary>
    Public Property MeEnabled() As Boolean
        Get
            Return Me.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.Enabled = value
        End Set
    End Property

    Private Sub TmpDataToJkView(ByRef TmpData As ClassSongDataType, ByRef TmpJkView As JkDataView.JkDataView)

        Dim I As Integer

        If TmpData.SongCount > 0 Then
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Groups) = TmpData.Groups
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Party) = TmpData.Party
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.GroupsStr) = TmpData.GroupsStr
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PartyStr) = TmpData.PartyStr
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.RecordVolume) = TmpData.RecordVolume
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Gender) = TmpData.SongGender
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Lang) = TmpData.SongLang
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.LangStr) = TmpData.SongLangStr
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Ndx) = TmpData.SongNdx
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.NdxStr) = TmpData.SongNdxStr
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number) = TmpData.SongNumber
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.DirPath) = TmpData.SongFilePath
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FilePath) = TmpData.SongFilePathName
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer) = TmpData.SongSinger
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer1Index) = TmpData.SongSinger1Index
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Singer2Index) = TmpData.SongSinger2Index
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Name) = TmpData.SongName
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.PinYin) = TmpData.SongNamePH
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FileTypeId) = TmpData.SongFileTypeId
            Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FileTypeIdStr) = TmpData.SongFileTypeIdStr
            ' Rows are ordered by song number ascending after a full load; appended drops in
            ' TmpDataAddToJkView are not re-sorted.
            JkDataView1.Sort(ClassColumnIndex.ColumnIndexType.Number, SortOrder.Ascending, -1)

        End If

    End Sub

    '======================================================
    Private Sub ButtonSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelAll.Click
        Me.JkDataView1.SelectedAll()
    End Sub

    '======================================================
    Private Sub ButtonXorSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXorSel.Click
        Me.JkDataView1.SelectedReverse(True)
    End Sub

    '======================================================
    Private Sub ButtonUnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnSel.Click
        Me.JkDataView1.SelectedClear()
    End Sub

    '======================================================
    Private Sub JkDataView1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles JkDataView1.Load
        ' The list takes the main list's columns: the loaders, the edits and the import address them
        ' by the same indices.
        For Each TmpName As String In ModuleBase.ColumnData.GetColumnNames()
            ' Every column is added as a String column with an empty default, whatever values the
            ' loaders later put in it.
            JkDataView1.ColumnAdd(TmpName, TypeCode.String, "", Nothing)
        Next
    End Sub

    '======================================================
    Private Sub JkDataView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles JkDataView1.DragEnter
        '这应该是允许将文件拖放到控件上 
        e.Effect = DragDropEffects.All
    End Sub

    '======================================================
    Private Sub JkDataView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles JkDataView1.DragDrop
        '这里就是拖放后的处理了。你可以验证拖放的文件是否符合要求
        '并显示结果
        Dim aFiles As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim I, J, Cnt, TmpIndex, Index1, Index2 As Integer
        Dim TmpList As List(Of String)
        Dim TmpDataLen As Integer
        Dim TmpLoadUDBSongList As ClassLoadUDBSongList
        Dim TmpArray() As Object, TmpArray1() As String
        Dim TmpSongDataType As ClassSongDataType
        Dim TmpStr As String
        Dim TmpIndexOf As Integer

        ' An empty drop, or data that is not a file list, does nothing.
        If aFiles IsNot Nothing AndAlso aFiles.Length > 0 Then

            ' Refreshes the search mode the same way ButtonBrowse_Click does before loading.
            ComboboxAssayColumn2ClassAssay()

            ' Collects the file paths already in the list so that dropped files already present
            ' can be skipped.
            TmpArray = Me.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.FilePath)
            TmpList = New List(Of String)

            TmpDataLen = TmpArray.Length - 1

            If TmpDataLen > -1 Then

                For I = 0 To TmpDataLen

                    ' A cell can hold several paths separated by newlines. The first stays in
                    ' place and the rest go to TmpList, so every path takes part in the duplicate
                    ' check.
                    If TmpArray(I).IndexOf(ControlChars.NewLine) > -1 Then

                        TmpArray1 = Split(CStr(TmpArray(I)), ControlChars.NewLine)
                        TmpArray(I) = TmpArray1(0)

                        For J = 1 To TmpArray1.Length - 1
                            TmpList.Add(TmpArray1(J))
                        Next

                    End If

                Next

                If TmpList.Count > 0 Then

                    ' Appends the extra paths after the existing ones. With 3 rows (TmpDataLen 2)
                    ' and one cell holding three paths, TmpList holds 2 entries, Index1 is 3, and
                    ' the array grows to indices 0..4.
                    Index1 = TmpDataLen + 1
                    TmpDataLen = TmpDataLen + TmpList.Count
                    ReDim Preserve TmpArray(TmpDataLen)

                    For I = Index1 To TmpDataLen
                        TmpArray(I) = TmpList(I - Index1)
                    Next

                End If

                TmpDataLen = aFiles.Length - 1

                For I = 0 To TmpDataLen
                    TmpStr = aFiles(I)

                    ' A dropped file already in the list is blanked rather than removed, so aFiles
                    ' keeps its length. The check only runs when the list has rows.
                    If Array.IndexOf(TmpArray, TmpStr) > -1 Then
                        aFiles(I) = ""
                    End If

                Next

            End If

            TmpLoadUDBSongList = New ClassLoadUDBSongList

            ' The MP3G checkbox state is passed through to the conversion of the dropped files.
            TmpSongDataType = TmpLoadUDBSongList.Files2ClassSongDataType(CheckBoxIsMP3G.Checked, aFiles)
            If TmpSongDataType.SongCount > 0 Then
                TmpDataAddToJkView(TmpSongDataType)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Appends the songs as new rows after the existing ones. ItemAdd reserves TmpSongCount rows,
    ''' and its return value is used as the first new row, which TmpRow then advances one per song.
    ''' </summary>
    Private Sub TmpDataAddToJkView(ByRef TmpData As ClassSongDataType)

        Dim TmpSongCount, I, J, TmpRow As Integer

        TmpSongCount = TmpData.SongCount
        If TmpSongCount > 0 Then
            ' Automatic redisplay is off while the cells are written, and one ReShowView follows
            ' at the end.
            JkDataView1.IsAutoReShowItem = False
            TmpRow = JkDataView1.ItemAdd(TmpSongCount)
            J = TmpSongCount - 1

            For I = 0 To J
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Groups, False, Nothing) = TmpData.Groups(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Party, False, Nothing) = TmpData.Party(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.GroupsStr, False, Nothing) = TmpData.GroupsStr(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.PartyStr, False, Nothing) = TmpData.PartyStr(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.RecordVolume, False, Nothing) = TmpData.RecordVolume(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Gender, False, Nothing) = TmpData.SongGender(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = TmpData.SongLang(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = TmpData.SongLangStr(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = TmpData.SongNdx(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = TmpData.SongNdxStr(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Number, False, Nothing) = TmpData.SongNumber(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.DirPath, False, Nothing) = TmpData.SongFilePath(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.FilePath, False, Nothing) = TmpData.SongFilePathName(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Singer, False, Nothing) = TmpData.SongSinger(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Singer1Index, False, Nothing) = TmpData.SongSinger1Index(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Singer2Index, False, Nothing) = TmpData.SongSinger2Index(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.Name, False, Nothing) = TmpData.SongName(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.PinYin, False, Nothing) = TmpData.SongNamePH(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing) = TmpData.SongFileTypeId(I)
                JkDataView1.Item(TmpRow, ClassColumnIndex.ColumnIndexType.FileTypeIdStr, False, Nothing) = TmpData.SongFileTypeIdStr(I)
                TmpRow += 1
            Next
            JkDataView1.IsAutoReShowItem = True
            JkDataView1.ReShowView(False)
        End If

    End Sub

    ''' <summary>
    ''' Both count-change events refresh the same three status fields, and each resets the selected
    ''' count to zero.
    ''' </summary>
    Private Sub JkDataView1_OnRowAllCountChange(ByVal Sender As Object, ByVal NewAllCount As Integer) Handles JkDataView1.OnRowAllCountChange
        Form1SongCountValue.Text = JkDataView1.RowAllCount
        Form1SongShowCountValue.Text = JkDataView1.RowCount
        Form1SelectSongCountValue.Text = CStr(0)
    End Sub

    Private Sub JkDataView1_OnRowCountChange(ByVal Sender As Object, ByVal NewCount As Integer) Handles JkDataView1.OnRowCountChange
        Form1SongCountValue.Text = JkDataView1.RowAllCount
        Form1SongShowCountValue.Text = JkDataView1.RowCount
        Form1SelectSongCountValue.Text = CStr(0)
    End Sub

    Private Sub JkDataView1_OnTopIndexChange(ByVal sender As Object, ByVal TmpTopIndex As Integer) Handles JkDataView1.OnTopIndexChange
        ' Mirrors the list's first visible row into the status bar.
        ToolStripStatusLabelTopIndexVal.Text = JkDataView1.TopIndex
    End Sub

    Private Sub JkDataView1_OnSelectChange(ByVal Sender As Object, ByVal SelectIndex As Integer) Handles JkDataView1.OnSelectChange
        '///其它说明 : Jkdataview1选择后的操作.

        Jkdataview1_Select_Click()

    End Sub

    ''' <summary>
    ''' Refills the edit panel from the selection. InputChange is False while the controls are
    ''' cleared and filled, so the combo-box change handlers only rebuild their lists and write
    ''' nothing back into the rows.
    ''' </summary>
    Private Sub Jkdataview1_Select_Click()
        '///其它说明 : Jkdataview1选择后的操作.

        Dim TmpCount As Integer
        Dim TmpIndex As Integer

        TmpCount = JkDataView1.SelectedCount

        TmpIndex = JkDataView1.SelectIndex

        InputChange = False
        '清空所有的输入控件内容
        InputErase()

        ' With no selection the edit panel is disabled and left empty. With one or more rows it
        ' shows the current SelectIndex row, and only a single selection makes the name fields
        ' editable.
        If TmpCount > 0 Then
            PanelEdit.Enabled = True

            If TmpCount = 1 Then
                '只能处理一条的情况
                InputEnable(True)
            Else
                InputEnable(False)
            End If
            ShowSelSongData(TmpIndex)
        Else
            PanelEdit.Enabled = False
        End If
        ' From here on, changes to the language and Ndx boxes are treated as user edits to every
        ' selected row.
        InputChange = True
        Form1SelectSongCountValue.Text = JkDataView1.SelectedCount

    End Sub

    ''' <summary>
    ''' True makes the song name and pinyin editable with a white background and disables
    ''' ButtonSongJoin. False makes them read-only and silver and enables ButtonSongJoin, which is
    ''' the multi-selection case.
    ''' </summary>
    Private Sub InputEnable(ByVal TmpBool As Boolean)

        TextBoxSongName.ReadOnly = Not TmpBool
        TextBoxSongNamePinYin.ReadOnly = Not TmpBool


        If TmpBool Then

            TextBoxSongName.BackColor = Color.White
            TextBoxSongNamePinYin.BackColor = Color.White

            ButtonSongJoin.Enabled = False

        Else

            TextBoxSongName.BackColor = Color.Silver
            TextBoxSongNamePinYin.BackColor = Color.Silver

            ButtonSongJoin.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Resets every edit control to blank or no selection. The Ndx items are cleared too, because
    ''' they depend on the language, and ShowSelSongData rebuilds them through ChangeLangToNdx.
    ''' </summary>
    Private Sub InputErase()

        TextBoxNumber.Text = ""
        ComboBoxGender.SelectedIndex = -1
        ComboBoxLang.SelectedIndex = -1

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

        ToolStripStatusLabelFilePath.Text = "  "

    End Sub

    ''' <summary>
    ''' Shows the row at view position TmpIndex in the edit controls and loads one of its files into
    ''' the media player.
    ''' </summary>
    Private Sub ShowSelSongData(ByVal TmpIndex As Integer)

        ' Out-of-range positions, including -1 when nothing is selected, show nothing.
        If TmpIndex < 0 OrElse TmpIndex >= JkDataView1.RowCount Then Return

        Dim Groups, TmpStr, FilePath As String
        Dim SongLang, SongNdx As Integer
        Dim SongLang1, SongNdx1 As Integer
        Dim SongLang2, SongNdx2 As Integer
        Dim Singer1Index, Singer2Index As Integer
        Dim TmpStrArr() As String
        Dim TmpLen, I, J As Integer
        Dim TmpInt1, TmpInt2, TmpInt3, TmpInt4 As Integer

        TmpStr = ""

        Groups = ""
        FilePath = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.FilePath, True, Nothing)

        FilePath = FilePath.Trim
        ' The status bar shows every path of the row on one line, with the newlines replaced by
        ' spaces.
        ToolStripStatusLabelFilePath.Text = Replace(FilePath, ControlChars.NewLine, "  ")

        ' Picks one file from a multi-path cell. An AVI always wins, and the last AVI if there are
        ' several; otherwise the first MPG or DAT wins. For example, x.dat, y.mpg and z.avi give
        ' z.avi, while x.dat and y.mpg give x.dat.
        If FilePath.IndexOf(ControlChars.NewLine) >= 0 Then

            TmpStrArr = Split(FilePath, ControlChars.NewLine)
            I = -1
            TmpLen = TmpStrArr.Length - 1
            For J = 0 To TmpLen
                If ModuleFile.GetFileExtension(CStr(TmpStrArr(J))).ToUpper = ".AVI" Then I = J
                If ModuleFile.GetFileExtension(CStr(TmpStrArr(J))).ToUpper = ".MPG" AndAlso I = -1 Then I = J
                If ModuleFile.GetFileExtension(CStr(TmpStrArr(J))).ToUpper = ".DAT" AndAlso I = -1 Then I = J
            Next

            ' If none of the extensions match, the first path is used.
            If I = -1 Then I = 0
            FilePath = TmpStrArr(I)

        End If

        AxWindowsMediaPlayer1.URL = FilePath

        TextBoxNumber.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Number, True, Nothing)
        ComboBoxGender.SelectedIndex = ModuleBase.UdbBase.SongType.SongKeyToByte(CStr(JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Gender, True, Nothing)))

        SongLang = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Lang, True, Nothing)
        SongLang1 = -1
        If SongLang > -1 Then
            ' Converts the stored language id into a combo-box position. ChangeLangToNdx must run
            ' before the Ndx selection below because it refills the Ndx items that the selection
            ' indexes into.
            SongLang1 = ModuleBase.LangNdx.AllDataLangId2Index(SongLang)
            ComboBoxLang.SelectedIndex = SongLang1
            ChangeLangToNdx()
        End If

        SongNdx = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Ndx, True, Nothing)
        SongNdx1 = -1
        ' An Ndx is looked up only when the row has both a language and an Ndx; a missing value is
        ' -1.
        If SongNdx > -1 AndAlso SongLang > -1 Then
            SongNdx1 = ModuleBase.LangNdx.AllDataNdxId2Index(SongLang, SongNdx)
        End If

        ' The position is applied only if it falls inside the items just loaded, so a mismatch
        ' leaves the Ndx box unselected instead of throwing.
        If SongNdx1 > -1 AndAlso SongNdx1 < ComboBoxNdx.Items.Count Then ComboBoxNdx.SelectedIndex = SongNdx1

        ' Groups and Party follow the same pattern as language and Ndx: convert the group id to a
        ' position, rebuild the party items, then select the party only if its position is in
        ' range.
        TmpInt1 = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Groups, True, Nothing)
        If TmpInt1 > -1 Then
            SongLang2 = ModuleBase.UdbBase.GroupsParty.AllDataLangId2Index(TmpInt1)
            ComboBoxGroups.SelectedIndex = SongLang2
            ChangeGroupsToParty()

            TmpInt2 = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Party, True, Nothing)
            If TmpInt2 > -1 Then
                SongNdx2 = ModuleBase.UdbBase.GroupsParty.AllDataNdxId2Index(TmpInt1, TmpInt2)
                If SongNdx2 > -1 AndAlso SongNdx2 < ComboBoxParty.Items.Count Then ComboBoxParty.SelectedIndex = SongNdx2
            End If
        End If

        TextBoxSongName.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Name, True, Nothing)
        TextBoxSongNamePinYin.Text = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.PinYin, True, Nothing)

        ' A missing singer index reads as -1 through the fourth argument, and the singer fields
        ' are then blanked. The ID fields are never filled here, so they stay empty in either
        ' case.
        Singer1Index = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Singer1Index, True, -1)
        If Singer1Index >= 0 Then

            TextBoxSinger1.Text = UdbBase.SingerData.Name(Singer1Index)
            TextBoxSinger1Attr.Text = UdbBase.SingerData.Attr(Singer1Index).AttrValue
            TextBoxSinger1PinYin.Text = UdbBase.SingerData.PinYinTw(Singer1Index)

        Else
            TextBoxSinger1.Text = ""
            TextBoxSinger1Attr.Text = ""
            TextBoxSinger1PinYin.Text = ""
            TextBoxSinger1ID.Text = ""
        End If

        Singer2Index = JkDataView1.Item(TmpIndex, ClassColumnIndex.ColumnIndexType.Singer2Index, True, -1)
        If Singer2Index >= 0 Then

            TextBoxSinger2.Text = UdbBase.SingerData.Name(Singer2Index)
            TextBoxSinger2Attr.Text = UdbBase.SingerData.Attr(Singer2Index).AttrValue
            TextBoxSinger2PinYin.Text = UdbBase.SingerData.PinYinTw(Singer2Index)
        Else
            TextBoxSinger2.Text = ""
            TextBoxSinger2Attr.Text = ""
            TextBoxSinger2PinYin.Text = ""
            TextBoxSinger2ID.Text = ""
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the Ndx items from the Ndx group of the selected language. An out-of-range language
    ''' or group leaves the list empty.
    ''' </summary>
    Private Sub ChangeLangToNdx()

        Dim LangId As Integer
        Dim GroupId As Integer

        ComboBoxNdx.Items.Clear()
        ComboBoxNdx.Text = ""

        LangId = ComboBoxLang.SelectedIndex
        If LangId > -1 AndAlso LangId < ModuleBase.LangNdx.Lang.Count Then
            GroupId = ModuleBase.LangNdx.Lang.Item(LangId).GroupId
            If GroupId > -1 AndAlso GroupId < ModuleBase.LangNdx.Ndx.GroupCount Then
                ComboBoxNdx.Items.AddRange(ModuleBase.LangNdx.Ndx.GetAllStr(GroupId))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same rebuild for the party items, driven by the selected group. An out-of-range index leaves
    ''' the list empty.
    ''' </summary>
    Private Sub ChangeGroupsToParty()

        Dim Groups As Integer
        Dim PartyId As Integer

        ComboBoxParty.Items.Clear()
        ComboBoxParty.Text = ""

        Groups = ComboBoxGroups.SelectedIndex
        If Groups > -1 AndAlso Groups < ModuleBase.UdbBase.GroupsParty.Lang.Count Then
            PartyId = ModuleBase.UdbBase.GroupsParty.Lang.Item(Groups).GroupId
            If PartyId > -1 AndAlso PartyId < ModuleBase.UdbBase.GroupsParty.Ndx.GroupCount Then
                ComboBoxParty.Items.AddRange(ModuleBase.UdbBase.GroupsParty.Ndx.GetAllStr(PartyId))
            End If
        End If

    End Sub
    ''' <summary>
    ''' The Ndx items are always rebuilt, but the rows change only when the user made the choice. In
    ''' that case the Lang and LangStr of every selected row are set, and each row's Ndx column is
    ''' left unchanged.
    ''' </summary>
    Private Sub ComboBoxLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxLang.SelectedIndexChanged

        Dim TmpListIndex As Integer = ComboBoxLang.SelectedIndex
        Dim TmpLangIndex As Integer
        Dim TmpStr As String = ComboBoxLang.Text
        Dim LastIndex As Integer
        Dim LangId As Integer
        Dim I, J, Id As Integer

        ChangeLangToNdx()

        If TmpListIndex > -1 Then
            TmpLangIndex = ModuleBase.LangNdx.Lang.Item(TmpListIndex).Id

            LastIndex = JkDataView1.SelectedCount - 1
            ' Returns when nothing is selected or when the change came from ShowSelSongData
            ' filling the box (InputChange False).
            If LastIndex < 0 OrElse InputChange = False Then Return

            Id = -1
            For I = 0 To LastIndex
                ' SelectIndices holds view positions. Each one is mapped to its source item id so
                ' that the write lands on the underlying row whatever the current view order.
                Id = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(I))

                JkDataView1.SourceItem(Id, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = TmpLangIndex
                JkDataView1.SourceItem(Id, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = ModuleBase.LangNdx.AllDataLangId2Str(TmpLangIndex)

            Next

            ' One redisplay after all the selected rows are updated.
            JkDataView1.ReShowView(False)
        End If

    End Sub

    ''' <summary>
    ''' Writes the chosen language and Ndx, plus both display strings, into every selected row. The
    ''' Ndx id comes from the language's Ndx group at the chosen list position.
    ''' </summary>
    Private Sub ComboBoxNdx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxNdx.SelectedIndexChanged

        Dim TmpListIndex, TmpLangIndex As Integer
        Dim LastIndex As Integer
        Dim LangId, LangndxId, GroupId As Integer
        Dim I, J, Id As Integer

        TmpListIndex = ComboBoxNdx.SelectedIndex
        TmpLangIndex = ComboBoxLang.SelectedIndex

        If TmpListIndex > -1 AndAlso TmpLangIndex > -1 Then
            LangId = ModuleBase.LangNdx.Lang.Item(TmpLangIndex).Id
            GroupId = ModuleBase.LangNdx.Lang.Item(TmpLangIndex).GroupId

            ' Falls back to Ndx id 0 when the list position is beyond the group's item count.
            LangndxId = 0
            If TmpListIndex < ModuleBase.LangNdx.Ndx.Group(GroupId).Count Then
                LangndxId = ModuleBase.LangNdx.Ndx.Group(GroupId).Item(TmpListIndex).Id
            End If

            LastIndex = JkDataView1.SelectedCount - 1
            ' Same guard as the language handler: no selection, or a programmatic change, writes
            ' nothing.
            If LastIndex < 0 OrElse InputChange = False Then Return

            For I = 0 To LastIndex
                Id = JkDataView1.IndexToSourceItemId(JkDataView1.SelectIndices(I))
                JkDataView1.SourceItem(Id, ClassColumnIndex.ColumnIndexType.Lang, False, Nothing) = LangId
                JkDataView1.SourceItem(Id, ClassColumnIndex.ColumnIndexType.Ndx, False, Nothing) = LangndxId

                JkDataView1.SourceItem(Id, ClassColumnIndex.ColumnIndexType.LangStr, False, Nothing) = ModuleBase.LangNdx.AllDataLangId2Str(LangId)
                JkDataView1.SourceItem(Id, ClassColumnIndex.ColumnIndexType.NdxStr, False, Nothing) = ModuleBase.LangNdx.AllDataNdxId2Str(LangId, LangndxId)

            Next

            ' The rows are redrawn once after the loop rather than per row.
            JkDataView1.ReShowView(False)

        End If

    End Sub

End Class
