Partial Class FormStyleEdit
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormStyleEdit))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PanelAttrib = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PanelAttribList = New System.Windows.Forms.Panel
        Me.ButtonAttribPath = New System.Windows.Forms.Button
        Me.ButtonAttribColor = New System.Windows.Forms.Button
        Me.ComboBoxAttrib = New System.Windows.Forms.ComboBox
        Me.ButtonAttribFont = New System.Windows.Forms.Button
        Me.TextBoxAttrib = New System.Windows.Forms.TextBox
        Me.ListViewAttrib = New System.Windows.Forms.ListView
        Me.VScrollBarAttrib = New System.Windows.Forms.VScrollBar
        Me.HScrollBarAttrib = New System.Windows.Forms.HScrollBar
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.TextBoxAttribTooltip = New System.Windows.Forms.TextBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.ComboBoxUseControl = New System.Windows.Forms.ComboBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.LabelAttrib = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Control = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButtonPrint = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripComboBoxViewZoom = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonZoomAdd = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonDec = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonUp = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonDown = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonCopy = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonPaste = New System.Windows.Forms.ToolStripButton
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.PanelView = New System.Windows.Forms.Panel
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.PanelAttrib.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelAttribList.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.PanelView.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 370)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(339, 63)
        Me.Panel1.TabIndex = 0
        '
        'PanelAttrib
        '
        Me.PanelAttrib.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelAttrib.Controls.Add(Me.Panel2)
        Me.PanelAttrib.Controls.Add(Me.Splitter4)
        Me.PanelAttrib.Controls.Add(Me.Panel7)
        Me.PanelAttrib.Controls.Add(Me.Panel6)
        Me.PanelAttrib.Controls.Add(Me.Panel5)
        Me.PanelAttrib.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelAttrib.Location = New System.Drawing.Point(344, 53)
        Me.PanelAttrib.Name = "PanelAttrib"
        Me.PanelAttrib.Size = New System.Drawing.Size(303, 380)
        Me.PanelAttrib.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.PanelAttribList)
        Me.Panel2.Controls.Add(Me.VScrollBarAttrib)
        Me.Panel2.Controls.Add(Me.HScrollBarAttrib)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 51)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(301, 192)
        Me.Panel2.TabIndex = 9
        '
        'PanelAttribList
        '
        Me.PanelAttribList.Controls.Add(Me.ButtonAttribPath)
        Me.PanelAttribList.Controls.Add(Me.ButtonAttribColor)
        Me.PanelAttribList.Controls.Add(Me.ComboBoxAttrib)
        Me.PanelAttribList.Controls.Add(Me.ButtonAttribFont)
        Me.PanelAttribList.Controls.Add(Me.TextBoxAttrib)
        Me.PanelAttribList.Controls.Add(Me.ListViewAttrib)
        Me.PanelAttribList.Location = New System.Drawing.Point(22, 5)
        Me.PanelAttribList.Name = "PanelAttribList"
        Me.PanelAttribList.Size = New System.Drawing.Size(184, 157)
        Me.PanelAttribList.TabIndex = 7
        '
        'ButtonAttribPath
        '
        Me.ButtonAttribPath.Location = New System.Drawing.Point(126, 56)
        Me.ButtonAttribPath.Name = "ButtonAttribPath"
        Me.ButtonAttribPath.Size = New System.Drawing.Size(32, 22)
        Me.ButtonAttribPath.TabIndex = 5
        Me.ButtonAttribPath.Text = "..."
        Me.ButtonAttribPath.UseVisualStyleBackColor = True
        Me.ButtonAttribPath.Visible = False
        '
        'ButtonAttribColor
        '
        Me.ButtonAttribColor.Location = New System.Drawing.Point(126, 110)
        Me.ButtonAttribColor.Name = "ButtonAttribColor"
        Me.ButtonAttribColor.Size = New System.Drawing.Size(32, 22)
        Me.ButtonAttribColor.TabIndex = 4
        Me.ButtonAttribColor.Text = "..."
        Me.ButtonAttribColor.UseVisualStyleBackColor = True
        Me.ButtonAttribColor.Visible = False
        '
        'ComboBoxAttrib
        '
        Me.ComboBoxAttrib.FormattingEnabled = True
        Me.ComboBoxAttrib.Items.AddRange(New Object() {"True", "False"})
        Me.ComboBoxAttrib.Location = New System.Drawing.Point(16, 84)
        Me.ComboBoxAttrib.MaxDropDownItems = 10
        Me.ComboBoxAttrib.Name = "ComboBoxAttrib"
        Me.ComboBoxAttrib.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxAttrib.TabIndex = 1
        Me.ComboBoxAttrib.Visible = False
        '
        'ButtonAttribFont
        '
        Me.ButtonAttribFont.Location = New System.Drawing.Point(126, 84)
        Me.ButtonAttribFont.Name = "ButtonAttribFont"
        Me.ButtonAttribFont.Size = New System.Drawing.Size(32, 22)
        Me.ButtonAttribFont.TabIndex = 3
        Me.ButtonAttribFont.Text = "..."
        Me.ButtonAttribFont.UseVisualStyleBackColor = True
        Me.ButtonAttribFont.Visible = False
        '
        'TextBoxAttrib
        '
        Me.TextBoxAttrib.Location = New System.Drawing.Point(16, 110)
        Me.TextBoxAttrib.Name = "TextBoxAttrib"
        Me.TextBoxAttrib.Size = New System.Drawing.Size(103, 22)
        Me.TextBoxAttrib.TabIndex = 2
        Me.TextBoxAttrib.Visible = False
        Me.TextBoxAttrib.WordWrap = False
        '
        'ListViewAttrib
        '
        Me.ListViewAttrib.FullRowSelect = True
        Me.ListViewAttrib.GridLines = True
        Me.ListViewAttrib.HideSelection = False
        Me.ListViewAttrib.LabelWrap = False
        Me.ListViewAttrib.Location = New System.Drawing.Point(16, 9)
        Me.ListViewAttrib.MultiSelect = False
        Me.ListViewAttrib.Name = "ListViewAttrib"
        Me.ListViewAttrib.Scrollable = False
        Me.ListViewAttrib.Size = New System.Drawing.Size(104, 69)
        Me.ListViewAttrib.TabIndex = 0
        Me.ListViewAttrib.UseCompatibleStateImageBehavior = False
        Me.ListViewAttrib.View = System.Windows.Forms.View.Details
        '
        'VScrollBarAttrib
        '
        Me.VScrollBarAttrib.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBarAttrib.LargeChange = 1
        Me.VScrollBarAttrib.Location = New System.Drawing.Point(279, 0)
        Me.VScrollBarAttrib.Name = "VScrollBarAttrib"
        Me.VScrollBarAttrib.Size = New System.Drawing.Size(20, 170)
        Me.VScrollBarAttrib.TabIndex = 9
        '
        'HScrollBarAttrib
        '
        Me.HScrollBarAttrib.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBarAttrib.LargeChange = 1
        Me.HScrollBarAttrib.Location = New System.Drawing.Point(0, 170)
        Me.HScrollBarAttrib.Name = "HScrollBarAttrib"
        Me.HScrollBarAttrib.Size = New System.Drawing.Size(299, 20)
        Me.HScrollBarAttrib.TabIndex = 8
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Location = New System.Drawing.Point(0, 243)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(301, 5)
        Me.Splitter4.TabIndex = 8
        Me.Splitter4.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.TextBoxAttribTooltip)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Panel7.Location = New System.Drawing.Point(0, 248)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel7.Size = New System.Drawing.Size(301, 130)
        Me.Panel7.TabIndex = 2
        '
        'TextBoxAttribTooltip
        '
        Me.TextBoxAttribTooltip.CausesValidation = False
        Me.TextBoxAttribTooltip.Location = New System.Drawing.Point(66, 21)
        Me.TextBoxAttribTooltip.Multiline = True
        Me.TextBoxAttribTooltip.Name = "TextBoxAttribTooltip"
        Me.TextBoxAttribTooltip.ReadOnly = True
        Me.TextBoxAttribTooltip.Size = New System.Drawing.Size(163, 69)
        Me.TextBoxAttribTooltip.TabIndex = 0
        Me.TextBoxAttribTooltip.WordWrap = False
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.ComboBoxUseControl)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 25)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel6.Size = New System.Drawing.Size(301, 26)
        Me.Panel6.TabIndex = 1
        '
        'ComboBoxUseControl
        '
        Me.ComboBoxUseControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ComboBoxUseControl.FormattingEnabled = True
        Me.ComboBoxUseControl.Location = New System.Drawing.Point(3, 3)
        Me.ComboBoxUseControl.Name = "ComboBoxUseControl"
        Me.ComboBoxUseControl.Size = New System.Drawing.Size(295, 20)
        Me.ComboBoxUseControl.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.Control
        Me.Panel5.BackgroundImage = CType(resources.GetObject("Panel5.BackgroundImage"), System.Drawing.Image)
        Me.Panel5.Controls.Add(Me.LabelAttrib)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel5.Size = New System.Drawing.Size(301, 25)
        Me.Panel5.TabIndex = 0
        '
        'LabelAttrib
        '
        Me.LabelAttrib.BackColor = System.Drawing.Color.Transparent
        Me.LabelAttrib.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelAttrib.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelAttrib.Location = New System.Drawing.Point(2, 2)
        Me.LabelAttrib.Name = "LabelAttrib"
        Me.LabelAttrib.Size = New System.Drawing.Size(297, 21)
        Me.LabelAttrib.TabIndex = 0
        Me.LabelAttrib.Text = "Attrib"
        Me.LabelAttrib.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.ListView1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 53)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel3.Size = New System.Drawing.Size(176, 312)
        Me.Panel3.TabIndex = 2
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Control})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.LabelWrap = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(25, 19)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.Size = New System.Drawing.Size(117, 196)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Control
        '
        Me.Control.Text = "Control"
        Me.Control.Width = 140
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "POINT13.ICO")
        Me.ImageList1.Images.SetKeyName(1, "LABEL.BMP")
        Me.ImageList1.Images.SetKeyName(2, "TABLE.ICO")
        Me.ImageList1.Images.SetKeyName(3, "picture.jpg")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPrint, Me.ToolStripSeparator1, Me.ToolStripComboBoxViewZoom, Me.ToolStripSeparator2, Me.ToolStripButtonZoomAdd, Me.ToolStripButtonDec, Me.ToolStripSeparator3, Me.ToolStripButtonUp, Me.ToolStripButtonDown, Me.ToolStripSeparator4, Me.ToolStripButtonCopy, Me.ToolStripButtonPaste})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(647, 29)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonPrint
        '
        Me.ToolStripButtonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPrint.Image = CType(resources.GetObject("ToolStripButtonPrint.Image"), System.Drawing.Image)
        Me.ToolStripButtonPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrint.Name = "ToolStripButtonPrint"
        Me.ToolStripButtonPrint.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButtonPrint.Text = "ToolStripButton1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 29)
        '
        'ToolStripComboBoxViewZoom
        '
        Me.ToolStripComboBoxViewZoom.Items.AddRange(New Object() {"200 %", "175 %", "150 %", "125 %", "100 %", "90 %", "80 %", "70 %", "60 %", "40 %", "30 %", "20 %"})
        Me.ToolStripComboBoxViewZoom.Name = "ToolStripComboBoxViewZoom"
        Me.ToolStripComboBoxViewZoom.Size = New System.Drawing.Size(121, 29)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 29)
        '
        'ToolStripButtonZoomAdd
        '
        Me.ToolStripButtonZoomAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonZoomAdd.Image = CType(resources.GetObject("ToolStripButtonZoomAdd.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomAdd.Name = "ToolStripButtonZoomAdd"
        Me.ToolStripButtonZoomAdd.Size = New System.Drawing.Size(25, 26)
        Me.ToolStripButtonZoomAdd.Text = "Z +"
        '
        'ToolStripButtonDec
        '
        Me.ToolStripButtonDec.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonDec.Image = CType(resources.GetObject("ToolStripButtonDec.Image"), System.Drawing.Image)
        Me.ToolStripButtonDec.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDec.Name = "ToolStripButtonDec"
        Me.ToolStripButtonDec.Size = New System.Drawing.Size(23, 26)
        Me.ToolStripButtonDec.Text = "Z -"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 29)
        '
        'ToolStripButtonUp
        '
        Me.ToolStripButtonUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUp.Image = CType(resources.GetObject("ToolStripButtonUp.Image"), System.Drawing.Image)
        Me.ToolStripButtonUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUp.Name = "ToolStripButtonUp"
        Me.ToolStripButtonUp.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButtonUp.Text = "UP"
        '
        'ToolStripButtonDown
        '
        Me.ToolStripButtonDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDown.Image = CType(resources.GetObject("ToolStripButtonDown.Image"), System.Drawing.Image)
        Me.ToolStripButtonDown.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDown.Name = "ToolStripButtonDown"
        Me.ToolStripButtonDown.Size = New System.Drawing.Size(27, 26)
        Me.ToolStripButtonDown.Text = "Down"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 29)
        '
        'ToolStripButtonCopy
        '
        Me.ToolStripButtonCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCopy.Image = CType(resources.GetObject("ToolStripButtonCopy.Image"), System.Drawing.Image)
        Me.ToolStripButtonCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCopy.Name = "ToolStripButtonCopy"
        Me.ToolStripButtonCopy.Size = New System.Drawing.Size(23, 26)
        Me.ToolStripButtonCopy.Text = "ToolStripButton1"
        '
        'ToolStripButtonPaste
        '
        Me.ToolStripButtonPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPaste.Enabled = False
        Me.ToolStripButtonPaste.Image = CType(resources.GetObject("ToolStripButtonPaste.Image"), System.Drawing.Image)
        Me.ToolStripButtonPaste.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPaste.Name = "ToolStripButtonPaste"
        Me.ToolStripButtonPaste.Size = New System.Drawing.Size(23, 26)
        Me.ToolStripButtonPaste.Text = "ToolStripButton2"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(647, 24)
        Me.MenuStrip1.TabIndex = 4
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.LoadAsToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(34, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As ..."
        '
        'LoadAsToolStripMenuItem
        '
        Me.LoadAsToolStripMenuItem.Name = "LoadAsToolStripMenuItem"
        Me.LoadAsToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.LoadAsToolStripMenuItem.Text = "Load As..."
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter1.Location = New System.Drawing.Point(176, 53)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 312)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter2.Location = New System.Drawing.Point(339, 53)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(5, 380)
        Me.Splitter2.TabIndex = 6
        Me.Splitter2.TabStop = False
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Location = New System.Drawing.Point(0, 365)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(339, 5)
        Me.Splitter3.TabIndex = 7
        Me.Splitter3.TabStop = False
        '
        'PanelView
        '
        Me.PanelView.BackColor = System.Drawing.Color.Silver
        Me.PanelView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelView.Controls.Add(Me.VScrollBar1)
        Me.PanelView.Controls.Add(Me.HScrollBar1)
        Me.PanelView.Controls.Add(Me.PictureBox1)
        Me.PanelView.Location = New System.Drawing.Point(198, 77)
        Me.PanelView.Name = "PanelView"
        Me.PanelView.Size = New System.Drawing.Size(116, 177)
        Me.PanelView.TabIndex = 8
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.LargeChange = 1
        Me.VScrollBar1.Location = New System.Drawing.Point(92, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(20, 153)
        Me.VScrollBar1.TabIndex = 2
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 153)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(112, 20)
        Me.HScrollBar1.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(27, 14)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(58, 105)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FormStyleEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(647, 433)
        Me.Controls.Add(Me.PanelView)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.PanelAttrib)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FormStyleEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormStyleEdit"
        Me.PanelAttrib.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PanelAttribList.ResumeLayout(False)
        Me.PanelAttribList.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PanelView.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
