Partial Class Form1Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1Main))
        Dim ClassMdbViewData1 As JkDataView.ClassMdbViewData = New JkDataView.ClassMdbViewData()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Form1PanelEdit = New System.Windows.Forms.Panel()
        Me.CheckBoxProtect = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFavorites = New System.Windows.Forms.CheckBox()
        Me.ComboBoxSinger2Country = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSinger1Country = New System.Windows.Forms.ComboBox()
        Me.ComboBoxParty = New System.Windows.Forms.ComboBox()
        Me.LabelParty = New System.Windows.Forms.Label()
        Me.ComboBoxGroups = New System.Windows.Forms.ComboBox()
        Me.LabelGroups = New System.Windows.Forms.Label()
        Me.ButtonSongJoin = New System.Windows.Forms.Button()
        Me.ComboBoxSinger2Gender = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSinger1Gender = New System.Windows.Forms.ComboBox()
        Me.TextBoxSongNamePinYin = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2ID = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1ID = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2PinYin = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1PinYin = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2Attr = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2 = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1Attr = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1 = New System.Windows.Forms.TextBox()
        Me.Form1CheckBoxEraseSinger = New System.Windows.Forms.CheckBox()
        Me.LabelSongNameLength = New System.Windows.Forms.Label()
        Me.Form1ButtonDelete = New System.Windows.Forms.Button()
        Me.FormButtonEditChange = New System.Windows.Forms.Button()
        Me.ComboBoxNdx = New System.Windows.Forms.ComboBox()
        Me.Form1LabelEditNdx = New System.Windows.Forms.Label()
        Me.ComboBoxLang = New System.Windows.Forms.ComboBox()
        Me.ComboBoxGender = New System.Windows.Forms.ComboBox()
        Me.TextBoxNumber = New System.Windows.Forms.TextBox()
        Me.TextBoxSongName = New System.Windows.Forms.TextBox()
        Me.LabelEditSinger2 = New System.Windows.Forms.Label()
        Me.LabelEditSinger1 = New System.Windows.Forms.Label()
        Me.Form1LabelEditGender = New System.Windows.Forms.Label()
        Me.Form1LabelEditNumber = New System.Windows.Forms.Label()
        Me.Form1LabelEditLang = New System.Windows.Forms.Label()
        Me.Form1LabelEditSongName = New System.Windows.Forms.Label()
        Me.ButtonSortUdb = New System.Windows.Forms.Button()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelSongMode = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.CheckBoxIsHdHaveNetwork = New System.Windows.Forms.CheckBox()
        Me.Form1ButtonHdReNew = New System.Windows.Forms.Button()
        Me.Form1ListBoxHd = New System.Windows.Forms.ListBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Form1LabelHdVolumeLabel = New System.Windows.Forms.Label()
        Me.Form1LabelHdTotalFreeSpace = New System.Windows.Forms.Label()
        Me.Form1LabelHdTotalSize = New System.Windows.Forms.Label()
        Me.Form1LabelHdName = New System.Windows.Forms.Label()
        Me.Form1LabelHdType = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ActInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBarAct = New System.Windows.Forms.ToolStripProgressBar()
        Me.Form1Menu = New System.Windows.Forms.MenuStrip()
        Me.Form1MenuTransform = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuTransform4Menu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuTransform8Menu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemAddDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuEditSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuEditXorSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuEditNoSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemOutPutTxt = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuFindText = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuFindNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuFindDontHaveChar = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuItemFunction = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1ToolStripMenuItemAddSong = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMakeAppendData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Form1ToolStripMenuItemScanFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Fomr1MenuItemSortUdb = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItemPrintSongPaper = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPrintSongPaperLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPrintSongPaperLangCN = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPrintSongPaperGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemPrintSongPaperGroupCN = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1ToolStripMenuItemView = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1ToolStripMenuItemViewSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1ToolStripMenuItemViewLangNdx = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuSetupLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuSetupSortMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemDefPinyin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDefPinyinTw = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDefPinyinCn = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuItemHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form1MenuItemAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemUpData = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelSearch = New System.Windows.Forms.Panel()
        Me.LabelSelectCategory = New System.Windows.Forms.Label()
        Me.ComboBoxPartyFilter = New System.Windows.Forms.ComboBox()
        Me.ComboBoxGroupsFilter = New System.Windows.Forms.ComboBox()
        Me.CheckBoxSingerSpaceIsAlike = New System.Windows.Forms.CheckBox()
        Me.ButtonAlikeSongName = New System.Windows.Forms.Button()
        Me.ButtonRMemory = New System.Windows.Forms.Button()
        Me.ButtonMemory = New System.Windows.Forms.Button()
        Me.ComboBoxNdxFilter = New System.Windows.Forms.ComboBox()
        Me.ButtonFilterSub = New System.Windows.Forms.Button()
        Me.ButtonUnFilter = New System.Windows.Forms.Button()
        Me.ButtonFilter = New System.Windows.Forms.Button()
        Me.LabelFilter = New System.Windows.Forms.Label()
        Me.TextBoxFilter = New System.Windows.Forms.TextBox()
        Me.ListBoxFilter = New System.Windows.Forms.ListBox()
        Me.ComboBoxLangFilter = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelShowMediaPlay = New System.Windows.Forms.Panel()
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.Form1SongCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SongCountValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SongShowCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SongShowCountValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelTopIndex = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelTopIndexVal = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelSelIndex = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelSelIndexVal = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SelectSongCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SelectSongCountValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelFilePath = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelShowList = New System.Windows.Forms.Panel()
        Me.JkDataView1 = New JkDataView.JkDataView()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Panel2.SuspendLayout()
        Me.Form1PanelEdit.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelSongMode.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Form1Menu.SuspendLayout()
        Me.PanelSearch.SuspendLayout()
        Me.PanelShowMediaPlay.SuspendLayout()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip2.SuspendLayout()
        Me.PanelShowList.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Form1PanelEdit)
        Me.Panel2.Controls.Add(Me.Splitter1)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 352)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(976, 184)
        Me.Panel2.TabIndex = 1
        '
        'Form1PanelEdit
        '
        Me.Form1PanelEdit.Controls.Add(Me.CheckBoxProtect)
        Me.Form1PanelEdit.Controls.Add(Me.CheckBoxFavorites)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxSinger2Country)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxSinger1Country)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxParty)
        Me.Form1PanelEdit.Controls.Add(Me.LabelParty)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxGroups)
        Me.Form1PanelEdit.Controls.Add(Me.LabelGroups)
        Me.Form1PanelEdit.Controls.Add(Me.ButtonSongJoin)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxSinger2Gender)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxSinger1Gender)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSongNamePinYin)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger2ID)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger1ID)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger2PinYin)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger1PinYin)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger2Attr)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger2)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger1Attr)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSinger1)
        Me.Form1PanelEdit.Controls.Add(Me.Form1CheckBoxEraseSinger)
        Me.Form1PanelEdit.Controls.Add(Me.LabelSongNameLength)
        Me.Form1PanelEdit.Controls.Add(Me.Form1ButtonDelete)
        Me.Form1PanelEdit.Controls.Add(Me.FormButtonEditChange)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxNdx)
        Me.Form1PanelEdit.Controls.Add(Me.Form1LabelEditNdx)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxLang)
        Me.Form1PanelEdit.Controls.Add(Me.ComboBoxGender)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxNumber)
        Me.Form1PanelEdit.Controls.Add(Me.TextBoxSongName)
        Me.Form1PanelEdit.Controls.Add(Me.LabelEditSinger2)
        Me.Form1PanelEdit.Controls.Add(Me.LabelEditSinger1)
        Me.Form1PanelEdit.Controls.Add(Me.Form1LabelEditGender)
        Me.Form1PanelEdit.Controls.Add(Me.Form1LabelEditNumber)
        Me.Form1PanelEdit.Controls.Add(Me.Form1LabelEditLang)
        Me.Form1PanelEdit.Controls.Add(Me.Form1LabelEditSongName)
        Me.Form1PanelEdit.Controls.Add(Me.ButtonSortUdb)
        Me.Form1PanelEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Form1PanelEdit.Location = New System.Drawing.Point(0, 0)
        Me.Form1PanelEdit.Name = "Form1PanelEdit"
        Me.Form1PanelEdit.Size = New System.Drawing.Size(638, 184)
        Me.Form1PanelEdit.TabIndex = 16
        '
        'CheckBoxProtect
        '
        Me.CheckBoxProtect.AutoSize = True
        Me.CheckBoxProtect.Location = New System.Drawing.Point(507, 110)
        Me.CheckBoxProtect.Name = "CheckBoxProtect"
        Me.CheckBoxProtect.Size = New System.Drawing.Size(56, 16)
        Me.CheckBoxProtect.TabIndex = 50
        Me.CheckBoxProtect.Text = "Protect"
        Me.CheckBoxProtect.ThreeState = True
        Me.CheckBoxProtect.UseVisualStyleBackColor = True
        Me.CheckBoxProtect.Visible = False
        '
        'CheckBoxFavorites
        '
        Me.CheckBoxFavorites.AutoSize = True
        Me.CheckBoxFavorites.Location = New System.Drawing.Point(507, 90)
        Me.CheckBoxFavorites.Name = "CheckBoxFavorites"
        Me.CheckBoxFavorites.Size = New System.Drawing.Size(66, 16)
        Me.CheckBoxFavorites.TabIndex = 49
        Me.CheckBoxFavorites.Text = "Favorites"
        Me.CheckBoxFavorites.ThreeState = True
        Me.CheckBoxFavorites.UseVisualStyleBackColor = True
        '
        'ComboBoxSinger2Country
        '
        Me.ComboBoxSinger2Country.FormattingEnabled = True
        Me.ComboBoxSinger2Country.Location = New System.Drawing.Point(344, 156)
        Me.ComboBoxSinger2Country.Name = "ComboBoxSinger2Country"
        Me.ComboBoxSinger2Country.Size = New System.Drawing.Size(84, 20)
        Me.ComboBoxSinger2Country.TabIndex = 47
        '
        'ComboBoxSinger1Country
        '
        Me.ComboBoxSinger1Country.FormattingEnabled = True
        Me.ComboBoxSinger1Country.Location = New System.Drawing.Point(344, 128)
        Me.ComboBoxSinger1Country.Name = "ComboBoxSinger1Country"
        Me.ComboBoxSinger1Country.Size = New System.Drawing.Size(84, 20)
        Me.ComboBoxSinger1Country.TabIndex = 46
        '
        'ComboBoxParty
        '
        Me.ComboBoxParty.FormattingEnabled = True
        Me.ComboBoxParty.Location = New System.Drawing.Point(308, 97)
        Me.ComboBoxParty.MaxDropDownItems = 10
        Me.ComboBoxParty.Name = "ComboBoxParty"
        Me.ComboBoxParty.Size = New System.Drawing.Size(135, 20)
        Me.ComboBoxParty.TabIndex = 45
        '
        'LabelParty
        '
        Me.LabelParty.AutoSize = True
        Me.LabelParty.Location = New System.Drawing.Point(232, 102)
        Me.LabelParty.Name = "LabelParty"
        Me.LabelParty.Size = New System.Drawing.Size(59, 12)
        Me.LabelParty.TabIndex = 44
        Me.LabelParty.Text = "次 類 別："
        '
        'ComboBoxGroups
        '
        Me.ComboBoxGroups.FormattingEnabled = True
        Me.ComboBoxGroups.Location = New System.Drawing.Point(94, 97)
        Me.ComboBoxGroups.MaxDropDownItems = 10
        Me.ComboBoxGroups.Name = "ComboBoxGroups"
        Me.ComboBoxGroups.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxGroups.TabIndex = 43
        '
        'LabelGroups
        '
        Me.LabelGroups.AutoSize = True
        Me.LabelGroups.Location = New System.Drawing.Point(16, 102)
        Me.LabelGroups.Name = "LabelGroups"
        Me.LabelGroups.Size = New System.Drawing.Size(65, 12)
        Me.LabelGroups.TabIndex = 42
        Me.LabelGroups.Text = "類　　別："
        '
        'ButtonSongJoin
        '
        Me.ButtonSongJoin.Enabled = False
        Me.ButtonSongJoin.Location = New System.Drawing.Point(434, 4)
        Me.ButtonSongJoin.Name = "ButtonSongJoin"
        Me.ButtonSongJoin.Size = New System.Drawing.Size(144, 33)
        Me.ButtonSongJoin.TabIndex = 41
        Me.ButtonSongJoin.Text = "Join"
        Me.ButtonSongJoin.UseVisualStyleBackColor = True
        '
        'ComboBoxSinger2Gender
        '
        Me.ComboBoxSinger2Gender.FormattingEnabled = True
        Me.ComboBoxSinger2Gender.Location = New System.Drawing.Point(278, 155)
        Me.ComboBoxSinger2Gender.Name = "ComboBoxSinger2Gender"
        Me.ComboBoxSinger2Gender.Size = New System.Drawing.Size(63, 20)
        Me.ComboBoxSinger2Gender.TabIndex = 31
        '
        'ComboBoxSinger1Gender
        '
        Me.ComboBoxSinger1Gender.FormattingEnabled = True
        Me.ComboBoxSinger1Gender.Location = New System.Drawing.Point(278, 127)
        Me.ComboBoxSinger1Gender.Name = "ComboBoxSinger1Gender"
        Me.ComboBoxSinger1Gender.Size = New System.Drawing.Size(63, 20)
        Me.ComboBoxSinger1Gender.TabIndex = 30
        '
        'TextBoxSongNamePinYin
        '
        Me.TextBoxSongNamePinYin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSongNamePinYin.Location = New System.Drawing.Point(270, 72)
        Me.TextBoxSongNamePinYin.MaxLength = 6
        Me.TextBoxSongNamePinYin.Name = "TextBoxSongNamePinYin"
        Me.TextBoxSongNamePinYin.Size = New System.Drawing.Size(80, 22)
        Me.TextBoxSongNamePinYin.TabIndex = 29
        '
        'TextBoxSinger2ID
        '
        Me.TextBoxSinger2ID.Location = New System.Drawing.Point(448, 102)
        Me.TextBoxSinger2ID.Name = "TextBoxSinger2ID"
        Me.TextBoxSinger2ID.ReadOnly = True
        Me.TextBoxSinger2ID.Size = New System.Drawing.Size(37, 22)
        Me.TextBoxSinger2ID.TabIndex = 28
        Me.TextBoxSinger2ID.Visible = False
        '
        'TextBoxSinger1ID
        '
        Me.TextBoxSinger1ID.Location = New System.Drawing.Point(448, 75)
        Me.TextBoxSinger1ID.Name = "TextBoxSinger1ID"
        Me.TextBoxSinger1ID.ReadOnly = True
        Me.TextBoxSinger1ID.Size = New System.Drawing.Size(37, 22)
        Me.TextBoxSinger1ID.TabIndex = 27
        Me.TextBoxSinger1ID.Visible = False
        '
        'TextBoxSinger2PinYin
        '
        Me.TextBoxSinger2PinYin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger2PinYin.Location = New System.Drawing.Point(201, 154)
        Me.TextBoxSinger2PinYin.Name = "TextBoxSinger2PinYin"
        Me.TextBoxSinger2PinYin.Size = New System.Drawing.Size(75, 22)
        Me.TextBoxSinger2PinYin.TabIndex = 26
        '
        'TextBoxSinger1PinYin
        '
        Me.TextBoxSinger1PinYin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger1PinYin.Location = New System.Drawing.Point(201, 126)
        Me.TextBoxSinger1PinYin.Name = "TextBoxSinger1PinYin"
        Me.TextBoxSinger1PinYin.Size = New System.Drawing.Size(75, 22)
        Me.TextBoxSinger1PinYin.TabIndex = 25
        '
        'TextBoxSinger2Attr
        '
        Me.TextBoxSinger2Attr.Location = New System.Drawing.Point(491, 102)
        Me.TextBoxSinger2Attr.Name = "TextBoxSinger2Attr"
        Me.TextBoxSinger2Attr.ReadOnly = True
        Me.TextBoxSinger2Attr.Size = New System.Drawing.Size(25, 22)
        Me.TextBoxSinger2Attr.TabIndex = 24
        Me.TextBoxSinger2Attr.Visible = False
        '
        'TextBoxSinger2
        '
        Me.TextBoxSinger2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger2.Location = New System.Drawing.Point(94, 153)
        Me.TextBoxSinger2.Name = "TextBoxSinger2"
        Me.TextBoxSinger2.Size = New System.Drawing.Size(101, 22)
        Me.TextBoxSinger2.TabIndex = 23
        '
        'TextBoxSinger1Attr
        '
        Me.TextBoxSinger1Attr.Location = New System.Drawing.Point(491, 74)
        Me.TextBoxSinger1Attr.Name = "TextBoxSinger1Attr"
        Me.TextBoxSinger1Attr.ReadOnly = True
        Me.TextBoxSinger1Attr.Size = New System.Drawing.Size(25, 22)
        Me.TextBoxSinger1Attr.TabIndex = 21
        Me.TextBoxSinger1Attr.Visible = False
        '
        'TextBoxSinger1
        '
        Me.TextBoxSinger1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger1.Location = New System.Drawing.Point(94, 126)
        Me.TextBoxSinger1.Name = "TextBoxSinger1"
        Me.TextBoxSinger1.Size = New System.Drawing.Size(101, 22)
        Me.TextBoxSinger1.TabIndex = 10
        '
        'Form1CheckBoxEraseSinger
        '
        Me.Form1CheckBoxEraseSinger.AutoSize = True
        Me.Form1CheckBoxEraseSinger.Location = New System.Drawing.Point(434, 132)
        Me.Form1CheckBoxEraseSinger.Name = "Form1CheckBoxEraseSinger"
        Me.Form1CheckBoxEraseSinger.Size = New System.Drawing.Size(144, 16)
        Me.Form1CheckBoxEraseSinger.TabIndex = 20
        Me.Form1CheckBoxEraseSinger.Text = "歌手欄空白代表無歌手"
        Me.Form1CheckBoxEraseSinger.UseVisualStyleBackColor = True
        Me.Form1CheckBoxEraseSinger.Visible = False
        '
        'LabelSongNameLength
        '
        Me.LabelSongNameLength.AutoSize = True
        Me.LabelSongNameLength.Location = New System.Drawing.Point(347, 78)
        Me.LabelSongNameLength.Name = "LabelSongNameLength"
        Me.LabelSongNameLength.Size = New System.Drawing.Size(8, 12)
        Me.LabelSongNameLength.TabIndex = 19
        Me.LabelSongNameLength.Text = " "
        '
        'Form1ButtonDelete
        '
        Me.Form1ButtonDelete.Location = New System.Drawing.Point(259, 4)
        Me.Form1ButtonDelete.Name = "Form1ButtonDelete"
        Me.Form1ButtonDelete.Size = New System.Drawing.Size(144, 25)
        Me.Form1ButtonDelete.TabIndex = 16
        Me.Form1ButtonDelete.Text = "刪  除"
        Me.Form1ButtonDelete.UseVisualStyleBackColor = True
        '
        'FormButtonEditChange
        '
        Me.FormButtonEditChange.Location = New System.Drawing.Point(434, 151)
        Me.FormButtonEditChange.Name = "FormButtonEditChange"
        Me.FormButtonEditChange.Size = New System.Drawing.Size(89, 25)
        Me.FormButtonEditChange.TabIndex = 2
        Me.FormButtonEditChange.Text = "修改"
        Me.FormButtonEditChange.UseVisualStyleBackColor = True
        '
        'ComboBoxNdx
        '
        Me.ComboBoxNdx.FormattingEnabled = True
        Me.ComboBoxNdx.Location = New System.Drawing.Point(308, 50)
        Me.ComboBoxNdx.MaxDropDownItems = 10
        Me.ComboBoxNdx.Name = "ComboBoxNdx"
        Me.ComboBoxNdx.Size = New System.Drawing.Size(135, 20)
        Me.ComboBoxNdx.TabIndex = 14
        '
        'Form1LabelEditNdx
        '
        Me.Form1LabelEditNdx.AutoSize = True
        Me.Form1LabelEditNdx.Location = New System.Drawing.Point(232, 55)
        Me.Form1LabelEditNdx.Name = "Form1LabelEditNdx"
        Me.Form1LabelEditNdx.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditNdx.TabIndex = 13
        Me.Form1LabelEditNdx.Text = "字　　部："
        '
        'ComboBoxLang
        '
        Me.ComboBoxLang.FormattingEnabled = True
        Me.ComboBoxLang.Location = New System.Drawing.Point(94, 50)
        Me.ComboBoxLang.MaxDropDownItems = 10
        Me.ComboBoxLang.Name = "ComboBoxLang"
        Me.ComboBoxLang.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxLang.TabIndex = 12
        '
        'ComboBoxGender
        '
        Me.ComboBoxGender.FormattingEnabled = True
        Me.ComboBoxGender.Location = New System.Drawing.Point(94, 28)
        Me.ComboBoxGender.Name = "ComboBoxGender"
        Me.ComboBoxGender.Size = New System.Drawing.Size(93, 20)
        Me.ComboBoxGender.TabIndex = 11
        '
        'TextBoxNumber
        '
        Me.TextBoxNumber.Location = New System.Drawing.Point(94, 4)
        Me.TextBoxNumber.MaxLength = 6
        Me.TextBoxNumber.Name = "TextBoxNumber"
        Me.TextBoxNumber.Size = New System.Drawing.Size(73, 22)
        Me.TextBoxNumber.TabIndex = 8
        '
        'TextBoxSongName
        '
        Me.TextBoxSongName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSongName.Location = New System.Drawing.Point(94, 72)
        Me.TextBoxSongName.Name = "TextBoxSongName"
        Me.TextBoxSongName.Size = New System.Drawing.Size(170, 22)
        Me.TextBoxSongName.TabIndex = 9
        '
        'LabelEditSinger2
        '
        Me.LabelEditSinger2.AutoSize = True
        Me.LabelEditSinger2.Location = New System.Drawing.Point(16, 158)
        Me.LabelEditSinger2.Name = "LabelEditSinger2"
        Me.LabelEditSinger2.Size = New System.Drawing.Size(65, 12)
        Me.LabelEditSinger2.TabIndex = 22
        Me.LabelEditSinger2.Text = "歌　　手："
        '
        'LabelEditSinger1
        '
        Me.LabelEditSinger1.AutoSize = True
        Me.LabelEditSinger1.Location = New System.Drawing.Point(16, 130)
        Me.LabelEditSinger1.Name = "LabelEditSinger1"
        Me.LabelEditSinger1.Size = New System.Drawing.Size(65, 12)
        Me.LabelEditSinger1.TabIndex = 7
        Me.LabelEditSinger1.Text = "歌　　手："
        '
        'Form1LabelEditGender
        '
        Me.Form1LabelEditGender.AutoSize = True
        Me.Form1LabelEditGender.Location = New System.Drawing.Point(16, 32)
        Me.Form1LabelEditGender.Name = "Form1LabelEditGender"
        Me.Form1LabelEditGender.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditGender.TabIndex = 4
        Me.Form1LabelEditGender.Text = "調　　別："
        '
        'Form1LabelEditNumber
        '
        Me.Form1LabelEditNumber.AutoSize = True
        Me.Form1LabelEditNumber.Location = New System.Drawing.Point(16, 9)
        Me.Form1LabelEditNumber.Name = "Form1LabelEditNumber"
        Me.Form1LabelEditNumber.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditNumber.TabIndex = 3
        Me.Form1LabelEditNumber.Text = "點歌編號："
        '
        'Form1LabelEditLang
        '
        Me.Form1LabelEditLang.AutoSize = True
        Me.Form1LabelEditLang.Location = New System.Drawing.Point(16, 55)
        Me.Form1LabelEditLang.Name = "Form1LabelEditLang"
        Me.Form1LabelEditLang.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditLang.TabIndex = 5
        Me.Form1LabelEditLang.Text = "語　　別："
        '
        'Form1LabelEditSongName
        '
        Me.Form1LabelEditSongName.AutoSize = True
        Me.Form1LabelEditSongName.Location = New System.Drawing.Point(16, 78)
        Me.Form1LabelEditSongName.Name = "Form1LabelEditSongName"
        Me.Form1LabelEditSongName.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditSongName.TabIndex = 6
        Me.Form1LabelEditSongName.Text = "歌　　名："
        '
        'ButtonSortUdb
        '
        Me.ButtonSortUdb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSortUdb.Location = New System.Drawing.Point(542, 151)
        Me.ButtonSortUdb.Name = "ButtonSortUdb"
        Me.ButtonSortUdb.Size = New System.Drawing.Size(92, 25)
        Me.ButtonSortUdb.TabIndex = 48
        Me.ButtonSortUdb.Text = "排序"
        Me.ButtonSortUdb.UseVisualStyleBackColor = True
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(638, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 184)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.PanelSongMode)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(642, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(334, 184)
        Me.Panel3.TabIndex = 0
        '
        'PanelSongMode
        '
        Me.PanelSongMode.Controls.Add(Me.Panel4)
        Me.PanelSongMode.Controls.Add(Me.Form1ListBoxHd)
        Me.PanelSongMode.Controls.Add(Me.Panel5)
        Me.PanelSongMode.Location = New System.Drawing.Point(23, 26)
        Me.PanelSongMode.Name = "PanelSongMode"
        Me.PanelSongMode.Size = New System.Drawing.Size(146, 136)
        Me.PanelSongMode.TabIndex = 3
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.CheckBoxIsHdHaveNetwork)
        Me.Panel4.Controls.Add(Me.Form1ButtonHdReNew)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 107)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(146, 29)
        Me.Panel4.TabIndex = 4
        '
        'CheckBoxIsHdHaveNetwork
        '
        Me.CheckBoxIsHdHaveNetwork.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CheckBoxIsHdHaveNetwork.AutoSize = True
        Me.CheckBoxIsHdHaveNetwork.Location = New System.Drawing.Point(80, 8)
        Me.CheckBoxIsHdHaveNetwork.Name = "CheckBoxIsHdHaveNetwork"
        Me.CheckBoxIsHdHaveNetwork.Size = New System.Drawing.Size(96, 16)
        Me.CheckBoxIsHdHaveNetwork.TabIndex = 1
        Me.CheckBoxIsHdHaveNetwork.Text = "包含網路磁碟"
        Me.CheckBoxIsHdHaveNetwork.UseVisualStyleBackColor = True
        '
        'Form1ButtonHdReNew
        '
        Me.Form1ButtonHdReNew.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Form1ButtonHdReNew.Location = New System.Drawing.Point(-52, 1)
        Me.Form1ButtonHdReNew.Name = "Form1ButtonHdReNew"
        Me.Form1ButtonHdReNew.Size = New System.Drawing.Size(123, 27)
        Me.Form1ButtonHdReNew.TabIndex = 0
        Me.Form1ButtonHdReNew.Text = "更新"
        Me.ToolTip1.SetToolTip(Me.Form1ButtonHdReNew, "renew")
        Me.Form1ButtonHdReNew.UseVisualStyleBackColor = True
        '
        'Form1ListBoxHd
        '
        Me.Form1ListBoxHd.Font = New System.Drawing.Font("細明體", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.Form1ListBoxHd.FormattingEnabled = True
        Me.Form1ListBoxHd.ItemHeight = 12
        Me.Form1ListBoxHd.Location = New System.Drawing.Point(8, 25)
        Me.Form1ListBoxHd.Name = "Form1ListBoxHd"
        Me.Form1ListBoxHd.Size = New System.Drawing.Size(113, 76)
        Me.Form1ListBoxHd.TabIndex = 1
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Form1LabelHdVolumeLabel)
        Me.Panel5.Controls.Add(Me.Form1LabelHdTotalFreeSpace)
        Me.Panel5.Controls.Add(Me.Form1LabelHdTotalSize)
        Me.Panel5.Controls.Add(Me.Form1LabelHdName)
        Me.Panel5.Controls.Add(Me.Form1LabelHdType)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(146, 21)
        Me.Panel5.TabIndex = 3
        '
        'Form1LabelHdVolumeLabel
        '
        Me.Form1LabelHdVolumeLabel.AutoSize = True
        Me.Form1LabelHdVolumeLabel.Location = New System.Drawing.Point(221, 5)
        Me.Form1LabelHdVolumeLabel.Name = "Form1LabelHdVolumeLabel"
        Me.Form1LabelHdVolumeLabel.Size = New System.Drawing.Size(53, 12)
        Me.Form1LabelHdVolumeLabel.TabIndex = 4
        Me.Form1LabelHdVolumeLabel.Text = "磁碟標籤"
        '
        'Form1LabelHdTotalFreeSpace
        '
        Me.Form1LabelHdTotalFreeSpace.AutoSize = True
        Me.Form1LabelHdTotalFreeSpace.Location = New System.Drawing.Point(164, 5)
        Me.Form1LabelHdTotalFreeSpace.Name = "Form1LabelHdTotalFreeSpace"
        Me.Form1LabelHdTotalFreeSpace.Size = New System.Drawing.Size(53, 12)
        Me.Form1LabelHdTotalFreeSpace.TabIndex = 3
        Me.Form1LabelHdTotalFreeSpace.Text = "剩餘容量"
        '
        'Form1LabelHdTotalSize
        '
        Me.Form1LabelHdTotalSize.AutoSize = True
        Me.Form1LabelHdTotalSize.Location = New System.Drawing.Point(115, 5)
        Me.Form1LabelHdTotalSize.Name = "Form1LabelHdTotalSize"
        Me.Form1LabelHdTotalSize.Size = New System.Drawing.Size(41, 12)
        Me.Form1LabelHdTotalSize.TabIndex = 2
        Me.Form1LabelHdTotalSize.Text = "總容量"
        '
        'Form1LabelHdName
        '
        Me.Form1LabelHdName.AutoSize = True
        Me.Form1LabelHdName.Location = New System.Drawing.Point(73, 5)
        Me.Form1LabelHdName.Name = "Form1LabelHdName"
        Me.Form1LabelHdName.Size = New System.Drawing.Size(29, 12)
        Me.Form1LabelHdName.TabIndex = 1
        Me.Form1LabelHdName.Text = "代號"
        '
        'Form1LabelHdType
        '
        Me.Form1LabelHdType.AutoSize = True
        Me.Form1LabelHdType.Location = New System.Drawing.Point(6, 5)
        Me.Form1LabelHdType.Name = "Form1LabelHdType"
        Me.Form1LabelHdType.Size = New System.Drawing.Size(53, 12)
        Me.Form1LabelHdType.TabIndex = 0
        Me.Form1LabelHdType.Text = "磁碟類型"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActInfo, Me.ProgressBarAct})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 536)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(976, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ActInfo
        '
        Me.ActInfo.Name = "ActInfo"
        Me.ActInfo.Size = New System.Drawing.Size(11, 17)
        Me.ActInfo.Text = "  "
        '
        'ProgressBarAct
        '
        Me.ProgressBarAct.Name = "ProgressBarAct"
        Me.ProgressBarAct.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBarAct.Visible = False
        '
        'Form1Menu
        '
        Me.Form1Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1MenuTransform, Me.ToolStripMenuItemLoad, Me.Form1MenuEdit, Me.Form1MenuFind, Me.Form1MenuItemFunction, Me.Form1ToolStripMenuItemView, Me.Form1MenuSetup, Me.Form1MenuItemHelp})
        Me.Form1Menu.Location = New System.Drawing.Point(0, 0)
        Me.Form1Menu.Name = "Form1Menu"
        Me.Form1Menu.Size = New System.Drawing.Size(976, 24)
        Me.Form1Menu.TabIndex = 4
        Me.Form1Menu.Text = "MenuStrip1"
        '
        'Form1MenuTransform
        '
        Me.Form1MenuTransform.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1MenuTransform4Menu, Me.Form1MenuTransform8Menu})
        Me.Form1MenuTransform.Name = "Form1MenuTransform"
        Me.Form1MenuTransform.Size = New System.Drawing.Size(29, 20)
        Me.Form1MenuTransform.Text = "轉"
        '
        'Form1MenuTransform4Menu
        '
        Me.Form1MenuTransform4Menu.Enabled = False
        Me.Form1MenuTransform4Menu.Name = "Form1MenuTransform4Menu"
        Me.Form1MenuTransform4Menu.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuTransform4Menu.Text = "To 4 Menu"
        Me.Form1MenuTransform4Menu.Visible = False
        '
        'Form1MenuTransform8Menu
        '
        Me.Form1MenuTransform8Menu.Enabled = False
        Me.Form1MenuTransform8Menu.Name = "Form1MenuTransform8Menu"
        Me.Form1MenuTransform8Menu.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuTransform8Menu.Text = "To 8 Menu"
        '
        'ToolStripMenuItemLoad
        '
        Me.ToolStripMenuItemLoad.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAddDate, Me.ToolStripMenuItemTop})
        Me.ToolStripMenuItemLoad.Name = "ToolStripMenuItemLoad"
        Me.ToolStripMenuItemLoad.Size = New System.Drawing.Size(29, 20)
        Me.ToolStripMenuItemLoad.Text = "載"
        Me.ToolStripMenuItemLoad.Visible = False
        '
        'ToolStripMenuItemAddDate
        '
        Me.ToolStripMenuItemAddDate.Name = "ToolStripMenuItemAddDate"
        Me.ToolStripMenuItemAddDate.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemAddDate.Text = "新增日"
        '
        'ToolStripMenuItemTop
        '
        Me.ToolStripMenuItemTop.Name = "ToolStripMenuItemTop"
        Me.ToolStripMenuItemTop.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemTop.Text = "排行"
        '
        'Form1MenuEdit
        '
        Me.Form1MenuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1MenuEditSelectAll, Me.Form1MenuEditXorSelectAll, Me.Form1MenuEditNoSelect, Me.ToolStripSeparator5, Me.MenuItemOutPutTxt})
        Me.Form1MenuEdit.Name = "Form1MenuEdit"
        Me.Form1MenuEdit.Size = New System.Drawing.Size(41, 20)
        Me.Form1MenuEdit.Text = "編輯"
        '
        'Form1MenuEditSelectAll
        '
        Me.Form1MenuEditSelectAll.Name = "Form1MenuEditSelectAll"
        Me.Form1MenuEditSelectAll.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuEditSelectAll.Text = "全選"
        '
        'Form1MenuEditXorSelectAll
        '
        Me.Form1MenuEditXorSelectAll.Name = "Form1MenuEditXorSelectAll"
        Me.Form1MenuEditXorSelectAll.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuEditXorSelectAll.Text = "反向全選"
        '
        'Form1MenuEditNoSelect
        '
        Me.Form1MenuEditNoSelect.Name = "Form1MenuEditNoSelect"
        Me.Form1MenuEditNoSelect.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuEditNoSelect.Text = "取消選擇"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(149, 6)
        '
        'MenuItemOutPutTxt
        '
        Me.MenuItemOutPutTxt.Name = "MenuItemOutPutTxt"
        Me.MenuItemOutPutTxt.Size = New System.Drawing.Size(152, 22)
        Me.MenuItemOutPutTxt.Text = "輸出txt檔"
        '
        'Form1MenuFind
        '
        Me.Form1MenuFind.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1MenuFindText, Me.Form1MenuFindNext, Me.Form1MenuFindDontHaveChar})
        Me.Form1MenuFind.Name = "Form1MenuFind"
        Me.Form1MenuFind.Size = New System.Drawing.Size(41, 20)
        Me.Form1MenuFind.Text = "尋找"
        Me.Form1MenuFind.Visible = False
        '
        'Form1MenuFindText
        '
        Me.Form1MenuFindText.Name = "Form1MenuFindText"
        Me.Form1MenuFindText.ShortcutKeyDisplayString = "Ctrl+F"
        Me.Form1MenuFindText.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.Form1MenuFindText.Size = New System.Drawing.Size(225, 22)
        Me.Form1MenuFindText.Text = "歌名與歌手中尋找字串"
        '
        'Form1MenuFindNext
        '
        Me.Form1MenuFindNext.Name = "Form1MenuFindNext"
        Me.Form1MenuFindNext.ShortcutKeyDisplayString = "F3"
        Me.Form1MenuFindNext.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.Form1MenuFindNext.Size = New System.Drawing.Size(225, 22)
        Me.Form1MenuFindNext.Text = "找下一個"
        '
        'Form1MenuFindDontHaveChar
        '
        Me.Form1MenuFindDontHaveChar.Name = "Form1MenuFindDontHaveChar"
        Me.Form1MenuFindDontHaveChar.Size = New System.Drawing.Size(225, 22)
        Me.Form1MenuFindDontHaveChar.Text = "無法顯示之字元"
        Me.Form1MenuFindDontHaveChar.Visible = False
        '
        'Form1MenuItemFunction
        '
        Me.Form1MenuItemFunction.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1ToolStripMenuItemAddSong, Me.ToolStripMenuItemMakeAppendData, Me.ToolStripSeparator2, Me.Form1ToolStripMenuItemScanFile, Me.ToolStripSeparator1, Me.Fomr1MenuItemSortUdb, Me.ToolStripSeparator3, Me.MenuItemPrintSongPaper})
        Me.Form1MenuItemFunction.Name = "Form1MenuItemFunction"
        Me.Form1MenuItemFunction.Size = New System.Drawing.Size(41, 20)
        Me.Form1MenuItemFunction.Text = "功能"
        '
        'Form1ToolStripMenuItemAddSong
        '
        Me.Form1ToolStripMenuItemAddSong.Name = "Form1ToolStripMenuItemAddSong"
        Me.Form1ToolStripMenuItemAddSong.Size = New System.Drawing.Size(152, 22)
        Me.Form1ToolStripMenuItemAddSong.Text = "新增歌曲"
        '
        'ToolStripMenuItemMakeAppendData
        '
        Me.ToolStripMenuItemMakeAppendData.Name = "ToolStripMenuItemMakeAppendData"
        Me.ToolStripMenuItemMakeAppendData.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemMakeAppendData.Text = "製作灌歌資料"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(149, 6)
        '
        'Form1ToolStripMenuItemScanFile
        '
        Me.Form1ToolStripMenuItemScanFile.Name = "Form1ToolStripMenuItemScanFile"
        Me.Form1ToolStripMenuItemScanFile.Size = New System.Drawing.Size(152, 22)
        Me.Form1ToolStripMenuItemScanFile.Text = "偵測檔案"
        Me.Form1ToolStripMenuItemScanFile.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'Fomr1MenuItemSortUdb
        '
        Me.Fomr1MenuItemSortUdb.Name = "Fomr1MenuItemSortUdb"
        Me.Fomr1MenuItemSortUdb.Size = New System.Drawing.Size(152, 22)
        Me.Fomr1MenuItemSortUdb.Text = "排序資"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(149, 6)
        '
        'MenuItemPrintSongPaper
        '
        Me.MenuItemPrintSongPaper.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemPrintSongPaperLang, Me.MenuItemPrintSongPaperLangCN, Me.MenuItemPrintSongPaperGroup, Me.MenuItemPrintSongPaperGroupCN})
        Me.MenuItemPrintSongPaper.Name = "MenuItemPrintSongPaper"
        Me.MenuItemPrintSongPaper.Size = New System.Drawing.Size(152, 22)
        Me.MenuItemPrintSongPaper.Text = "印"
        '
        'MenuItemPrintSongPaperLang
        '
        Me.MenuItemPrintSongPaperLang.Name = "MenuItemPrintSongPaperLang"
        Me.MenuItemPrintSongPaperLang.Size = New System.Drawing.Size(152, 22)
        Me.MenuItemPrintSongPaperLang.Text = "印語"
        '
        'MenuItemPrintSongPaperLangCN
        '
        Me.MenuItemPrintSongPaperLangCN.Name = "MenuItemPrintSongPaperLangCN"
        Me.MenuItemPrintSongPaperLangCN.Size = New System.Drawing.Size(152, 22)
        Me.MenuItemPrintSongPaperLangCN.Text = "印語(簡)"
        '
        'MenuItemPrintSongPaperGroup
        '
        Me.MenuItemPrintSongPaperGroup.Name = "MenuItemPrintSongPaperGroup"
        Me.MenuItemPrintSongPaperGroup.Size = New System.Drawing.Size(152, 22)
        Me.MenuItemPrintSongPaperGroup.Text = "印類"
        '
        'MenuItemPrintSongPaperGroupCN
        '
        Me.MenuItemPrintSongPaperGroupCN.Name = "MenuItemPrintSongPaperGroupCN"
        Me.MenuItemPrintSongPaperGroupCN.Size = New System.Drawing.Size(152, 22)
        Me.MenuItemPrintSongPaperGroupCN.Text = "印類(簡)"
        '
        'Form1ToolStripMenuItemView
        '
        Me.Form1ToolStripMenuItemView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1ToolStripMenuItemViewSearch, Me.Form1ToolStripMenuItemViewLangNdx})
        Me.Form1ToolStripMenuItemView.Name = "Form1ToolStripMenuItemView"
        Me.Form1ToolStripMenuItemView.Size = New System.Drawing.Size(41, 20)
        Me.Form1ToolStripMenuItemView.Text = "檢視"
        Me.Form1ToolStripMenuItemView.Visible = False
        '
        'Form1ToolStripMenuItemViewSearch
        '
        Me.Form1ToolStripMenuItemViewSearch.Checked = True
        Me.Form1ToolStripMenuItemViewSearch.CheckOnClick = True
        Me.Form1ToolStripMenuItemViewSearch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Form1ToolStripMenuItemViewSearch.Name = "Form1ToolStripMenuItemViewSearch"
        Me.Form1ToolStripMenuItemViewSearch.Size = New System.Drawing.Size(152, 22)
        Me.Form1ToolStripMenuItemViewSearch.Text = "篩選工具列"
        '
        'Form1ToolStripMenuItemViewLangNdx
        '
        Me.Form1ToolStripMenuItemViewLangNdx.Checked = True
        Me.Form1ToolStripMenuItemViewLangNdx.CheckOnClick = True
        Me.Form1ToolStripMenuItemViewLangNdx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Form1ToolStripMenuItemViewLangNdx.Name = "Form1ToolStripMenuItemViewLangNdx"
        Me.Form1ToolStripMenuItemViewLangNdx.Size = New System.Drawing.Size(152, 22)
        Me.Form1ToolStripMenuItemViewLangNdx.Text = "類別字部窗格"
        '
        'Form1MenuSetup
        '
        Me.Form1MenuSetup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1MenuSetupLang, Me.Form1MenuSetupSortMode, Me.ToolStripSeparator4, Me.ToolStripMenuItemDefPinyin})
        Me.Form1MenuSetup.Name = "Form1MenuSetup"
        Me.Form1MenuSetup.Size = New System.Drawing.Size(78, 20)
        Me.Form1MenuSetup.Text = "設定 (Setup)"
        '
        'Form1MenuSetupLang
        '
        Me.Form1MenuSetupLang.Name = "Form1MenuSetupLang"
        Me.Form1MenuSetupLang.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuSetupLang.Text = "語系 (Language)"
        '
        'Form1MenuSetupSortMode
        '
        Me.Form1MenuSetupSortMode.Name = "Form1MenuSetupSortMode"
        Me.Form1MenuSetupSortMode.Size = New System.Drawing.Size(152, 22)
        Me.Form1MenuSetupSortMode.Text = "排序方式"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItemDefPinyin
        '
        Me.ToolStripMenuItemDefPinyin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemDefPinyinTw, Me.ToolStripMenuItemDefPinyinCn})
        Me.ToolStripMenuItemDefPinyin.Name = "ToolStripMenuItemDefPinyin"
        Me.ToolStripMenuItemDefPinyin.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemDefPinyin.Text = "拼音"
        '
        'ToolStripMenuItemDefPinyinTw
        '
        Me.ToolStripMenuItemDefPinyinTw.Checked = True
        Me.ToolStripMenuItemDefPinyinTw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItemDefPinyinTw.Name = "ToolStripMenuItemDefPinyinTw"
        Me.ToolStripMenuItemDefPinyinTw.Size = New System.Drawing.Size(94, 22)
        Me.ToolStripMenuItemDefPinyinTw.Text = "注音"
        '
        'ToolStripMenuItemDefPinyinCn
        '
        Me.ToolStripMenuItemDefPinyinCn.Name = "ToolStripMenuItemDefPinyinCn"
        Me.ToolStripMenuItemDefPinyinCn.Size = New System.Drawing.Size(94, 22)
        Me.ToolStripMenuItemDefPinyinCn.Text = "拼音"
        '
        'Form1MenuItemHelp
        '
        Me.Form1MenuItemHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1MenuItemAbout, Me.MenuItemUpData})
        Me.Form1MenuItemHelp.Name = "Form1MenuItemHelp"
        Me.Form1MenuItemHelp.Size = New System.Drawing.Size(41, 20)
        Me.Form1MenuItemHelp.Text = "說明"
        '
        'Form1MenuItemAbout
        '
        Me.Form1MenuItemAbout.Name = "Form1MenuItemAbout"
        Me.Form1MenuItemAbout.Size = New System.Drawing.Size(118, 22)
        Me.Form1MenuItemAbout.Text = "關於..."
        '
        'MenuItemUpData
        '
        Me.MenuItemUpData.Name = "MenuItemUpData"
        Me.MenuItemUpData.Size = New System.Drawing.Size(118, 22)
        Me.MenuItemUpData.Text = "程式更新"
        '
        'PanelSearch
        '
        Me.PanelSearch.Controls.Add(Me.LabelSelectCategory)
        Me.PanelSearch.Controls.Add(Me.ComboBoxPartyFilter)
        Me.PanelSearch.Controls.Add(Me.ComboBoxGroupsFilter)
        Me.PanelSearch.Controls.Add(Me.CheckBoxSingerSpaceIsAlike)
        Me.PanelSearch.Controls.Add(Me.ButtonAlikeSongName)
        Me.PanelSearch.Controls.Add(Me.ButtonRMemory)
        Me.PanelSearch.Controls.Add(Me.ButtonMemory)
        Me.PanelSearch.Controls.Add(Me.ComboBoxNdxFilter)
        Me.PanelSearch.Controls.Add(Me.ButtonFilterSub)
        Me.PanelSearch.Controls.Add(Me.ButtonUnFilter)
        Me.PanelSearch.Controls.Add(Me.ButtonFilter)
        Me.PanelSearch.Controls.Add(Me.LabelFilter)
        Me.PanelSearch.Controls.Add(Me.TextBoxFilter)
        Me.PanelSearch.Controls.Add(Me.ListBoxFilter)
        Me.PanelSearch.Controls.Add(Me.ComboBoxLangFilter)
        Me.PanelSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSearch.Location = New System.Drawing.Point(0, 24)
        Me.PanelSearch.Name = "PanelSearch"
        Me.PanelSearch.Size = New System.Drawing.Size(976, 113)
        Me.PanelSearch.TabIndex = 5
        '
        'LabelSelectCategory
        '
        Me.LabelSelectCategory.AutoSize = True
        Me.LabelSelectCategory.Location = New System.Drawing.Point(18, 10)
        Me.LabelSelectCategory.Name = "LabelSelectCategory"
        Me.LabelSelectCategory.Size = New System.Drawing.Size(14, 12)
        Me.LabelSelectCategory.TabIndex = 47
        Me.LabelSelectCategory.Text = "   "
        '
        'ComboBoxPartyFilter
        '
        Me.ComboBoxPartyFilter.FormattingEnabled = True
        Me.ComboBoxPartyFilter.Location = New System.Drawing.Point(329, 25)
        Me.ComboBoxPartyFilter.Name = "ComboBoxPartyFilter"
        Me.ComboBoxPartyFilter.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxPartyFilter.TabIndex = 46
        Me.ComboBoxPartyFilter.Visible = False
        '
        'ComboBoxGroupsFilter
        '
        Me.ComboBoxGroupsFilter.FormattingEnabled = True
        Me.ComboBoxGroupsFilter.Location = New System.Drawing.Point(220, 25)
        Me.ComboBoxGroupsFilter.Name = "ComboBoxGroupsFilter"
        Me.ComboBoxGroupsFilter.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxGroupsFilter.TabIndex = 45
        Me.ComboBoxGroupsFilter.Visible = False
        '
        'CheckBoxSingerSpaceIsAlike
        '
        Me.CheckBoxSingerSpaceIsAlike.AutoSize = True
        Me.CheckBoxSingerSpaceIsAlike.Checked = True
        Me.CheckBoxSingerSpaceIsAlike.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSingerSpaceIsAlike.Location = New System.Drawing.Point(644, 28)
        Me.CheckBoxSingerSpaceIsAlike.Name = "CheckBoxSingerSpaceIsAlike"
        Me.CheckBoxSingerSpaceIsAlike.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxSingerSpaceIsAlike.TabIndex = 44
        Me.CheckBoxSingerSpaceIsAlike.Text = "歌手空白"
        Me.CheckBoxSingerSpaceIsAlike.UseVisualStyleBackColor = True
        '
        'ButtonAlikeSongName
        '
        Me.ButtonAlikeSongName.Location = New System.Drawing.Point(642, 45)
        Me.ButtonAlikeSongName.Name = "ButtonAlikeSongName"
        Me.ButtonAlikeSongName.Size = New System.Drawing.Size(161, 31)
        Me.ButtonAlikeSongName.TabIndex = 43
        Me.ButtonAlikeSongName.Text = "同歌名"
        Me.ButtonAlikeSongName.UseVisualStyleBackColor = True
        '
        'ButtonRMemory
        '
        Me.ButtonRMemory.Location = New System.Drawing.Point(461, 59)
        Me.ButtonRMemory.Name = "ButtonRMemory"
        Me.ButtonRMemory.Size = New System.Drawing.Size(28, 28)
        Me.ButtonRMemory.TabIndex = 11
        Me.ButtonRMemory.Text = "R"
        Me.ButtonRMemory.UseVisualStyleBackColor = True
        '
        'ButtonMemory
        '
        Me.ButtonMemory.Location = New System.Drawing.Point(432, 59)
        Me.ButtonMemory.Name = "ButtonMemory"
        Me.ButtonMemory.Size = New System.Drawing.Size(28, 28)
        Me.ButtonMemory.TabIndex = 10
        Me.ButtonMemory.Text = "M"
        Me.ButtonMemory.UseVisualStyleBackColor = True
        '
        'ComboBoxNdxFilter
        '
        Me.ComboBoxNdxFilter.FormattingEnabled = True
        Me.ComboBoxNdxFilter.Location = New System.Drawing.Point(438, 25)
        Me.ComboBoxNdxFilter.Name = "ComboBoxNdxFilter"
        Me.ComboBoxNdxFilter.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxNdxFilter.TabIndex = 7
        Me.ComboBoxNdxFilter.Visible = False
        '
        'ButtonFilterSub
        '
        Me.ButtonFilterSub.Location = New System.Drawing.Point(268, 76)
        Me.ButtonFilterSub.Name = "ButtonFilterSub"
        Me.ButtonFilterSub.Size = New System.Drawing.Size(144, 28)
        Me.ButtonFilterSub.TabIndex = 6
        Me.ButtonFilterSub.Text = "FilterSub"
        Me.ButtonFilterSub.UseVisualStyleBackColor = True
        '
        'ButtonUnFilter
        '
        Me.ButtonUnFilter.Location = New System.Drawing.Point(506, 45)
        Me.ButtonUnFilter.Name = "ButtonUnFilter"
        Me.ButtonUnFilter.Size = New System.Drawing.Size(101, 59)
        Me.ButtonUnFilter.TabIndex = 5
        Me.ButtonUnFilter.Text = "UnFilter"
        Me.ButtonUnFilter.UseVisualStyleBackColor = True
        '
        'ButtonFilter
        '
        Me.ButtonFilter.Location = New System.Drawing.Point(268, 45)
        Me.ButtonFilter.Name = "ButtonFilter"
        Me.ButtonFilter.Size = New System.Drawing.Size(144, 28)
        Me.ButtonFilter.TabIndex = 4
        Me.ButtonFilter.Text = "Filter"
        Me.ButtonFilter.UseVisualStyleBackColor = True
        '
        'LabelFilter
        '
        Me.LabelFilter.AutoSize = True
        Me.LabelFilter.Location = New System.Drawing.Point(140, 30)
        Me.LabelFilter.Name = "LabelFilter"
        Me.LabelFilter.Size = New System.Drawing.Size(55, 12)
        Me.LabelFilter.TabIndex = 3
        Me.LabelFilter.Text = "LabelFilter"
        '
        'TextBoxFilter
        '
        Me.TextBoxFilter.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxFilter.Location = New System.Drawing.Point(142, 70)
        Me.TextBoxFilter.Name = "TextBoxFilter"
        Me.TextBoxFilter.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxFilter.TabIndex = 2
        '
        'ListBoxFilter
        '
        Me.ListBoxFilter.FormattingEnabled = True
        Me.ListBoxFilter.ItemHeight = 12
        Me.ListBoxFilter.Location = New System.Drawing.Point(16, 28)
        Me.ListBoxFilter.Name = "ListBoxFilter"
        Me.ListBoxFilter.Size = New System.Drawing.Size(118, 76)
        Me.ListBoxFilter.TabIndex = 1
        '
        'ComboBoxLangFilter
        '
        Me.ComboBoxLangFilter.FormattingEnabled = True
        Me.ComboBoxLangFilter.Location = New System.Drawing.Point(140, 48)
        Me.ComboBoxLangFilter.Name = "ComboBoxLangFilter"
        Me.ComboBoxLangFilter.Size = New System.Drawing.Size(122, 20)
        Me.ComboBoxLangFilter.TabIndex = 0
        Me.ComboBoxLangFilter.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 0
        '
        'PanelShowMediaPlay
        '
        Me.PanelShowMediaPlay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelShowMediaPlay.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.PanelShowMediaPlay.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelShowMediaPlay.Location = New System.Drawing.Point(715, 137)
        Me.PanelShowMediaPlay.Name = "PanelShowMediaPlay"
        Me.PanelShowMediaPlay.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.PanelShowMediaPlay.Size = New System.Drawing.Size(261, 189)
        Me.PanelShowMediaPlay.TabIndex = 6
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(42, 13)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(155, 151)
        Me.AxWindowsMediaPlayer1.TabIndex = 1
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 348)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(976, 4)
        Me.Splitter2.TabIndex = 7
        Me.Splitter2.TabStop = False
        '
        'Form1SongCount
        '
        Me.Form1SongCount.Name = "Form1SongCount"
        Me.Form1SongCount.Size = New System.Drawing.Size(65, 17)
        Me.Form1SongCount.Text = "總歌曲數："
        '
        'Form1SongCountValue
        '
        Me.Form1SongCountValue.Name = "Form1SongCountValue"
        Me.Form1SongCountValue.Size = New System.Drawing.Size(11, 17)
        Me.Form1SongCountValue.Text = "0"
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1SongCount, Me.Form1SongCountValue, Me.ToolStripStatusLabel2, Me.Form1SongShowCount, Me.Form1SongShowCountValue, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabelTopIndex, Me.ToolStripStatusLabelTopIndexVal, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabelSelIndex, Me.ToolStripStatusLabelSelIndexVal, Me.ToolStripStatusLabel5, Me.Form1SelectSongCount, Me.Form1SelectSongCountValue, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabelFilePath})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 326)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(976, 22)
        Me.StatusStrip2.TabIndex = 9
        Me.StatusStrip2.Text = "StatusStrip2"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel2.Text = "  "
        '
        'Form1SongShowCount
        '
        Me.Form1SongShowCount.Name = "Form1SongShowCount"
        Me.Form1SongShowCount.Size = New System.Drawing.Size(101, 17)
        Me.Form1SongShowCount.Text = "目前顯示歌曲數："
        '
        'Form1SongShowCountValue
        '
        Me.Form1SongShowCountValue.Name = "Form1SongShowCountValue"
        Me.Form1SongShowCountValue.Size = New System.Drawing.Size(11, 17)
        Me.Form1SongShowCountValue.Text = "0"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel3.Text = "  "
        '
        'ToolStripStatusLabelTopIndex
        '
        Me.ToolStripStatusLabelTopIndex.Name = "ToolStripStatusLabelTopIndex"
        Me.ToolStripStatusLabelTopIndex.Size = New System.Drawing.Size(54, 17)
        Me.ToolStripStatusLabelTopIndex.Text = "TopIndex:"
        '
        'ToolStripStatusLabelTopIndexVal
        '
        Me.ToolStripStatusLabelTopIndexVal.Name = "ToolStripStatusLabelTopIndexVal"
        Me.ToolStripStatusLabelTopIndexVal.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabelTopIndexVal.Text = "0"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel4.Text = "  "
        '
        'ToolStripStatusLabelSelIndex
        '
        Me.ToolStripStatusLabelSelIndex.Name = "ToolStripStatusLabelSelIndex"
        Me.ToolStripStatusLabelSelIndex.Size = New System.Drawing.Size(49, 17)
        Me.ToolStripStatusLabelSelIndex.Text = "SelIndex:"
        '
        'ToolStripStatusLabelSelIndexVal
        '
        Me.ToolStripStatusLabelSelIndexVal.Name = "ToolStripStatusLabelSelIndexVal"
        Me.ToolStripStatusLabelSelIndexVal.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabelSelIndexVal.Text = "0"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel5.Text = "  "
        '
        'Form1SelectSongCount
        '
        Me.Form1SelectSongCount.Name = "Form1SelectSongCount"
        Me.Form1SelectSongCount.Size = New System.Drawing.Size(101, 17)
        Me.Form1SelectSongCount.Text = "所選擇的歌曲數："
        '
        'Form1SelectSongCountValue
        '
        Me.Form1SelectSongCountValue.Name = "Form1SelectSongCountValue"
        Me.Form1SelectSongCountValue.Size = New System.Drawing.Size(11, 17)
        Me.Form1SelectSongCountValue.Text = "0"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel1.Text = "  "
        '
        'ToolStripStatusLabelFilePath
        '
        Me.ToolStripStatusLabelFilePath.IsLink = True
        Me.ToolStripStatusLabelFilePath.Name = "ToolStripStatusLabelFilePath"
        Me.ToolStripStatusLabelFilePath.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabelFilePath.Text = "  "
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter3.Location = New System.Drawing.Point(711, 137)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(4, 189)
        Me.Splitter3.TabIndex = 10
        Me.Splitter3.TabStop = False
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.Personal
        '
        'PanelShowList
        '
        Me.PanelShowList.Controls.Add(Me.JkDataView1)
        Me.PanelShowList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelShowList.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.PanelShowList.Location = New System.Drawing.Point(0, 137)
        Me.PanelShowList.Name = "PanelShowList"
        Me.PanelShowList.Size = New System.Drawing.Size(711, 189)
        Me.PanelShowList.TabIndex = 11
        '
        'JkDataView1
        '
        ClassMdbViewData1.SetSqlCmdText = ""
        ClassMdbViewData1.SetSqlColumn = "*"
        ClassMdbViewData1.SetSqlConditions = ""
        ClassMdbViewData1.SetSqlSort = ""
        ClassMdbViewData1.SetSqlSource = ""
        ClassMdbViewData1.SetSqlTable = ""
        ClassMdbViewData1.ShowItemCount = 0
        ClassMdbViewData1.SortStr = "TW_STROKE"
        ClassMdbViewData1.SortValue = JkDataView.ClassSortType.TypeEnum.TW_Stroke
        ClassMdbViewData1.SourceItemCount = 0
        Me.JkDataView1.DataItem = ClassMdbViewData1
        Me.JkDataView1.FilterColumnIndex = -1
        Me.JkDataView1.FilterStr = ""
        Me.JkDataView1.IsClickColumnSort = True
        Me.JkDataView1.Location = New System.Drawing.Point(104, 24)
        Me.JkDataView1.Name = "JkDataView1"
        Me.JkDataView1.SelectIndex = -1
        Me.JkDataView1.SetSqlCmdText = ""
        Me.JkDataView1.SetSqlColumn = "*"
        Me.JkDataView1.SetSqlConditions = ""
        Me.JkDataView1.SetSqlSort = ""
        Me.JkDataView1.SetSqlSource = ""
        Me.JkDataView1.SetSqlTable = ""
        Me.JkDataView1.SetToolTipColumnIndex = -1
        Me.JkDataView1.Size = New System.Drawing.Size(328, 96)
        Me.JkDataView1.SortStr = "TW_STROKE"
        Me.JkDataView1.SortValue = JkDataView.ClassSortType.TypeEnum.TW_Stroke
        Me.JkDataView1.SubFilterColumnIndex = -1
        Me.JkDataView1.SubFilterStr = ""
        Me.JkDataView1.TabIndex = 0
        Me.JkDataView1.TopIndex = 0
        '
        'Form1Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(976, 558)
        Me.Controls.Add(Me.PanelShowList)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.PanelShowMediaPlay)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.PanelSearch)
        Me.Controls.Add(Me.Form1Menu)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.Form1Menu
        Me.Name = "Form1Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EVMETOR ELRILIA HD Tools"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel2.ResumeLayout(False)
        Me.Form1PanelEdit.ResumeLayout(False)
        Me.Form1PanelEdit.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.PanelSongMode.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Form1Menu.ResumeLayout(False)
        Me.Form1Menu.PerformLayout()
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        Me.PanelShowMediaPlay.ResumeLayout(False)
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.PanelShowList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
