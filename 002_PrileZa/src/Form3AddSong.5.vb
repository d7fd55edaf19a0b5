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
        IDandName = Form1Main.JkDataView1.ColumnAllItemS(1) : SelctID = JkDataView1.SelectIndices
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
                If (Idx - IdxTmp) > 99 Then IdxTmp = Idx : ProgressBarAct.Value = IdxTmp : ActInfo.Text = "0 / " & (IdxTmp + 1) : Application.DoEvents()
                ColName = "" '變數先 不要NOTHING
                ' Idx is a position in the view, where the selection is read; the data goes
                ' through the source item id.
                Idx1 = JkDataView1.IndexToSourceItemId(Idx) : m0 = JkDataView1.ListView1.SelectedIndices.Contains(Idx)
                If m0 Then
                    Row = JkDataView1.SourceItem(Idx1, 1) : Row = Trim(Row)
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
                JkDataView1.SourceItem(Idx1, 0) = ColName
            Next
            ProgressBarAct.Visible = False : JkDataView1.ReShowView()
        End If
    End Sub

    Private Sub MenuItemOutPutTxt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemOutPutTxt.Click
        FormEnabled = False
        Form1Main.OutPutTxtFile(JkDataView1)
        FormEnabled = True
    End Sub

End Class
