''' <summary>
''' Copies every file listed in SrcSongPath into one destination folder whose path is kept in the
''' shared setting BaseVar.FmMakeSongDiscDataPath. The text box writes that setting on each edit,
''' Browse fills the text box, and closing the dialog saves settings through Form1Main.SaveIni. OK
''' first empties or creates the folder, then copies files one by one on the UI thread. Between
''' files it pumps messages so that a Stop click can set IsStop. The caller must fill SrcSongPath
''' before OK is pressed.
''' </summary>
Public Class FormMakeSongDisc


    ''' <summary>
    ''' Full source paths; only each file's name is kept at the destination, so all copies land side
    ''' by side in one folder.
    ''' </summary>
    Public SrcSongPath As String()
    ''' <summary>
    ''' Set by Stop or by a failed copy, tested before each copy, and cleared again once a stopped
    ''' run ends.
    ''' </summary>
    Private IsStop As Boolean = False
    Private Sub FormMakeSongDisc_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form1Main.SaveIni()
        ButtonOk.Focus()
    End Sub

    Private Sub FormMakeSongDisc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStripStatusLabelActInfo.Text = ""
        ' Assigning Text raises TextChanged, which writes the trimmed value back into the setting.
        TextBoxMakeSongDiscPath.Text = BaseVar.FmMakeSongDiscDataPath
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Dim Msg As String
        If BaseVar.FmMakeSongDiscDataPath <> "" Then

            Try

                If IO.Directory.Exists(BaseVar.FmMakeSongDiscDataPath) = True Then
                    Msg = App.Lang("Delete Old MakeSongDiscData")
                    ToolStripStatusLabelActInfo.Text = Msg
                    ' Lets the status text repaint before a delete that may take a while.
                    Application.DoEvents()
                    ' Recursive delete and recreate leave an empty folder, so files from an
                    ' earlier run cannot clash with copies made without overwrite.
                    IO.Directory.Delete(BaseVar.FmMakeSongDiscDataPath, True)
                    IO.Directory.CreateDirectory(BaseVar.FmMakeSongDiscDataPath)
                Else
                    IO.Directory.CreateDirectory(BaseVar.FmMakeSongDiscDataPath)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Path Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The controls are not yet disabled at this point, so returning leaves the form
                ' usable.
                Return
            End Try

            If IO.Directory.Exists(BaseVar.FmMakeSongDiscDataPath) = True Then

                Dim DstFilePath As String '目的檔案路徑
                Dim OneFileName As String = "" '單一檔案名
                Dim sif As IO.FileInfo '來源檔案資訊
                Dim FileCount As Int32
                Dim I As Integer


                ' Everything but Stop is disabled, because the DoEvents calls in the loop would
                ' otherwise let these buttons and the path box run their handlers mid-copy.
                IsStop = False
                ButtonStop.Enabled = True
                ButtonOk.Enabled = False
                ButtonCancel.Enabled = False
                ButtonBrowse.Enabled = False
                TextBoxMakeSongDiscPath.Enabled = False


                Msg = App.Lang("Converges... Please later...")
                ToolStripStatusLabelActInfo.Text = Msg

                DstFilePath = App.AddPath(BaseVar.FmMakeSongDiscDataPath)

                OneFileName = ""
                FileCount = SrcSongPath.Length
                ToolStripProgressBar1.Minimum = 0
                ToolStripProgressBar1.Value = 0
                ' The bar uses zero-based values while the label counts from one; with 3 files the
                ' bar goes 0, 1, 2 and the label reads "1 / 3" to "3 / 3".
                ToolStripProgressBar1.Maximum = FileCount - 1
                ToolStripStatusLabelProgress.Text = "0 / " & FileCount.ToString
                Application.DoEvents()


                For I = 0 To FileCount - 1
                    ToolStripStatusLabelProgress.Text = CStr(I + 1) & " / " & FileCount.ToString
                    ToolStripProgressBar1.Value = I
                    ' Pumping messages here is the only point where a Stop click can be handled,
                    ' because the copy itself blocks the UI thread.
                    Application.DoEvents()
                    Threading.Thread.Sleep(15)

                    sif = New IO.FileInfo(SrcSongPath(I)) '取來源檔案資訊
                    OneFileName = DstFilePath & sif.Name


                    ' The flag is tested before copying, so a stop leaves every file already
                    ' copied in place and skips the rest.
                    If IsStop Then
                        Exit For
                    End If
                    ' With overwrite False, a second source with the same file name makes this
                    ' throw; the error is shown and the copy ends as if stopped.
                    Try
                        sif.CopyTo(OneFileName, False)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Copy Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        IsStop = True
                        Exit For
                    End Try
                Next

                ButtonOk.Enabled = True
                ButtonCancel.Enabled = True
                ButtonBrowse.Enabled = True
                TextBoxMakeSongDiscPath.Enabled = True
                ButtonStop.Enabled = False

                ' After a stop the dialog stays open with the flag cleared; OK is returned only
                ' when every file was copied, and then "Browse Dir" hands the folder to xdg-open;
                ' where there is none, nothing is shown.
                If IsStop Then
                    IsStop = False
                Else
                    ' Setting DialogResult closes the form when it is shown modally.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    If CheckBoxMakeOkBrowse.Checked Then
                        Try : Process.Start("xdg-open", """" & BaseVar.FmMakeSongDiscDataPath & """") : Catch ex As Exception : End Try
                    End If
                End If

            End If
        Else
            Msg = App.Lang("Don't Have MakeSongDiscPath")
            MessageBox.Show(Msg, Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub TextBoxMakeSongDiscPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMakeSongDiscPath.TextChanged
        ' Trimming makes a path of only spaces count as empty for the checks in OK and Browse.
        BaseVar.FmMakeSongDiscDataPath = TextBoxMakeSongDiscPath.Text.Trim
    End Sub

    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        If BaseVar.FmMakeSongDiscDataPath <> "" Then
            ' Opens the folder picker at the current path when there is one.
            FolderBrowserDialog1.SelectedPath = BaseVar.FmMakeSongDiscDataPath

        End If
        FolderBrowserDialog1.ShowNewFolderButton = True
        FolderBrowserDialog1.Description = LabelMakeSongDiscPath.Text
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBoxMakeSongDiscPath.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
        ' Only raises the flag; a copy already running finishes, and the loop ends before the next
        ' file.
        IsStop = True
    End Sub


End Class
