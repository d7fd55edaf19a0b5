<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectUdbFormat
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectUdbFormat))
        Me.LabelFormSelectUdbFormatTitle = New System.Windows.Forms.Label()
        Me.RadioButtonMenu4 = New System.Windows.Forms.RadioButton()
        Me.PictureBoxMenu4 = New System.Windows.Forms.PictureBox()
        Me.RadioButtonMenu8 = New System.Windows.Forms.RadioButton()
        Me.PictureBoxMenu8 = New System.Windows.Forms.PictureBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LabelFormSelectUdbFormatWarning = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PictureBoxMenu4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxMenu8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelFormSelectUdbFormatTitle
        '
        Me.LabelFormSelectUdbFormatTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelFormSelectUdbFormatTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelFormSelectUdbFormatTitle.Font = New System.Drawing.Font("微軟正黑體", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.LabelFormSelectUdbFormatTitle.Location = New System.Drawing.Point(5, 5)
        Me.LabelFormSelectUdbFormatTitle.Name = "LabelFormSelectUdbFormatTitle"
        Me.LabelFormSelectUdbFormatTitle.Size = New System.Drawing.Size(695, 144)
        Me.LabelFormSelectUdbFormatTitle.TabIndex = 0
        Me.LabelFormSelectUdbFormatTitle.Text = "Select HD Format"
        Me.LabelFormSelectUdbFormatTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadioButtonMenu4
        '
        Me.RadioButtonMenu4.Location = New System.Drawing.Point(12, 266)
        Me.RadioButtonMenu4.Name = "RadioButtonMenu4"
        Me.RadioButtonMenu4.Size = New System.Drawing.Size(81, 27)
        Me.RadioButtonMenu4.TabIndex = 3
        Me.RadioButtonMenu4.Text = "4 Menu UI"
        Me.RadioButtonMenu4.UseVisualStyleBackColor = True
        '
        'PictureBoxMenu4
        '
        Me.PictureBoxMenu4.BackgroundImage = CType(resources.GetObject("PictureBoxMenu4.BackgroundImage"), System.Drawing.Image)
        Me.PictureBoxMenu4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBoxMenu4.Location = New System.Drawing.Point(99, 243)
        Me.PictureBoxMenu4.Name = "PictureBoxMenu4"
        Me.PictureBoxMenu4.Size = New System.Drawing.Size(241, 71)
        Me.PictureBoxMenu4.TabIndex = 1
        Me.PictureBoxMenu4.TabStop = False
        '
        'RadioButtonMenu8
        '
        Me.RadioButtonMenu8.Location = New System.Drawing.Point(12, 349)
        Me.RadioButtonMenu8.Name = "RadioButtonMenu8"
        Me.RadioButtonMenu8.Size = New System.Drawing.Size(81, 27)
        Me.RadioButtonMenu8.TabIndex = 2
        Me.RadioButtonMenu8.Text = "8 Menu UI"
        Me.RadioButtonMenu8.UseVisualStyleBackColor = True
        '
        'PictureBoxMenu8
        '
        Me.PictureBoxMenu8.BackgroundImage = CType(resources.GetObject("PictureBoxMenu8.BackgroundImage"), System.Drawing.Image)
        Me.PictureBoxMenu8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBoxMenu8.Location = New System.Drawing.Point(99, 323)
        Me.PictureBoxMenu8.Name = "PictureBoxMenu8"
        Me.PictureBoxMenu8.Size = New System.Drawing.Size(482, 71)
        Me.PictureBoxMenu8.TabIndex = 3
        Me.PictureBoxMenu8.TabStop = False
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(252, 422)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(144, 55)
        Me.ButtonOK.TabIndex = 4
        Me.ButtonOK.Text = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(487, 422)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(144, 55)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LabelFormSelectUdbFormatWarning
        '
        Me.LabelFormSelectUdbFormatWarning.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelFormSelectUdbFormatWarning.Font = New System.Drawing.Font("微軟正黑體", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.LabelFormSelectUdbFormatWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelFormSelectUdbFormatWarning.Location = New System.Drawing.Point(5, 149)
        Me.LabelFormSelectUdbFormatWarning.Name = "LabelFormSelectUdbFormatWarning"
        Me.LabelFormSelectUdbFormatWarning.Size = New System.Drawing.Size(695, 71)
        Me.LabelFormSelectUdbFormatWarning.TabIndex = 6
        Me.LabelFormSelectUdbFormatWarning.Text = "Warning"
        '
        'FormSelectUdbFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(705, 498)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelFormSelectUdbFormatWarning)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.PictureBoxMenu8)
        Me.Controls.Add(Me.RadioButtonMenu8)
        Me.Controls.Add(Me.PictureBoxMenu4)
        Me.Controls.Add(Me.RadioButtonMenu4)
        Me.Controls.Add(Me.LabelFormSelectUdbFormatTitle)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSelectUdbFormat"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormSelectUdbFormat"
        CType(Me.PictureBoxMenu4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxMenu8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelFormSelectUdbFormatTitle As System.Windows.Forms.Label
    Friend WithEvents RadioButtonMenu4 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBoxMenu4 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonMenu8 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBoxMenu8 As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents LabelFormSelectUdbFormatWarning As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
