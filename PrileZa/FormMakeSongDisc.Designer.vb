<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMakeSongDisc
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LabelMakeSongDiscTitle = New System.Windows.Forms.Label
        Me.TextBoxMakeSongDiscPath = New System.Windows.Forms.TextBox
        Me.LabelMakeSongDiscPath = New System.Windows.Forms.Label
        Me.ButtonBrowse = New System.Windows.Forms.Button
        Me.LabelWillDelDirAllFile = New System.Windows.Forms.Label
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.LabelDataTotalSizeTitle = New System.Windows.Forms.Label
        Me.TextBoxTotalSize = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TextBoxSongCount = New System.Windows.Forms.TextBox
        Me.LabelSongCount = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripStatusLabelProgress = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabelActInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.TextBoxFileCount = New System.Windows.Forms.TextBox
        Me.LabelFileCount = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ButtonStop = New System.Windows.Forms.Button
        Me.CheckBoxMakeOkBrowse = New System.Windows.Forms.CheckBox
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelMakeSongDiscTitle
        '
        Me.LabelMakeSongDiscTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelMakeSongDiscTitle.Font = New System.Drawing.Font("微軟正黑體", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.LabelMakeSongDiscTitle.Location = New System.Drawing.Point(0, 0)
        Me.LabelMakeSongDiscTitle.Name = "LabelMakeSongDiscTitle"
        Me.LabelMakeSongDiscTitle.Size = New System.Drawing.Size(597, 86)
        Me.LabelMakeSongDiscTitle.TabIndex = 0
        Me.LabelMakeSongDiscTitle.Text = "製灌"
        Me.LabelMakeSongDiscTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxMakeSongDiscPath
        '
        Me.TextBoxMakeSongDiscPath.Location = New System.Drawing.Point(7, 131)
        Me.TextBoxMakeSongDiscPath.Name = "TextBoxMakeSongDiscPath"
        Me.TextBoxMakeSongDiscPath.Size = New System.Drawing.Size(490, 22)
        Me.TextBoxMakeSongDiscPath.TabIndex = 1
        '
        'LabelMakeSongDiscPath
        '
        Me.LabelMakeSongDiscPath.AutoSize = True
        Me.LabelMakeSongDiscPath.Location = New System.Drawing.Point(5, 116)
        Me.LabelMakeSongDiscPath.Name = "LabelMakeSongDiscPath"
        Me.LabelMakeSongDiscPath.Size = New System.Drawing.Size(94, 12)
        Me.LabelMakeSongDiscPath.TabIndex = 2
        Me.LabelMakeSongDiscPath.Text = "LabelDataSavePath"
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Location = New System.Drawing.Point(503, 127)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(82, 26)
        Me.ButtonBrowse.TabIndex = 3
        Me.ButtonBrowse.Text = "Browse"
        Me.ButtonBrowse.UseVisualStyleBackColor = True
        '
        'LabelWillDelDirAllFile
        '
        Me.LabelWillDelDirAllFile.AutoSize = True
        Me.LabelWillDelDirAllFile.Font = New System.Drawing.Font("微軟正黑體", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.LabelWillDelDirAllFile.ForeColor = System.Drawing.Color.Red
        Me.LabelWillDelDirAllFile.Location = New System.Drawing.Point(12, 157)
        Me.LabelWillDelDirAllFile.Name = "LabelWillDelDirAllFile"
        Me.LabelWillDelDirAllFile.Size = New System.Drawing.Size(83, 21)
        Me.LabelWillDelDirAllFile.TabIndex = 4
        Me.LabelWillDelDirAllFile.Text = "Delete All"
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(231, 325)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(115, 46)
        Me.ButtonOk.TabIndex = 5
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(470, 325)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(115, 46)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LabelDataTotalSizeTitle
        '
        Me.LabelDataTotalSizeTitle.AutoSize = True
        Me.LabelDataTotalSizeTitle.Location = New System.Drawing.Point(5, 230)
        Me.LabelDataTotalSizeTitle.Name = "LabelDataTotalSizeTitle"
        Me.LabelDataTotalSizeTitle.Size = New System.Drawing.Size(90, 12)
        Me.LabelDataTotalSizeTitle.TabIndex = 7
        Me.LabelDataTotalSizeTitle.Text = "DataTotalSizeTitle"
        '
        'TextBoxTotalSize
        '
        Me.TextBoxTotalSize.Location = New System.Drawing.Point(7, 245)
        Me.TextBoxTotalSize.Name = "TextBoxTotalSize"
        Me.TextBoxTotalSize.ReadOnly = True
        Me.TextBoxTotalSize.Size = New System.Drawing.Size(490, 22)
        Me.TextBoxTotalSize.TabIndex = 8
        '
        'TextBoxSongCount
        '
        Me.TextBoxSongCount.Location = New System.Drawing.Point(7, 200)
        Me.TextBoxSongCount.Name = "TextBoxSongCount"
        Me.TextBoxSongCount.ReadOnly = True
        Me.TextBoxSongCount.Size = New System.Drawing.Size(88, 22)
        Me.TextBoxSongCount.TabIndex = 10
        '
        'LabelSongCount
        '
        Me.LabelSongCount.AutoSize = True
        Me.LabelSongCount.Location = New System.Drawing.Point(5, 185)
        Me.LabelSongCount.Name = "LabelSongCount"
        Me.LabelSongCount.Size = New System.Drawing.Size(58, 12)
        Me.LabelSongCount.TabIndex = 9
        Me.LabelSongCount.Text = "SongCount"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1, Me.ToolStripStatusLabelProgress, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabelActInfo})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 390)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(597, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'ToolStripStatusLabelProgress
        '
        Me.ToolStripStatusLabelProgress.Name = "ToolStripStatusLabelProgress"
        Me.ToolStripStatusLabelProgress.Size = New System.Drawing.Size(26, 17)
        Me.ToolStripStatusLabelProgress.Text = "0 / 0"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(17, 17)
        Me.ToolStripStatusLabel1.Text = "    "
        '
        'ToolStripStatusLabelActInfo
        '
        Me.ToolStripStatusLabelActInfo.Name = "ToolStripStatusLabelActInfo"
        Me.ToolStripStatusLabelActInfo.Size = New System.Drawing.Size(30, 17)
        Me.ToolStripStatusLabelActInfo.Text = "Act..."
        '
        'TextBoxFileCount
        '
        Me.TextBoxFileCount.Location = New System.Drawing.Point(165, 200)
        Me.TextBoxFileCount.Name = "TextBoxFileCount"
        Me.TextBoxFileCount.ReadOnly = True
        Me.TextBoxFileCount.Size = New System.Drawing.Size(88, 22)
        Me.TextBoxFileCount.TabIndex = 13
        '
        'LabelFileCount
        '
        Me.LabelFileCount.AutoSize = True
        Me.LabelFileCount.Location = New System.Drawing.Point(163, 185)
        Me.LabelFileCount.Name = "LabelFileCount"
        Me.LabelFileCount.Size = New System.Drawing.Size(51, 12)
        Me.LabelFileCount.TabIndex = 12
        Me.LabelFileCount.Text = "FileCount"
        '
        'ButtonStop
        '
        Me.ButtonStop.Enabled = False
        Me.ButtonStop.Location = New System.Drawing.Point(352, 339)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(86, 32)
        Me.ButtonStop.TabIndex = 14
        Me.ButtonStop.Text = "Stop"
        Me.ButtonStop.UseVisualStyleBackColor = True
        '
        'CheckBoxMakeOkBrowse
        '
        Me.CheckBoxMakeOkBrowse.AutoSize = True
        Me.CheckBoxMakeOkBrowse.Checked = True
        Me.CheckBoxMakeOkBrowse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMakeOkBrowse.Location = New System.Drawing.Point(7, 286)
        Me.CheckBoxMakeOkBrowse.Name = "CheckBoxMakeOkBrowse"
        Me.CheckBoxMakeOkBrowse.Size = New System.Drawing.Size(77, 16)
        Me.CheckBoxMakeOkBrowse.TabIndex = 15
        Me.CheckBoxMakeOkBrowse.Text = "Browse Dir"
        Me.CheckBoxMakeOkBrowse.UseVisualStyleBackColor = True
        '
        'FormMakeSongDisc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 412)
        Me.ControlBox = False
        Me.Controls.Add(Me.CheckBoxMakeOkBrowse)
        Me.Controls.Add(Me.ButtonStop)
        Me.Controls.Add(Me.TextBoxFileCount)
        Me.Controls.Add(Me.LabelFileCount)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.TextBoxSongCount)
        Me.Controls.Add(Me.LabelSongCount)
        Me.Controls.Add(Me.TextBoxTotalSize)
        Me.Controls.Add(Me.LabelDataTotalSizeTitle)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.LabelWillDelDirAllFile)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.LabelMakeSongDiscPath)
        Me.Controls.Add(Me.TextBoxMakeSongDiscPath)
        Me.Controls.Add(Me.LabelMakeSongDiscTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "FormMakeSongDisc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormMakeSongDisc"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelMakeSongDiscTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxMakeSongDiscPath As System.Windows.Forms.TextBox
    Friend WithEvents LabelMakeSongDiscPath As System.Windows.Forms.Label
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents LabelWillDelDirAllFile As System.Windows.Forms.Label
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents LabelDataTotalSizeTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxTotalSize As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TextBoxSongCount As System.Windows.Forms.TextBox
    Friend WithEvents LabelSongCount As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelProgress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelActInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TextBoxFileCount As System.Windows.Forms.TextBox
    Friend WithEvents LabelFileCount As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents CheckBoxMakeOkBrowse As System.Windows.Forms.CheckBox
End Class
