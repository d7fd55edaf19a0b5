Partial Public Class Form3AddSong
    Inherits System.Windows.Forms.Form

    Private ActOk As Boolean
    Friend WithEvents TextBoxSplitStr As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxSelectSrcEnc As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxAutoAssayFileName As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Shows the saved split string and "Auto Analysis" choice and offers the licence's old code as
    ''' the source code of re-encoding; from then on the choices are saved.
    ''' </summary>
    Private Sub Form3AddSong_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TextBoxSplitStr.Text = My.Settings.AddSongSplitStr
        If App.Ini("Auto Analysis") <> "" Then CheckBoxAutoAssayFileName.Checked = CBool(App.Ini("Auto Analysis"))
        OldCodeValue = New Integer() {App.License.OldEncCode}
        ComboBoxOldCodeName.Items.Add(App.License.Text)
        ActOk = True
    End Sub

    Private Sub Form1ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1ButtonDelete.Click
        Dim count As Integer = JkDataView1.SelectedCount
        If count > 0 Then
            Call JkDataView1.RemoveSelect()
        End If
    End Sub
    Private Sub CheckBoxChangeEnc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxChangeEnc.CheckedChanged
        If CheckBoxChangeEnc.Checked = True Then
            GroupBoxSelectSrcEnc.Enabled = True
        Else
            GroupBoxSelectSrcEnc.Enabled = False
        End If
    End Sub

    Private Sub TextBoxSplitStr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSplitStr.TextChanged
        ' Saved trimmed on every keystroke.
        My.Settings.AddSongSplitStr = TextBoxSplitStr.Text.Trim
        Call My.Settings.Save()
    End Sub

    Private Sub CheckBoxAutoAssayFileName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAutoAssayFileName.CheckedChanged
        ' Until the window has loaded the saved choice, only the in-memory flag changes.
        If ActOk = True Then
            Call App.Ini.setKey("Auto Analysis", CheckBoxAutoAssayFileName.Checked)
        End If
        BaseVar.Assay.IsAutoAssay = CheckBoxAutoAssayFileName.Checked
    End Sub

    Private Sub CheckBoxIsMP3G_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIsMP3G.CheckedChanged
    End Sub

    Private Sub CheckBoxIoSearchOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIoSearchOption.CheckedChanged
    End Sub

    Private Sub CheckBoxIsDelOldSong_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIsDelOldSong.CheckedChanged
    End Sub

    ''' <summary>
    ''' Marks each selected row in column 0 with "O" when its trimmed column 1 is in the main list's
    ''' column 1, and with "X" when it is not. Nothing runs unless the main list has rows and
    ''' something is selected here.
    ''' </summary>
    Private Sub ButtonCheckFilterHaveSong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCheckFilterHaveSong.Click
        Dim IDandName: Dim SelctID() As Integer
        IDandName = Form1Main.JkDataView1.ColumnAllItemS(ClassColumnIndex.ColumnIndexType.Number) : SelctID = JkDataView1.SelectIndices
        Dim m0 As Boolean '結果
        m0 = (Form1Main.JkDataView1.RowCount) > 0 AndAlso (JkDataView1.SelectedCount > 0)
        If m0 Then
            Dim Count As Integer = JkDataView1.RowCount - 1
            ProgressBarAct.Minimum = 0 : ProgressBarAct.Value = 0 : ProgressBarAct.Maximum = Count
            ProgressBarAct.Visible = True : ActInfo.Text = "0 / " & (Count + 1) : Application.DoEvents()
            Dim Idx1: Dim IdexNow As Integer : Dim Row: Dim ColName As String
            Dim IdxTmp As Integer : Dim ActTmp As Integer : ActTmp = 0 '要刷新的
            For Idx As Integer = 0 To Count
                ' Progress is refreshed once every 100 rows; with 250 rows that happens at rows
                ' 100 and 200. DoEvents keeps the window painting in between.
                If (Idx - IdxTmp) > 99 Then IdxTmp = Idx : ProgressBarAct.Value = IdxTmp : ActInfo.Text = IdxTmp & " / " & (Count + 1) : Application.DoEvents()
                ColName = "" '變數先 不要NOTHING
                ' Idx is a position in the view, where the selection is read; the data goes
                ' through the source item id.
                Idx1 = JkDataView1.IndexToSourceItemId(Idx) : m0 = JkDataView1.ListView1.SelectedIndices.Contains(Idx)
                If m0 Then
                    Row = JkDataView1.SourceItem(Idx1, ClassColumnIndex.ColumnIndexType.Number) : Row = Trim(Row)
                    If Row <> "" Then
                        ' Exact, case-sensitive match against the main list values, which are not
                        ' trimmed.
                        If Array.IndexOf(IDandName, Row) > -1 Then
                            ColName = "O"
                        Else : ColName = "X"
                        End If
                    End If
                End If
                ' Written for every row, so unselected rows and blank names have any earlier mark
                ' cleared.
                JkDataView1.SourceItem(Idx1, ClassColumnIndex.ColumnIndexType.Note) = ColName
            Next
            ProgressBarAct.Visible = False : JkDataView1.ReShowView()
        End If
    End Sub

    Private Sub MenuItemOutPutTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemOutPutTxt.Click
        FormEnabled = False
        Form1Main.OutPutTxtFile(JkDataView1)
        FormEnabled = True
    End Sub

    ''' <summary>
    ''' The filter works as on the main window, on this window's list and filter controls.
    ''' </summary>
    Private Sub ButtonFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilter.Click
        Form1Main.ButtonFilter_Click(sender, e)
    End Sub

    Private Sub ButtonFilterSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilterSub.Click
        Form1Main.ButtonFilterSub_Click(sender, e)
    End Sub

    Private Sub ButtonUnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUnFilter.Click
        Form1Main.ButtonUnFilter_Click(sender, e)
    End Sub

    Private Sub ListBoxFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxFilter.SelectedIndexChanged
        Form1Main.ListBoxFilter_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub ButtonAlikeSongName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAlikeSongName.Click
        Form1Main.ButtonAlikeSongName_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Checks the selected rows as the import does, without importing: column 0 shows "Error" and
    ''' CheckSong's bits for a row that would be rejected.
    ''' </summary>
    Private Sub ButtonCheckEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCheckEdit.Click
        Dim TmpFoundIdx, TmpFoundNum, TmpFlag As Integer
        For Each TmpIndex As Integer In JkDataView1.SelectIndices
            TmpFlag = CheckSong(TmpIndex, TmpFoundIdx, TmpFoundNum)
            JkDataView1.SourceItem(JkDataView1.IndexToSourceItemId(TmpIndex), ClassColumnIndex.ColumnIndexType.Note, False, Nothing) = If(TmpFlag = 0, "", App.Lang("Error") & "  " & TmpFlag)
        Next
        JkDataView1.ReShowView(False)
    End Sub

    ''' <summary>
    ''' Joins the selected rows into one song: the first keeps its data and takes the files and
    ''' file types of the others, which are removed.
    ''' </summary>
    Private Sub ButtonSongJoin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSongJoin.Click
        RemoveSongRows(JoinSongRows(JkDataView1.SelectIndices.Select(Function(TmpIndex) JkDataView1.IndexToSourceItemId(TmpIndex)).ToList))
    End Sub

    ''' <summary>
    ''' Joins each set of rows with the same song name and singers; with CheckBoxSingerSpaceIsAlike
    ''' the singers are compared without their spaces, as the same-name button does.
    ''' </summary>
    Private Sub ButtonSongJoinAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSongJoinAll.Click
        Dim TmpGroups As New Dictionary(Of String, List(Of Integer))
        Dim TmpKey As String
        For TmpId As Integer = 0 To JkDataView1.RowAllCount - 1
            TmpKey = CStr(JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Singer, True, "")).Trim.ToUpper
            If CheckBoxSingerSpaceIsAlike.Checked Then TmpKey = TmpKey.Replace(" ", "")
            TmpKey = CStr(JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.Name, True, "")).Trim.ToUpper & vbTab & TmpKey
            If Not TmpGroups.ContainsKey(TmpKey) Then TmpGroups(TmpKey) = New List(Of Integer)
            TmpGroups(TmpKey).Add(TmpId)
        Next
        RemoveSongRows(TmpGroups.Where(Function(TmpX) Not TmpX.Key.StartsWith(vbTab)).SelectMany(Function(TmpX) JoinSongRows(TmpX.Value)).ToList)
    End Sub

    ''' <summary>
    ''' Gives the first row (a source id) the files (column 22, one per line) and file types (columns
    ''' 12, 13) of the others, and returns the others.
    ''' </summary>
    Private Function JoinSongRows(ByVal TmpIds As List(Of Integer)) As List(Of Integer)
        If TmpIds.Count < 2 Then Return New List(Of Integer)
        Dim TmpTypeId As Integer = 0
        Dim TmpFiles As New List(Of String)
        For Each TmpId As Integer In TmpIds
            TmpTypeId = TmpTypeId Or CInt(Val(JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.FileTypeId, True, 0)))
            TmpFiles.Add(CStr(JkDataView1.SourceItem(TmpId, ClassColumnIndex.ColumnIndexType.FilePath, True, "")).Trim)
        Next
        JkDataView1.SourceItem(TmpIds(0), ClassColumnIndex.ColumnIndexType.FileTypeId, False, Nothing) = TmpTypeId
        JkDataView1.SourceItem(TmpIds(0), ClassColumnIndex.ColumnIndexType.FileTypeIdStr, False, Nothing) = UdbBase.SongFileType.TypeIdToStr(TmpTypeId, False)
        JkDataView1.SourceItem(TmpIds(0), ClassColumnIndex.ColumnIndexType.FilePath, False, Nothing) = String.Join(vbCrLf, TmpFiles)
        Return TmpIds.Skip(1).ToList
    End Function

    ''' <summary>
    ''' Removes rows by source id, the highest first so the others keep their ids.
    ''' </summary>
    Private Sub RemoveSongRows(ByVal TmpIds As List(Of Integer))
        For Each TmpId As Integer In TmpIds.OrderByDescending(Function(TmpX) TmpX)
            JkDataView1.RemoveAtInAll(TmpId, False)
        Next
        JkDataView1.ReShowView(False)
    End Sub

End Class
