<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MakeSongDiscSet
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelMakeSongDiscPath As System.Windows.Forms.Label
    Friend WithEvents ButtonPath As System.Windows.Forms.Button
    Friend WithEvents CheckBoxAutoSplit As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxSplitSize As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelSelSongCount As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelWillDelDirAllFile As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LabelSpace As System.Windows.Forms.Label
    Friend WithEvents TextBoxPath As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ComboBoxSplitSizeText As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSplitSize As System.Windows.Forms.ComboBox
    Friend WithEvents LabelSizeText As System.Windows.Forms.Label
    Friend WithEvents TextBoxHDSize As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSongSize As System.Windows.Forms.TextBox

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MakeSongDiscSet))
        Me.ButtonOk = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.LabelMakeSongDiscPath = New System.Windows.Forms.Label
        Me.TextBoxPath = New System.Windows.Forms.TextBox
        Me.ButtonPath = New System.Windows.Forms.Button
        Me.CheckBoxAutoSplit = New System.Windows.Forms.CheckBox
        Me.TextBoxSplitSize = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBoxSplitSizeText = New System.Windows.Forms.ComboBox
        Me.LabelSelSongCount = New System.Windows.Forms.Label
        Me.LabelSizeText = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LabelWillDelDirAllFile = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.LabelSpace = New System.Windows.Forms.Label
        Me.ComboBoxSplitSize = New System.Windows.Forms.ComboBox
        Me.TextBoxHDSize = New System.Windows.Forms.TextBox
        Me.TextBoxSongSize = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(116, 251)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(104, 30)
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "ButtonOK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(276, 251)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(104, 30)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "ButtonCanCel"
        '
        'LabelMakeSongDiscPath
        '
        Me.LabelMakeSongDiscPath.Location = New System.Drawing.Point(60, 118)
        Me.LabelMakeSongDiscPath.Name = "LabelMakeSongDiscPath"
        Me.LabelMakeSongDiscPath.Size = New System.Drawing.Size(362, 20)
        Me.LabelMakeSongDiscPath.TabIndex = 2
        Me.LabelMakeSongDiscPath.Text = "LabelMakeSongDiscPath"
        Me.LabelMakeSongDiscPath.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TextBoxPath
        '
        Me.TextBoxPath.Location = New System.Drawing.Point(58, 141)
        Me.TextBoxPath.Name = "TextBoxPath"
        Me.TextBoxPath.ReadOnly = True
        Me.TextBoxPath.Size = New System.Drawing.Size(328, 22)
        Me.TextBoxPath.TabIndex = 3
        Me.TextBoxPath.Text = "TextBoxPath"
        '
        'ButtonPath
        '
        Me.ButtonPath.Location = New System.Drawing.Point(390, 140)
        Me.ButtonPath.Name = "ButtonPath"
        Me.ButtonPath.Size = New System.Drawing.Size(30, 24)
        Me.ButtonPath.TabIndex = 4
        Me.ButtonPath.Text = "..."
        '
        'CheckBoxAutoSplit
        '
        Me.CheckBoxAutoSplit.Checked = True
        Me.CheckBoxAutoSplit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAutoSplit.Location = New System.Drawing.Point(60, 202)
        Me.CheckBoxAutoSplit.Name = "CheckBoxAutoSplit"
        Me.CheckBoxAutoSplit.Size = New System.Drawing.Size(116, 18)
        Me.CheckBoxAutoSplit.TabIndex = 5
        Me.CheckBoxAutoSplit.Text = "CheckBoxAutoSplit"
        '
        'TextBoxSplitSize
        '
        Me.TextBoxSplitSize.Location = New System.Drawing.Point(178, 198)
        Me.TextBoxSplitSize.MaxLength = 6
        Me.TextBoxSplitSize.Name = "TextBoxSplitSize"
        Me.TextBoxSplitSize.ReadOnly = True
        Me.TextBoxSplitSize.Size = New System.Drawing.Size(60, 22)
        Me.TextBoxSplitSize.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(240, 202)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 20)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "MB"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ComboBoxSplitSizeText
        '
        Me.ComboBoxSplitSizeText.Location = New System.Drawing.Point(274, 200)
        Me.ComboBoxSplitSizeText.Name = "ComboBoxSplitSizeText"
        Me.ComboBoxSplitSizeText.Size = New System.Drawing.Size(102, 20)
        Me.ComboBoxSplitSizeText.TabIndex = 8
        '
        'LabelSelSongCount
        '
        Me.LabelSelSongCount.Location = New System.Drawing.Point(62, 58)
        Me.LabelSelSongCount.Name = "LabelSelSongCount"
        Me.LabelSelSongCount.Size = New System.Drawing.Size(142, 22)
        Me.LabelSelSongCount.TabIndex = 9
        Me.LabelSelSongCount.Text = "LabelSelSongCount"
        '
        'LabelSizeText
        '
        Me.LabelSizeText.Location = New System.Drawing.Point(62, 86)
        Me.LabelSizeText.Name = "LabelSizeText"
        Me.LabelSizeText.Size = New System.Drawing.Size(192, 18)
        Me.LabelSizeText.TabIndex = 10
        Me.LabelSizeText.Text = "LabelSize"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("新細明體", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Label2.Location = New System.Drawing.Point(70, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(358, 40)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "製作灌歌光碟"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelWillDelDirAllFile
        '
        Me.LabelWillDelDirAllFile.ForeColor = System.Drawing.Color.Red
        Me.LabelWillDelDirAllFile.Location = New System.Drawing.Point(58, 168)
        Me.LabelWillDelDirAllFile.Name = "LabelWillDelDirAllFile"
        Me.LabelWillDelDirAllFile.Size = New System.Drawing.Size(432, 20)
        Me.LabelWillDelDirAllFile.TabIndex = 12
        Me.LabelWillDelDirAllFile.Text = "LabelWillDelDirAllFile"
        '
        'LabelSpace
        '
        Me.LabelSpace.Location = New System.Drawing.Point(426, 146)
        Me.LabelSpace.Name = "LabelSpace"
        Me.LabelSpace.Size = New System.Drawing.Size(64, 16)
        Me.LabelSpace.TabIndex = 13
        Me.LabelSpace.Text = "0"
        '
        'ComboBoxSplitSize
        '
        Me.ComboBoxSplitSize.Location = New System.Drawing.Point(398, 200)
        Me.ComboBoxSplitSize.Name = "ComboBoxSplitSize"
        Me.ComboBoxSplitSize.Size = New System.Drawing.Size(92, 20)
        Me.ComboBoxSplitSize.TabIndex = 14
        Me.ComboBoxSplitSize.Visible = False
        '
        'TextBoxHDSize
        '
        Me.TextBoxHDSize.Location = New System.Drawing.Point(348, 106)
        Me.TextBoxHDSize.Name = "TextBoxHDSize"
        Me.TextBoxHDSize.Size = New System.Drawing.Size(150, 22)
        Me.TextBoxHDSize.TabIndex = 16
        Me.TextBoxHDSize.Text = "TextBoxHDSize"
        Me.TextBoxHDSize.Visible = False
        '
        'TextBoxSongSize
        '
        Me.TextBoxSongSize.Location = New System.Drawing.Point(232, 74)
        Me.TextBoxSongSize.Name = "TextBoxSongSize"
        Me.TextBoxSongSize.Size = New System.Drawing.Size(150, 22)
        Me.TextBoxSongSize.TabIndex = 17
        Me.TextBoxSongSize.Text = "TextBoxSongSize"
        Me.TextBoxSongSize.Visible = False
        '
        'MakeSongDiscSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(508, 302)
        Me.Controls.Add(Me.TextBoxSongSize)
        Me.Controls.Add(Me.TextBoxHDSize)
        Me.Controls.Add(Me.TextBoxSplitSize)
        Me.Controls.Add(Me.CheckBoxAutoSplit)
        Me.Controls.Add(Me.TextBoxPath)
        Me.Controls.Add(Me.ComboBoxSplitSize)
        Me.Controls.Add(Me.LabelSpace)
        Me.Controls.Add(Me.LabelWillDelDirAllFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelSizeText)
        Me.Controls.Add(Me.LabelSelSongCount)
        Me.Controls.Add(Me.ComboBoxSplitSizeText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonPath)
        Me.Controls.Add(Me.LabelMakeSongDiscPath)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MakeSongDiscSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AddSongDiscSet"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
