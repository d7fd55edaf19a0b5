<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3AddSong
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3AddSong))
        Dim ClassMdbViewData1 As JkDataView.ClassMdbViewData = New JkDataView.ClassMdbViewData()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelSearch = New System.Windows.Forms.Panel()
        Me.MenuItemOutPutTxt = New System.Windows.Forms.Button()
        Me.ComboBoxPartyFilter = New System.Windows.Forms.ComboBox()
        Me.ButtonCheckFilterHaveSong = New System.Windows.Forms.Button()
        Me.ComboBoxGroupsFilter = New System.Windows.Forms.ComboBox()
        Me.CheckBoxSingerSpaceIsAlike = New System.Windows.Forms.CheckBox()
        Me.ButtonSongJoinAll = New System.Windows.Forms.Button()
        Me.ButtonAlikeSongName = New System.Windows.Forms.Button()
        Me.ComboBoxNdxFilter = New System.Windows.Forms.ComboBox()
        Me.ButtonXorSel = New System.Windows.Forms.Button()
        Me.ButtonUnSel = New System.Windows.Forms.Button()
        Me.ButtonSelAll = New System.Windows.Forms.Button()
        Me.ButtonFilterSub = New System.Windows.Forms.Button()
        Me.ButtonUnFilter = New System.Windows.Forms.Button()
        Me.ButtonFilter = New System.Windows.Forms.Button()
        Me.LabelFilter = New System.Windows.Forms.Label()
        Me.TextBoxFilter = New System.Windows.Forms.TextBox()
        Me.ListBoxFilter = New System.Windows.Forms.ListBox()
        Me.ComboBoxLangFilter = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageSource = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBoxAutoAssayFileName = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsMP3G = New System.Windows.Forms.CheckBox()
        Me.LabelSplitStr = New System.Windows.Forms.Label()
        Me.LabelColumn4 = New System.Windows.Forms.Label()
        Me.LabelColumn3 = New System.Windows.Forms.Label()
        Me.LabelColumn2 = New System.Windows.Forms.Label()
        Me.LabelColumn1 = New System.Windows.Forms.Label()
        Me.ButtonAssay = New System.Windows.Forms.Button()
        Me.TextBoxSplitStr = New System.Windows.Forms.TextBox()
        Me.ComboBoxColumn4 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxColumn3 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxColumn2 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxColumn1 = New System.Windows.Forms.ComboBox()
        Me.CheckBoxIoSearchOption = New System.Windows.Forms.CheckBox()
        Me.ButtonPathIsLangWord = New System.Windows.Forms.Button()
        Me.ButtonFileNameIsSongName = New System.Windows.Forms.Button()
        Me.ButtonFileNameIsNumber = New System.Windows.Forms.Button()
        Me.LabelSourceAddress = New System.Windows.Forms.Label()
        Me.LabelSourceType = New System.Windows.Forms.Label()
        Me.ButtonBrowse = New System.Windows.Forms.Button()
        Me.TextBoxSource = New System.Windows.Forms.TextBox()
        Me.TabPageSongEnc = New System.Windows.Forms.TabPage()
        Me.GroupBoxSelectSrcEnc = New System.Windows.Forms.GroupBox()
        Me.ComboBoxOldCodeName = New System.Windows.Forms.ComboBox()
        Me.CheckBoxChangeEnc = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsEnc = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUseRam = New System.Windows.Forms.CheckBox()
        Me.TabPageOptionOutput = New System.Windows.Forms.TabPage()
        Me.CheckBoxIsReplaceSongFile = New System.Windows.Forms.CheckBox()
        Me.CheckBoxIsDelOldSong = New System.Windows.Forms.CheckBox()
        Me.ButtonCheckEdit = New System.Windows.Forms.Button()
        Me.ButtonRunAddSong = New System.Windows.Forms.Button()
        Me.PanelEdit = New System.Windows.Forms.Panel()
        Me.LabelEditSingerWarning = New System.Windows.Forms.Label()
        Me.ComboBoxSinger2Gender = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSinger1Gender = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSinger2Country = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSinger1Country = New System.Windows.Forms.ComboBox()
        Me.ComboBoxParty = New System.Windows.Forms.ComboBox()
        Me.LabelParty = New System.Windows.Forms.Label()
        Me.ComboBoxGroups = New System.Windows.Forms.ComboBox()
        Me.LabelGroups = New System.Windows.Forms.Label()
        Me.Form1CheckBoxEraseSinger = New System.Windows.Forms.CheckBox()
        Me.ButtonSingerChange = New System.Windows.Forms.Button()
        Me.Form1ButtonDelete = New System.Windows.Forms.Button()
        Me.ButtonSongJoin = New System.Windows.Forms.Button()
        Me.TextBoxSongNamePinYin = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2ID = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1ID = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2PinYin = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1PinYin = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger2Attr = New System.Windows.Forms.TextBox()
        Me.LabelEditSinger2 = New System.Windows.Forms.Label()
        Me.TextBoxSinger2 = New System.Windows.Forms.TextBox()
        Me.TextBoxSinger1Attr = New System.Windows.Forms.TextBox()
        Me.LabelEditSinger1 = New System.Windows.Forms.Label()
        Me.TextBoxSinger1 = New System.Windows.Forms.TextBox()
        Me.ButtonAutoNumber = New System.Windows.Forms.Button()
        Me.LabelSongNameLength = New System.Windows.Forms.Label()
        Me.Form1LabelEditGender = New System.Windows.Forms.Label()
        Me.ComboBoxNdx = New System.Windows.Forms.ComboBox()
        Me.Form1LabelEditNumber = New System.Windows.Forms.Label()
        Me.Form1LabelEditNdx = New System.Windows.Forms.Label()
        Me.Form1LabelEditLang = New System.Windows.Forms.Label()
        Me.ComboBoxLang = New System.Windows.Forms.ComboBox()
        Me.Form1LabelEditSongName = New System.Windows.Forms.Label()
        Me.ComboBoxGender = New System.Windows.Forms.ComboBox()
        Me.TextBoxNumber = New System.Windows.Forms.TextBox()
        Me.TextBoxSongName = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ActInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBarAct = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabelProgress = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip2 = New System.Windows.Forms.StatusStrip()
        Me.Form1SongCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SongCountValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SongShowCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SongShowCountValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelTopIndex = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelTopIndexVal = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SelectSongCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Form1SelectSongCountValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelFilePath = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelShowMedia = New System.Windows.Forms.Panel()
        Me.AxWindowsMediaPlayer1 = New AxWMPLib.AxWindowsMediaPlayer()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.PanelShowList = New System.Windows.Forms.Panel()
        Me.JkDataView1 = New JkDataView.JkDataView()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelSearch.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageSource.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPageSongEnc.SuspendLayout()
        Me.GroupBoxSelectSrcEnc.SuspendLayout()
        Me.TabPageOptionOutput.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.StatusStrip2.SuspendLayout()
        Me.PanelShowMedia.SuspendLayout()
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelShowList.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSearch
        '
        Me.PanelSearch.Controls.Add(Me.MenuItemOutPutTxt)
        Me.PanelSearch.Controls.Add(Me.ComboBoxPartyFilter)
        Me.PanelSearch.Controls.Add(Me.ButtonCheckFilterHaveSong)
        Me.PanelSearch.Controls.Add(Me.ComboBoxGroupsFilter)
        Me.PanelSearch.Controls.Add(Me.CheckBoxSingerSpaceIsAlike)
        Me.PanelSearch.Controls.Add(Me.ButtonSongJoinAll)
        Me.PanelSearch.Controls.Add(Me.ButtonAlikeSongName)
        Me.PanelSearch.Controls.Add(Me.ComboBoxNdxFilter)
        Me.PanelSearch.Controls.Add(Me.ButtonXorSel)
        Me.PanelSearch.Controls.Add(Me.ButtonUnSel)
        Me.PanelSearch.Controls.Add(Me.ButtonSelAll)
        Me.PanelSearch.Controls.Add(Me.ButtonFilterSub)
        Me.PanelSearch.Controls.Add(Me.ButtonUnFilter)
        Me.PanelSearch.Controls.Add(Me.ButtonFilter)
        Me.PanelSearch.Controls.Add(Me.LabelFilter)
        Me.PanelSearch.Controls.Add(Me.TextBoxFilter)
        Me.PanelSearch.Controls.Add(Me.ListBoxFilter)
        Me.PanelSearch.Controls.Add(Me.ComboBoxLangFilter)
        Me.PanelSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSearch.Location = New System.Drawing.Point(0, 0)
        Me.PanelSearch.Name = "PanelSearch"
        Me.PanelSearch.Size = New System.Drawing.Size(1087, 97)
        Me.PanelSearch.TabIndex = 6
        '
        'MenuItemOutPutTxt
        '
        Me.MenuItemOutPutTxt.Location = New System.Drawing.Point(808, 58)
        Me.MenuItemOutPutTxt.Name = "MenuItemOutPutTxt"
        Me.MenuItemOutPutTxt.Size = New System.Drawing.Size(193, 31)
        Me.MenuItemOutPutTxt.TabIndex = 54
        Me.MenuItemOutPutTxt.Text = "OutPutText"
        Me.MenuItemOutPutTxt.UseVisualStyleBackColor = True
        '
        'ComboBoxPartyFilter
        '
        Me.ComboBoxPartyFilter.FormattingEnabled = True
        Me.ComboBoxPartyFilter.Location = New System.Drawing.Point(379, 8)
        Me.ComboBoxPartyFilter.Name = "ComboBoxPartyFilter"
        Me.ComboBoxPartyFilter.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxPartyFilter.TabIndex = 44
        Me.ComboBoxPartyFilter.Visible = False
        '
        'ButtonCheckFilterHaveSong
        '
        Me.ButtonCheckFilterHaveSong.Location = New System.Drawing.Point(808, 25)
        Me.ButtonCheckFilterHaveSong.Name = "ButtonCheckFilterHaveSong"
        Me.ButtonCheckFilterHaveSong.Size = New System.Drawing.Size(193, 31)
        Me.ButtonCheckFilterHaveSong.TabIndex = 53
        Me.ButtonCheckFilterHaveSong.Text = "CheckFilterHaveSong"
        Me.ButtonCheckFilterHaveSong.UseVisualStyleBackColor = True
        '
        'ComboBoxGroupsFilter
        '
        Me.ComboBoxGroupsFilter.FormattingEnabled = True
        Me.ComboBoxGroupsFilter.Location = New System.Drawing.Point(270, 8)
        Me.ComboBoxGroupsFilter.Name = "ComboBoxGroupsFilter"
        Me.ComboBoxGroupsFilter.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxGroupsFilter.TabIndex = 43
        Me.ComboBoxGroupsFilter.Visible = False
        '
        'CheckBoxSingerSpaceIsAlike
        '
        Me.CheckBoxSingerSpaceIsAlike.AutoSize = True
        Me.CheckBoxSingerSpaceIsAlike.Checked = True
        Me.CheckBoxSingerSpaceIsAlike.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSingerSpaceIsAlike.Location = New System.Drawing.Point(638, 10)
        Me.CheckBoxSingerSpaceIsAlike.Name = "CheckBoxSingerSpaceIsAlike"
        Me.CheckBoxSingerSpaceIsAlike.Size = New System.Drawing.Size(72, 16)
        Me.CheckBoxSingerSpaceIsAlike.TabIndex = 42
        Me.CheckBoxSingerSpaceIsAlike.Text = "歌手空白"
        Me.CheckBoxSingerSpaceIsAlike.UseVisualStyleBackColor = True
        '
        'ButtonSongJoinAll
        '
        Me.ButtonSongJoinAll.Location = New System.Drawing.Point(636, 58)
        Me.ButtonSongJoinAll.Name = "ButtonSongJoinAll"
        Me.ButtonSongJoinAll.Size = New System.Drawing.Size(161, 31)
        Me.ButtonSongJoinAll.TabIndex = 41
        Me.ButtonSongJoinAll.Text = "合併"
        Me.ButtonSongJoinAll.UseVisualStyleBackColor = True
        '
        'ButtonAlikeSongName
        '
        Me.ButtonAlikeSongName.Location = New System.Drawing.Point(636, 27)
        Me.ButtonAlikeSongName.Name = "ButtonAlikeSongName"
        Me.ButtonAlikeSongName.Size = New System.Drawing.Size(161, 31)
        Me.ButtonAlikeSongName.TabIndex = 40
        Me.ButtonAlikeSongName.Text = "同歌名"
        Me.ButtonAlikeSongName.UseVisualStyleBackColor = True
        '
        'ComboBoxNdxFilter
        '
        Me.ComboBoxNdxFilter.FormattingEnabled = True
        Me.ComboBoxNdxFilter.Location = New System.Drawing.Point(547, 11)
        Me.ComboBoxNdxFilter.Name = "ComboBoxNdxFilter"
        Me.ComboBoxNdxFilter.Size = New System.Drawing.Size(103, 20)
        Me.ComboBoxNdxFilter.TabIndex = 16
        Me.ComboBoxNdxFilter.Visible = False
        '
        'ButtonXorSel
        '
        Me.ButtonXorSel.Location = New System.Drawing.Point(803, 3)
        Me.ButtonXorSel.Name = "ButtonXorSel"
        Me.ButtonXorSel.Size = New System.Drawing.Size(88, 28)
        Me.ButtonXorSel.TabIndex = 15
        Me.ButtonXorSel.Text = "反"
        Me.ButtonXorSel.UseVisualStyleBackColor = True
        Me.ButtonXorSel.Visible = False
        '
        'ButtonUnSel
        '
        Me.ButtonUnSel.Location = New System.Drawing.Point(532, 59)
        Me.ButtonUnSel.Name = "ButtonUnSel"
        Me.ButtonUnSel.Size = New System.Drawing.Size(88, 29)
        Me.ButtonUnSel.TabIndex = 14
        Me.ButtonUnSel.Text = "取"
        Me.ButtonUnSel.UseVisualStyleBackColor = True
        '
        'ButtonSelAll
        '
        Me.ButtonSelAll.Location = New System.Drawing.Point(532, 30)
        Me.ButtonSelAll.Name = "ButtonSelAll"
        Me.ButtonSelAll.Size = New System.Drawing.Size(88, 28)
        Me.ButtonSelAll.TabIndex = 13
        Me.ButtonSelAll.Text = "全"
        Me.ButtonSelAll.UseVisualStyleBackColor = True
        '
        'ButtonFilterSub
        '
        Me.ButtonFilterSub.Location = New System.Drawing.Point(267, 60)
        Me.ButtonFilterSub.Name = "ButtonFilterSub"
        Me.ButtonFilterSub.Size = New System.Drawing.Size(132, 28)
        Me.ButtonFilterSub.TabIndex = 12
        Me.ButtonFilterSub.Text = "FilterSub"
        Me.ButtonFilterSub.UseVisualStyleBackColor = True
        '
        'ButtonUnFilter
        '
        Me.ButtonUnFilter.Location = New System.Drawing.Point(414, 31)
        Me.ButtonUnFilter.Name = "ButtonUnFilter"
        Me.ButtonUnFilter.Size = New System.Drawing.Size(101, 57)
        Me.ButtonUnFilter.TabIndex = 11
        Me.ButtonUnFilter.Text = "UnFilter"
        Me.ButtonUnFilter.UseVisualStyleBackColor = True
        '
        'ButtonFilter
        '
        Me.ButtonFilter.Location = New System.Drawing.Point(267, 30)
        Me.ButtonFilter.Name = "ButtonFilter"
        Me.ButtonFilter.Size = New System.Drawing.Size(132, 28)
        Me.ButtonFilter.TabIndex = 10
        Me.ButtonFilter.Text = "Filter"
        Me.ButtonFilter.UseVisualStyleBackColor = True
        '
        'LabelFilter
        '
        Me.LabelFilter.AutoSize = True
        Me.LabelFilter.Location = New System.Drawing.Point(136, 14)
        Me.LabelFilter.Name = "LabelFilter"
        Me.LabelFilter.Size = New System.Drawing.Size(55, 12)
        Me.LabelFilter.TabIndex = 9
        Me.LabelFilter.Text = "LabelFilter"
        '
        'TextBoxFilter
        '
        Me.TextBoxFilter.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxFilter.Location = New System.Drawing.Point(138, 54)
        Me.TextBoxFilter.Name = "TextBoxFilter"
        Me.TextBoxFilter.Size = New System.Drawing.Size(117, 22)
        Me.TextBoxFilter.TabIndex = 8
        '
        'ListBoxFilter
        '
        Me.ListBoxFilter.FormattingEnabled = True
        Me.ListBoxFilter.ItemHeight = 12
        Me.ListBoxFilter.Location = New System.Drawing.Point(12, 12)
        Me.ListBoxFilter.Name = "ListBoxFilter"
        Me.ListBoxFilter.Size = New System.Drawing.Size(118, 64)
        Me.ListBoxFilter.TabIndex = 7
        '
        'ComboBoxLangFilter
        '
        Me.ComboBoxLangFilter.FormattingEnabled = True
        Me.ComboBoxLangFilter.Location = New System.Drawing.Point(138, 30)
        Me.ComboBoxLangFilter.Name = "ComboBoxLangFilter"
        Me.ComboBoxLangFilter.Size = New System.Drawing.Size(117, 20)
        Me.ComboBoxLangFilter.TabIndex = 6
        Me.ComboBoxLangFilter.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TabControl1)
        Me.Panel2.Controls.Add(Me.PanelEdit)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 315)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1087, 202)
        Me.Panel2.TabIndex = 7
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageSource)
        Me.TabControl1.Controls.Add(Me.TabPageSongEnc)
        Me.TabControl1.Controls.Add(Me.TabPageOptionOutput)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabControl1.Location = New System.Drawing.Point(638, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(446, 202)
        Me.TabControl1.TabIndex = 22
        '
        'TabPageSource
        '
        Me.TabPageSource.Controls.Add(Me.Panel1)
        Me.TabPageSource.Location = New System.Drawing.Point(4, 21)
        Me.TabPageSource.Name = "TabPageSource"
        Me.TabPageSource.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSource.Size = New System.Drawing.Size(438, 177)
        Me.TabPageSource.TabIndex = 0
        Me.TabPageSource.Text = "Source"
        Me.TabPageSource.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBoxAutoAssayFileName)
        Me.Panel1.Controls.Add(Me.CheckBoxIsMP3G)
        Me.Panel1.Controls.Add(Me.LabelSplitStr)
        Me.Panel1.Controls.Add(Me.LabelColumn4)
        Me.Panel1.Controls.Add(Me.LabelColumn3)
        Me.Panel1.Controls.Add(Me.LabelColumn2)
        Me.Panel1.Controls.Add(Me.LabelColumn1)
        Me.Panel1.Controls.Add(Me.ButtonAssay)
        Me.Panel1.Controls.Add(Me.TextBoxSplitStr)
        Me.Panel1.Controls.Add(Me.ComboBoxColumn4)
        Me.Panel1.Controls.Add(Me.ComboBoxColumn3)
        Me.Panel1.Controls.Add(Me.ComboBoxColumn2)
        Me.Panel1.Controls.Add(Me.ComboBoxColumn1)
        Me.Panel1.Controls.Add(Me.CheckBoxIoSearchOption)
        Me.Panel1.Controls.Add(Me.ButtonPathIsLangWord)
        Me.Panel1.Controls.Add(Me.ButtonFileNameIsSongName)
        Me.Panel1.Controls.Add(Me.ButtonFileNameIsNumber)
        Me.Panel1.Controls.Add(Me.LabelSourceAddress)
        Me.Panel1.Controls.Add(Me.LabelSourceType)
        Me.Panel1.Controls.Add(Me.ButtonBrowse)
        Me.Panel1.Controls.Add(Me.TextBoxSource)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(432, 171)
        Me.Panel1.TabIndex = 21
        '
        'CheckBoxAutoAssayFileName
        '
        Me.CheckBoxAutoAssayFileName.AutoSize = True
        Me.CheckBoxAutoAssayFileName.Checked = True
        Me.CheckBoxAutoAssayFileName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAutoAssayFileName.Location = New System.Drawing.Point(12, 112)
        Me.CheckBoxAutoAssayFileName.Name = "CheckBoxAutoAssayFileName"
        Me.CheckBoxAutoAssayFileName.Size = New System.Drawing.Size(124, 16)
        Me.CheckBoxAutoAssayFileName.TabIndex = 37
        Me.CheckBoxAutoAssayFileName.Text = "Auto Assay FileName"
        Me.CheckBoxAutoAssayFileName.UseVisualStyleBackColor = True
        '
        'CheckBoxIsMP3G
        '
        Me.CheckBoxIsMP3G.AutoSize = True
        Me.CheckBoxIsMP3G.Checked = True
        Me.CheckBoxIsMP3G.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxIsMP3G.Location = New System.Drawing.Point(74, 45)
        Me.CheckBoxIsMP3G.Name = "CheckBoxIsMP3G"
        Me.CheckBoxIsMP3G.Size = New System.Drawing.Size(62, 16)
        Me.CheckBoxIsMP3G.TabIndex = 36
        Me.CheckBoxIsMP3G.Text = "IsMP3G"
        Me.CheckBoxIsMP3G.UseVisualStyleBackColor = True
        '
        'LabelSplitStr
        '
        Me.LabelSplitStr.Location = New System.Drawing.Point(299, 130)
        Me.LabelSplitStr.Name = "LabelSplitStr"
        Me.LabelSplitStr.Size = New System.Drawing.Size(57, 12)
        Me.LabelSplitStr.TabIndex = 35
        Me.LabelSplitStr.Text = "分割文字"
        Me.LabelSplitStr.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LabelColumn4
        '
        Me.LabelColumn4.Location = New System.Drawing.Point(227, 130)
        Me.LabelColumn4.Name = "LabelColumn4"
        Me.LabelColumn4.Size = New System.Drawing.Size(60, 14)
        Me.LabelColumn4.TabIndex = 34
        Me.LabelColumn4.Text = "欄四"
        Me.LabelColumn4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelColumn3
        '
        Me.LabelColumn3.Location = New System.Drawing.Point(154, 130)
        Me.LabelColumn3.Name = "LabelColumn3"
        Me.LabelColumn3.Size = New System.Drawing.Size(60, 14)
        Me.LabelColumn3.TabIndex = 33
        Me.LabelColumn3.Text = "欄三"
        Me.LabelColumn3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelColumn2
        '
        Me.LabelColumn2.Location = New System.Drawing.Point(84, 130)
        Me.LabelColumn2.Name = "LabelColumn2"
        Me.LabelColumn2.Size = New System.Drawing.Size(60, 14)
        Me.LabelColumn2.TabIndex = 32
        Me.LabelColumn2.Text = "欄二"
        Me.LabelColumn2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelColumn1
        '
        Me.LabelColumn1.Location = New System.Drawing.Point(10, 130)
        Me.LabelColumn1.Name = "LabelColumn1"
        Me.LabelColumn1.Size = New System.Drawing.Size(60, 14)
        Me.LabelColumn1.TabIndex = 31
        Me.LabelColumn1.Text = "欄一"
        Me.LabelColumn1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ButtonAssay
        '
        Me.ButtonAssay.Location = New System.Drawing.Point(330, 144)
        Me.ButtonAssay.Name = "ButtonAssay"
        Me.ButtonAssay.Size = New System.Drawing.Size(93, 24)
        Me.ButtonAssay.TabIndex = 30
        Me.ButtonAssay.Text = "分析"
        Me.ButtonAssay.UseVisualStyleBackColor = True
        '
        'TextBoxSplitStr
        '
        Me.TextBoxSplitStr.Location = New System.Drawing.Point(301, 145)
        Me.TextBoxSplitStr.Name = "TextBoxSplitStr"
        Me.TextBoxSplitStr.Size = New System.Drawing.Size(25, 22)
        Me.TextBoxSplitStr.TabIndex = 29
        '
        'ComboBoxColumn4
        '
        Me.ComboBoxColumn4.FormattingEnabled = True
        Me.ComboBoxColumn4.Location = New System.Drawing.Point(227, 147)
        Me.ComboBoxColumn4.Name = "ComboBoxColumn4"
        Me.ComboBoxColumn4.Size = New System.Drawing.Size(71, 20)
        Me.ComboBoxColumn4.TabIndex = 28
        '
        'ComboBoxColumn3
        '
        Me.ComboBoxColumn3.FormattingEnabled = True
        Me.ComboBoxColumn3.Location = New System.Drawing.Point(154, 147)
        Me.ComboBoxColumn3.Name = "ComboBoxColumn3"
        Me.ComboBoxColumn3.Size = New System.Drawing.Size(71, 20)
        Me.ComboBoxColumn3.TabIndex = 27
        '
        'ComboBoxColumn2
        '
        Me.ComboBoxColumn2.FormattingEnabled = True
        Me.ComboBoxColumn2.Location = New System.Drawing.Point(84, 147)
        Me.ComboBoxColumn2.Name = "ComboBoxColumn2"
        Me.ComboBoxColumn2.Size = New System.Drawing.Size(71, 20)
        Me.ComboBoxColumn2.TabIndex = 26
        '
        'ComboBoxColumn1
        '
        Me.ComboBoxColumn1.FormattingEnabled = True
        Me.ComboBoxColumn1.Location = New System.Drawing.Point(10, 147)
        Me.ComboBoxColumn1.Name = "ComboBoxColumn1"
        Me.ComboBoxColumn1.Size = New System.Drawing.Size(71, 20)
        Me.ComboBoxColumn1.TabIndex = 25
        '
        'CheckBoxIoSearchOption
        '
        Me.CheckBoxIoSearchOption.AutoSize = True
        Me.CheckBoxIoSearchOption.Location = New System.Drawing.Point(75, 4)
        Me.CheckBoxIoSearchOption.Name = "CheckBoxIoSearchOption"
        Me.CheckBoxIoSearchOption.Size = New System.Drawing.Size(147, 16)
        Me.CheckBoxIoSearchOption.TabIndex = 24
        Me.CheckBoxIoSearchOption.Text = "CheckBoxIoSearchOption"
        Me.CheckBoxIoSearchOption.UseVisualStyleBackColor = True
        '
        'ButtonPathIsLangWord
        '
        Me.ButtonPathIsLangWord.Location = New System.Drawing.Point(290, 86)
        Me.ButtonPathIsLangWord.Name = "ButtonPathIsLangWord"
        Me.ButtonPathIsLangWord.Size = New System.Drawing.Size(114, 23)
        Me.ButtonPathIsLangWord.TabIndex = 23
        Me.ButtonPathIsLangWord.Text = "為語別字部"
        Me.ButtonPathIsLangWord.UseVisualStyleBackColor = True
        Me.ButtonPathIsLangWord.Visible = False
        '
        'ButtonFileNameIsSongName
        '
        Me.ButtonFileNameIsSongName.Location = New System.Drawing.Point(32, 86)
        Me.ButtonFileNameIsSongName.Name = "ButtonFileNameIsSongName"
        Me.ButtonFileNameIsSongName.Size = New System.Drawing.Size(137, 23)
        Me.ButtonFileNameIsSongName.TabIndex = 22
        Me.ButtonFileNameIsSongName.Text = "為歌名"
        Me.ButtonFileNameIsSongName.UseVisualStyleBackColor = True
        '
        'ButtonFileNameIsNumber
        '
        Me.ButtonFileNameIsNumber.Location = New System.Drawing.Point(198, 86)
        Me.ButtonFileNameIsNumber.Name = "ButtonFileNameIsNumber"
        Me.ButtonFileNameIsNumber.Size = New System.Drawing.Size(137, 23)
        Me.ButtonFileNameIsNumber.TabIndex = 21
        Me.ButtonFileNameIsNumber.Text = "為編號"
        Me.ButtonFileNameIsNumber.UseVisualStyleBackColor = True
        '
        'LabelSourceAddress
        '
        Me.LabelSourceAddress.AutoSize = True
        Me.LabelSourceAddress.Location = New System.Drawing.Point(11, 5)
        Me.LabelSourceAddress.Name = "LabelSourceAddress"
        Me.LabelSourceAddress.Size = New System.Drawing.Size(53, 12)
        Me.LabelSourceAddress.TabIndex = 19
        Me.LabelSourceAddress.Text = "來源位置"
        '
        'LabelSourceType
        '
        Me.LabelSourceType.AutoSize = True
        Me.LabelSourceType.Location = New System.Drawing.Point(323, 26)
        Me.LabelSourceType.Name = "LabelSourceType"
        Me.LabelSourceType.Size = New System.Drawing.Size(87, 12)
        Me.LabelSourceType.TabIndex = 20
        Me.LabelSourceType.Text = "LabelSourceType"
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.Location = New System.Drawing.Point(10, 20)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(58, 25)
        Me.ButtonBrowse.TabIndex = 17
        Me.ButtonBrowse.Text = "Browse"
        Me.ButtonBrowse.UseVisualStyleBackColor = True
        '
        'TextBoxSource
        '
        Me.TextBoxSource.Location = New System.Drawing.Point(74, 21)
        Me.TextBoxSource.Name = "TextBoxSource"
        Me.TextBoxSource.ReadOnly = True
        Me.TextBoxSource.Size = New System.Drawing.Size(245, 22)
        Me.TextBoxSource.TabIndex = 18
        '
        'TabPageSongEnc
        '
        Me.TabPageSongEnc.Controls.Add(Me.GroupBoxSelectSrcEnc)
        Me.TabPageSongEnc.Controls.Add(Me.CheckBoxChangeEnc)
        Me.TabPageSongEnc.Controls.Add(Me.CheckBoxIsEnc)
        Me.TabPageSongEnc.Controls.Add(Me.CheckBoxUseRam)
        Me.TabPageSongEnc.Location = New System.Drawing.Point(4, 21)
        Me.TabPageSongEnc.Name = "TabPageSongEnc"
        Me.TabPageSongEnc.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSongEnc.Size = New System.Drawing.Size(438, 177)
        Me.TabPageSongEnc.TabIndex = 2
        Me.TabPageSongEnc.Text = "SongEnc"
        Me.TabPageSongEnc.UseVisualStyleBackColor = True
        '
        'GroupBoxSelectSrcEnc
        '
        Me.GroupBoxSelectSrcEnc.Controls.Add(Me.ComboBoxOldCodeName)
        Me.GroupBoxSelectSrcEnc.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBoxSelectSrcEnc.Location = New System.Drawing.Point(3, 51)
        Me.GroupBoxSelectSrcEnc.Name = "GroupBoxSelectSrcEnc"
        Me.GroupBoxSelectSrcEnc.Size = New System.Drawing.Size(432, 45)
        Me.GroupBoxSelectSrcEnc.TabIndex = 25
        Me.GroupBoxSelectSrcEnc.TabStop = False
        Me.GroupBoxSelectSrcEnc.Text = "來源碼"
        '
        'ComboBoxOldCodeName
        '
        Me.ComboBoxOldCodeName.FormattingEnabled = True
        Me.ComboBoxOldCodeName.Location = New System.Drawing.Point(59, 16)
        Me.ComboBoxOldCodeName.Name = "ComboBoxOldCodeName"
        Me.ComboBoxOldCodeName.Size = New System.Drawing.Size(154, 20)
        Me.ComboBoxOldCodeName.TabIndex = 0
        '
        'CheckBoxChangeEnc
        '
        Me.CheckBoxChangeEnc.AutoSize = True
        Me.CheckBoxChangeEnc.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBoxChangeEnc.Location = New System.Drawing.Point(3, 35)
        Me.CheckBoxChangeEnc.Name = "CheckBoxChangeEnc"
        Me.CheckBoxChangeEnc.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CheckBoxChangeEnc.Size = New System.Drawing.Size(432, 16)
        Me.CheckBoxChangeEnc.TabIndex = 24
        Me.CheckBoxChangeEnc.Text = "Change Enc"
        Me.CheckBoxChangeEnc.UseVisualStyleBackColor = True
        '
        'CheckBoxIsEnc
        '
        Me.CheckBoxIsEnc.AutoSize = True
        Me.CheckBoxIsEnc.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBoxIsEnc.Location = New System.Drawing.Point(3, 19)
        Me.CheckBoxIsEnc.Name = "CheckBoxIsEnc"
        Me.CheckBoxIsEnc.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CheckBoxIsEnc.Size = New System.Drawing.Size(432, 16)
        Me.CheckBoxIsEnc.TabIndex = 23
        Me.CheckBoxIsEnc.Text = "Enc"
        Me.CheckBoxIsEnc.UseVisualStyleBackColor = True
        '
        'CheckBoxUseRam
        '
        Me.CheckBoxUseRam.AutoSize = True
        Me.CheckBoxUseRam.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBoxUseRam.Location = New System.Drawing.Point(3, 3)
        Me.CheckBoxUseRam.Name = "CheckBoxUseRam"
        Me.CheckBoxUseRam.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.CheckBoxUseRam.Size = New System.Drawing.Size(432, 16)
        Me.CheckBoxUseRam.TabIndex = 3
        Me.CheckBoxUseRam.Text = "使用記憶體"
        Me.CheckBoxUseRam.UseVisualStyleBackColor = True
        Me.CheckBoxUseRam.Visible = False
        '
        'TabPageOptionOutput
        '
        Me.TabPageOptionOutput.Controls.Add(Me.CheckBoxIsReplaceSongFile)
        Me.TabPageOptionOutput.Controls.Add(Me.CheckBoxIsDelOldSong)
        Me.TabPageOptionOutput.Controls.Add(Me.ButtonCheckEdit)
        Me.TabPageOptionOutput.Controls.Add(Me.ButtonRunAddSong)
        Me.TabPageOptionOutput.Location = New System.Drawing.Point(4, 21)
        Me.TabPageOptionOutput.Name = "TabPageOptionOutput"
        Me.TabPageOptionOutput.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageOptionOutput.Size = New System.Drawing.Size(438, 177)
        Me.TabPageOptionOutput.TabIndex = 1
        Me.TabPageOptionOutput.Text = "Option&OutPut"
        Me.TabPageOptionOutput.UseVisualStyleBackColor = True
        '
        'CheckBoxIsReplaceSongFile
        '
        Me.CheckBoxIsReplaceSongFile.AutoSize = True
        Me.CheckBoxIsReplaceSongFile.Location = New System.Drawing.Point(23, 33)
        Me.CheckBoxIsReplaceSongFile.Name = "CheckBoxIsReplaceSongFile"
        Me.CheckBoxIsReplaceSongFile.Size = New System.Drawing.Size(204, 16)
        Me.CheckBoxIsReplaceSongFile.TabIndex = 24
        Me.CheckBoxIsReplaceSongFile.Text = "同編號同歌名同類型以新歌檔取代"
        Me.CheckBoxIsReplaceSongFile.UseVisualStyleBackColor = True
        '
        'CheckBoxIsDelOldSong
        '
        Me.CheckBoxIsDelOldSong.AutoSize = True
        Me.CheckBoxIsDelOldSong.Location = New System.Drawing.Point(23, 11)
        Me.CheckBoxIsDelOldSong.Name = "CheckBoxIsDelOldSong"
        Me.CheckBoxIsDelOldSong.Size = New System.Drawing.Size(132, 16)
        Me.CheckBoxIsDelOldSong.TabIndex = 23
        Me.CheckBoxIsDelOldSong.Text = "同編號不同歌名刪除"
        Me.CheckBoxIsDelOldSong.UseVisualStyleBackColor = True
        '
        'ButtonCheckEdit
        '
        Me.ButtonCheckEdit.Location = New System.Drawing.Point(83, 124)
        Me.ButtonCheckEdit.Name = "ButtonCheckEdit"
        Me.ButtonCheckEdit.Size = New System.Drawing.Size(126, 28)
        Me.ButtonCheckEdit.TabIndex = 22
        Me.ButtonCheckEdit.Text = "檢查"
        Me.ButtonCheckEdit.UseVisualStyleBackColor = True
        '
        'ButtonRunAddSong
        '
        Me.ButtonRunAddSong.Location = New System.Drawing.Point(23, 76)
        Me.ButtonRunAddSong.Name = "ButtonRunAddSong"
        Me.ButtonRunAddSong.Size = New System.Drawing.Size(186, 41)
        Me.ButtonRunAddSong.TabIndex = 21
        Me.ButtonRunAddSong.Text = "開始"
        Me.ButtonRunAddSong.UseVisualStyleBackColor = True
        '
        'PanelEdit
        '
        Me.PanelEdit.Controls.Add(Me.LabelEditSingerWarning)
        Me.PanelEdit.Controls.Add(Me.ComboBoxSinger2Gender)
        Me.PanelEdit.Controls.Add(Me.ComboBoxSinger1Gender)
        Me.PanelEdit.Controls.Add(Me.ComboBoxSinger2Country)
        Me.PanelEdit.Controls.Add(Me.ComboBoxSinger1Country)
        Me.PanelEdit.Controls.Add(Me.ComboBoxParty)
        Me.PanelEdit.Controls.Add(Me.LabelParty)
        Me.PanelEdit.Controls.Add(Me.ComboBoxGroups)
        Me.PanelEdit.Controls.Add(Me.LabelGroups)
        Me.PanelEdit.Controls.Add(Me.Form1CheckBoxEraseSinger)
        Me.PanelEdit.Controls.Add(Me.ButtonSingerChange)
        Me.PanelEdit.Controls.Add(Me.Form1ButtonDelete)
        Me.PanelEdit.Controls.Add(Me.ButtonSongJoin)
        Me.PanelEdit.Controls.Add(Me.TextBoxSongNamePinYin)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger2ID)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger1ID)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger2PinYin)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger1PinYin)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger2Attr)
        Me.PanelEdit.Controls.Add(Me.LabelEditSinger2)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger2)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger1Attr)
        Me.PanelEdit.Controls.Add(Me.LabelEditSinger1)
        Me.PanelEdit.Controls.Add(Me.TextBoxSinger1)
        Me.PanelEdit.Controls.Add(Me.ButtonAutoNumber)
        Me.PanelEdit.Controls.Add(Me.LabelSongNameLength)
        Me.PanelEdit.Controls.Add(Me.Form1LabelEditGender)
        Me.PanelEdit.Controls.Add(Me.ComboBoxNdx)
        Me.PanelEdit.Controls.Add(Me.Form1LabelEditNumber)
        Me.PanelEdit.Controls.Add(Me.Form1LabelEditNdx)
        Me.PanelEdit.Controls.Add(Me.Form1LabelEditLang)
        Me.PanelEdit.Controls.Add(Me.ComboBoxLang)
        Me.PanelEdit.Controls.Add(Me.Form1LabelEditSongName)
        Me.PanelEdit.Controls.Add(Me.ComboBoxGender)
        Me.PanelEdit.Controls.Add(Me.TextBoxNumber)
        Me.PanelEdit.Controls.Add(Me.TextBoxSongName)
        Me.PanelEdit.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelEdit.Location = New System.Drawing.Point(0, 0)
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.Size = New System.Drawing.Size(638, 202)
        Me.PanelEdit.TabIndex = 16
        '
        'LabelEditSingerWarning
        '
        Me.LabelEditSingerWarning.AutoEllipsis = True
        Me.LabelEditSingerWarning.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelEditSingerWarning.Font = New System.Drawing.Font("微軟正黑體", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.LabelEditSingerWarning.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelEditSingerWarning.Location = New System.Drawing.Point(460, 75)
        Me.LabelEditSingerWarning.Name = "LabelEditSingerWarning"
        Me.LabelEditSingerWarning.Size = New System.Drawing.Size(175, 81)
        Me.LabelEditSingerWarning.TabIndex = 52
        Me.LabelEditSingerWarning.Text = "Warning"
        '
        'ComboBoxSinger2Gender
        '
        Me.ComboBoxSinger2Gender.FormattingEnabled = True
        Me.ComboBoxSinger2Gender.Location = New System.Drawing.Point(278, 174)
        Me.ComboBoxSinger2Gender.Name = "ComboBoxSinger2Gender"
        Me.ComboBoxSinger2Gender.Size = New System.Drawing.Size(58, 20)
        Me.ComboBoxSinger2Gender.TabIndex = 43
        '
        'ComboBoxSinger1Gender
        '
        Me.ComboBoxSinger1Gender.FormattingEnabled = True
        Me.ComboBoxSinger1Gender.Location = New System.Drawing.Point(278, 148)
        Me.ComboBoxSinger1Gender.Name = "ComboBoxSinger1Gender"
        Me.ComboBoxSinger1Gender.Size = New System.Drawing.Size(58, 20)
        Me.ComboBoxSinger1Gender.TabIndex = 42
        '
        'ComboBoxSinger2Country
        '
        Me.ComboBoxSinger2Country.FormattingEnabled = True
        Me.ComboBoxSinger2Country.Location = New System.Drawing.Point(342, 174)
        Me.ComboBoxSinger2Country.Name = "ComboBoxSinger2Country"
        Me.ComboBoxSinger2Country.Size = New System.Drawing.Size(84, 20)
        Me.ComboBoxSinger2Country.TabIndex = 51
        '
        'ComboBoxSinger1Country
        '
        Me.ComboBoxSinger1Country.FormattingEnabled = True
        Me.ComboBoxSinger1Country.Location = New System.Drawing.Point(342, 148)
        Me.ComboBoxSinger1Country.Name = "ComboBoxSinger1Country"
        Me.ComboBoxSinger1Country.Size = New System.Drawing.Size(84, 20)
        Me.ComboBoxSinger1Country.TabIndex = 50
        '
        'ComboBoxParty
        '
        Me.ComboBoxParty.FormattingEnabled = True
        Me.ComboBoxParty.Location = New System.Drawing.Point(321, 97)
        Me.ComboBoxParty.MaxDropDownItems = 10
        Me.ComboBoxParty.Name = "ComboBoxParty"
        Me.ComboBoxParty.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxParty.TabIndex = 49
        '
        'LabelParty
        '
        Me.LabelParty.AutoSize = True
        Me.LabelParty.Location = New System.Drawing.Point(230, 102)
        Me.LabelParty.Name = "LabelParty"
        Me.LabelParty.Size = New System.Drawing.Size(59, 12)
        Me.LabelParty.TabIndex = 48
        Me.LabelParty.Text = "次 類 別："
        '
        'ComboBoxGroups
        '
        Me.ComboBoxGroups.FormattingEnabled = True
        Me.ComboBoxGroups.Location = New System.Drawing.Point(94, 97)
        Me.ComboBoxGroups.MaxDropDownItems = 10
        Me.ComboBoxGroups.Name = "ComboBoxGroups"
        Me.ComboBoxGroups.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxGroups.TabIndex = 47
        '
        'LabelGroups
        '
        Me.LabelGroups.AutoSize = True
        Me.LabelGroups.Location = New System.Drawing.Point(16, 102)
        Me.LabelGroups.Name = "LabelGroups"
        Me.LabelGroups.Size = New System.Drawing.Size(65, 12)
        Me.LabelGroups.TabIndex = 46
        Me.LabelGroups.Text = "類　　別："
        '
        'Form1CheckBoxEraseSinger
        '
        Me.Form1CheckBoxEraseSinger.AutoSize = True
        Me.Form1CheckBoxEraseSinger.Checked = True
        Me.Form1CheckBoxEraseSinger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Form1CheckBoxEraseSinger.Location = New System.Drawing.Point(94, 127)
        Me.Form1CheckBoxEraseSinger.Name = "Form1CheckBoxEraseSinger"
        Me.Form1CheckBoxEraseSinger.Size = New System.Drawing.Size(144, 16)
        Me.Form1CheckBoxEraseSinger.TabIndex = 45
        Me.Form1CheckBoxEraseSinger.Text = "歌手欄空白代表無歌手"
        Me.Form1CheckBoxEraseSinger.UseVisualStyleBackColor = True
        '
        'ButtonSingerChange
        '
        Me.ButtonSingerChange.Location = New System.Drawing.Point(435, 163)
        Me.ButtonSingerChange.Name = "ButtonSingerChange"
        Me.ButtonSingerChange.Size = New System.Drawing.Size(113, 32)
        Me.ButtonSingerChange.TabIndex = 44
        Me.ButtonSingerChange.Text = "Singer Change"
        Me.ButtonSingerChange.UseVisualStyleBackColor = True
        '
        'Form1ButtonDelete
        '
        Me.Form1ButtonDelete.Location = New System.Drawing.Point(256, 5)
        Me.Form1ButtonDelete.Name = "Form1ButtonDelete"
        Me.Form1ButtonDelete.Size = New System.Drawing.Size(80, 22)
        Me.Form1ButtonDelete.TabIndex = 41
        Me.Form1ButtonDelete.Text = "刪  除"
        Me.Form1ButtonDelete.UseVisualStyleBackColor = True
        '
        'ButtonSongJoin
        '
        Me.ButtonSongJoin.Enabled = False
        Me.ButtonSongJoin.Location = New System.Drawing.Point(353, 8)
        Me.ButtonSongJoin.Name = "ButtonSongJoin"
        Me.ButtonSongJoin.Size = New System.Drawing.Size(107, 33)
        Me.ButtonSongJoin.TabIndex = 40
        Me.ButtonSongJoin.Text = "Join"
        Me.ButtonSongJoin.UseVisualStyleBackColor = True
        '
        'TextBoxSongNamePinYin
        '
        Me.TextBoxSongNamePinYin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSongNamePinYin.Location = New System.Drawing.Point(270, 72)
        Me.TextBoxSongNamePinYin.MaxLength = 6
        Me.TextBoxSongNamePinYin.Name = "TextBoxSongNamePinYin"
        Me.TextBoxSongNamePinYin.Size = New System.Drawing.Size(80, 22)
        Me.TextBoxSongNamePinYin.TabIndex = 39
        '
        'TextBoxSinger2ID
        '
        Me.TextBoxSinger2ID.Location = New System.Drawing.Point(547, 43)
        Me.TextBoxSinger2ID.Name = "TextBoxSinger2ID"
        Me.TextBoxSinger2ID.ReadOnly = True
        Me.TextBoxSinger2ID.Size = New System.Drawing.Size(37, 22)
        Me.TextBoxSinger2ID.TabIndex = 38
        Me.TextBoxSinger2ID.Visible = False
        '
        'TextBoxSinger1ID
        '
        Me.TextBoxSinger1ID.Location = New System.Drawing.Point(547, 15)
        Me.TextBoxSinger1ID.Name = "TextBoxSinger1ID"
        Me.TextBoxSinger1ID.ReadOnly = True
        Me.TextBoxSinger1ID.Size = New System.Drawing.Size(37, 22)
        Me.TextBoxSinger1ID.TabIndex = 37
        Me.TextBoxSinger1ID.Visible = False
        '
        'TextBoxSinger2PinYin
        '
        Me.TextBoxSinger2PinYin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger2PinYin.Location = New System.Drawing.Point(201, 174)
        Me.TextBoxSinger2PinYin.Name = "TextBoxSinger2PinYin"
        Me.TextBoxSinger2PinYin.Size = New System.Drawing.Size(75, 22)
        Me.TextBoxSinger2PinYin.TabIndex = 36
        '
        'TextBoxSinger1PinYin
        '
        Me.TextBoxSinger1PinYin.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger1PinYin.Location = New System.Drawing.Point(201, 146)
        Me.TextBoxSinger1PinYin.Name = "TextBoxSinger1PinYin"
        Me.TextBoxSinger1PinYin.Size = New System.Drawing.Size(75, 22)
        Me.TextBoxSinger1PinYin.TabIndex = 35
        '
        'TextBoxSinger2Attr
        '
        Me.TextBoxSinger2Attr.Location = New System.Drawing.Point(593, 42)
        Me.TextBoxSinger2Attr.Name = "TextBoxSinger2Attr"
        Me.TextBoxSinger2Attr.ReadOnly = True
        Me.TextBoxSinger2Attr.Size = New System.Drawing.Size(25, 22)
        Me.TextBoxSinger2Attr.TabIndex = 34
        Me.TextBoxSinger2Attr.Visible = False
        '
        'LabelEditSinger2
        '
        Me.LabelEditSinger2.AutoSize = True
        Me.LabelEditSinger2.Location = New System.Drawing.Point(16, 179)
        Me.LabelEditSinger2.Name = "LabelEditSinger2"
        Me.LabelEditSinger2.Size = New System.Drawing.Size(65, 12)
        Me.LabelEditSinger2.TabIndex = 32
        Me.LabelEditSinger2.Text = "歌　　手："
        '
        'TextBoxSinger2
        '
        Me.TextBoxSinger2.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger2.Location = New System.Drawing.Point(94, 174)
        Me.TextBoxSinger2.Name = "TextBoxSinger2"
        Me.TextBoxSinger2.Size = New System.Drawing.Size(101, 22)
        Me.TextBoxSinger2.TabIndex = 33
        '
        'TextBoxSinger1Attr
        '
        Me.TextBoxSinger1Attr.Location = New System.Drawing.Point(593, 15)
        Me.TextBoxSinger1Attr.Name = "TextBoxSinger1Attr"
        Me.TextBoxSinger1Attr.ReadOnly = True
        Me.TextBoxSinger1Attr.Size = New System.Drawing.Size(25, 22)
        Me.TextBoxSinger1Attr.TabIndex = 31
        Me.TextBoxSinger1Attr.Visible = False
        '
        'LabelEditSinger1
        '
        Me.LabelEditSinger1.AutoSize = True
        Me.LabelEditSinger1.Location = New System.Drawing.Point(16, 151)
        Me.LabelEditSinger1.Name = "LabelEditSinger1"
        Me.LabelEditSinger1.Size = New System.Drawing.Size(65, 12)
        Me.LabelEditSinger1.TabIndex = 29
        Me.LabelEditSinger1.Text = "歌　　手："
        '
        'TextBoxSinger1
        '
        Me.TextBoxSinger1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSinger1.Location = New System.Drawing.Point(94, 146)
        Me.TextBoxSinger1.Name = "TextBoxSinger1"
        Me.TextBoxSinger1.Size = New System.Drawing.Size(101, 22)
        Me.TextBoxSinger1.TabIndex = 30
        '
        'ButtonAutoNumber
        '
        Me.ButtonAutoNumber.Location = New System.Drawing.Point(170, 5)
        Me.ButtonAutoNumber.Name = "ButtonAutoNumber"
        Me.ButtonAutoNumber.Size = New System.Drawing.Size(76, 22)
        Me.ButtonAutoNumber.TabIndex = 20
        Me.ButtonAutoNumber.Text = "連續編號"
        Me.ButtonAutoNumber.UseVisualStyleBackColor = True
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
        'Form1LabelEditGender
        '
        Me.Form1LabelEditGender.AutoSize = True
        Me.Form1LabelEditGender.Location = New System.Drawing.Point(16, 32)
        Me.Form1LabelEditGender.Name = "Form1LabelEditGender"
        Me.Form1LabelEditGender.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditGender.TabIndex = 4
        Me.Form1LabelEditGender.Text = "調　　別："
        '
        'ComboBoxNdx
        '
        Me.ComboBoxNdx.FormattingEnabled = True
        Me.ComboBoxNdx.Location = New System.Drawing.Point(321, 50)
        Me.ComboBoxNdx.MaxDropDownItems = 10
        Me.ComboBoxNdx.Name = "ComboBoxNdx"
        Me.ComboBoxNdx.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxNdx.TabIndex = 14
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
        'Form1LabelEditNdx
        '
        Me.Form1LabelEditNdx.AutoSize = True
        Me.Form1LabelEditNdx.Location = New System.Drawing.Point(230, 55)
        Me.Form1LabelEditNdx.Name = "Form1LabelEditNdx"
        Me.Form1LabelEditNdx.Size = New System.Drawing.Size(65, 12)
        Me.Form1LabelEditNdx.TabIndex = 13
        Me.Form1LabelEditNdx.Text = "字　　部："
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
        'ComboBoxLang
        '
        Me.ComboBoxLang.FormattingEnabled = True
        Me.ComboBoxLang.Location = New System.Drawing.Point(94, 50)
        Me.ComboBoxLang.MaxDropDownItems = 10
        Me.ComboBoxLang.Name = "ComboBoxLang"
        Me.ComboBoxLang.Size = New System.Drawing.Size(132, 20)
        Me.ComboBoxLang.TabIndex = 12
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
        'ComboBoxGender
        '
        Me.ComboBoxGender.FormattingEnabled = True
        Me.ComboBoxGender.Location = New System.Drawing.Point(94, 28)
        Me.ComboBoxGender.Name = "ComboBoxGender"
        Me.ComboBoxGender.Size = New System.Drawing.Size(94, 20)
        Me.ComboBoxGender.TabIndex = 11
        '
        'TextBoxNumber
        '
        Me.TextBoxNumber.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBoxNumber.Location = New System.Drawing.Point(94, 4)
        Me.TextBoxNumber.MaxLength = 6
        Me.TextBoxNumber.Name = "TextBoxNumber"
        Me.TextBoxNumber.Size = New System.Drawing.Size(73, 22)
        Me.TextBoxNumber.TabIndex = 8
        '
        'TextBoxSongName
        '
        Me.TextBoxSongName.BackColor = System.Drawing.Color.White
        Me.TextBoxSongName.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TextBoxSongName.Location = New System.Drawing.Point(94, 72)
        Me.TextBoxSongName.Name = "TextBoxSongName"
        Me.TextBoxSongName.Size = New System.Drawing.Size(170, 22)
        Me.TextBoxSongName.TabIndex = 9
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActInfo, Me.ToolStripStatusLabel5, Me.ProgressBarAct, Me.ToolStripStatusLabelProgress})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 517)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1087, 22)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ActInfo
        '
        Me.ActInfo.Name = "ActInfo"
        Me.ActInfo.Size = New System.Drawing.Size(11, 17)
        Me.ActInfo.Text = "  "
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(14, 17)
        Me.ToolStripStatusLabel5.Text = "   "
        '
        'ProgressBarAct
        '
        Me.ProgressBarAct.Name = "ProgressBarAct"
        Me.ProgressBarAct.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBarAct.Visible = False
        '
        'ToolStripStatusLabelProgress
        '
        Me.ToolStripStatusLabelProgress.Name = "ToolStripStatusLabelProgress"
        Me.ToolStripStatusLabelProgress.Size = New System.Drawing.Size(23, 17)
        Me.ToolStripStatusLabelProgress.Text = "0 %"
        Me.ToolStripStatusLabelProgress.Visible = False
        '
        'StatusStrip2
        '
        Me.StatusStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form1SongCount, Me.Form1SongCountValue, Me.ToolStripStatusLabel2, Me.Form1SongShowCount, Me.Form1SongShowCountValue, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabelTopIndex, Me.ToolStripStatusLabelTopIndexVal, Me.ToolStripStatusLabel3, Me.Form1SelectSongCount, Me.Form1SelectSongCountValue, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabelFilePath})
        Me.StatusStrip2.Location = New System.Drawing.Point(0, 293)
        Me.StatusStrip2.Name = "StatusStrip2"
        Me.StatusStrip2.Size = New System.Drawing.Size(1087, 22)
        Me.StatusStrip2.TabIndex = 10
        Me.StatusStrip2.Text = "StatusStrip2"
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
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(8, 17)
        Me.ToolStripStatusLabel4.Text = " "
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
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabel3.Text = "  "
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
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(8, 17)
        Me.ToolStripStatusLabel1.Text = " "
        '
        'ToolStripStatusLabelFilePath
        '
        Me.ToolStripStatusLabelFilePath.Name = "ToolStripStatusLabelFilePath"
        Me.ToolStripStatusLabelFilePath.Size = New System.Drawing.Size(11, 17)
        Me.ToolStripStatusLabelFilePath.Text = "  "
        '
        'PanelShowMedia
        '
        Me.PanelShowMedia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelShowMedia.Controls.Add(Me.AxWindowsMediaPlayer1)
        Me.PanelShowMedia.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelShowMedia.Location = New System.Drawing.Point(830, 97)
        Me.PanelShowMedia.Name = "PanelShowMedia"
        Me.PanelShowMedia.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.PanelShowMedia.Size = New System.Drawing.Size(257, 192)
        Me.PanelShowMedia.TabIndex = 11
        '
        'AxWindowsMediaPlayer1
        '
        Me.AxWindowsMediaPlayer1.Enabled = True
        Me.AxWindowsMediaPlayer1.Location = New System.Drawing.Point(8, 24)
        Me.AxWindowsMediaPlayer1.Name = "AxWindowsMediaPlayer1"
        Me.AxWindowsMediaPlayer1.OcxState = CType(resources.GetObject("AxWindowsMediaPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWindowsMediaPlayer1.Size = New System.Drawing.Size(155, 151)
        Me.AxWindowsMediaPlayer1.TabIndex = 0
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 289)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(1087, 4)
        Me.Splitter2.TabIndex = 12
        Me.Splitter2.TabStop = False
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter3.Location = New System.Drawing.Point(826, 97)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(4, 192)
        Me.Splitter3.TabIndex = 13
        Me.Splitter3.TabStop = False
        '
        'PanelShowList
        '
        Me.PanelShowList.Controls.Add(Me.JkDataView1)
        Me.PanelShowList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelShowList.Location = New System.Drawing.Point(0, 97)
        Me.PanelShowList.Name = "PanelShowList"
        Me.PanelShowList.Size = New System.Drawing.Size(826, 192)
        Me.PanelShowList.TabIndex = 14
        '
        'JkDataView1
        '
        Me.JkDataView1.AllowDrop = True
        ClassMdbViewData1.SetSqlCmdText = ""
        ClassMdbViewData1.SetSqlColumn = "*"
        ClassMdbViewData1.SetSqlConditions = ""
        ClassMdbViewData1.SetSqlSort = ""
        ClassMdbViewData1.SetSqlSource = ""
        ClassMdbViewData1.SetSqlTable = ""
        ClassMdbViewData1.ShowItemCount = 0
        ClassMdbViewData1.SortStr = "TW_STROKE"
        ClassMdbViewData1.SortValue = CType(1028, JkDataView.ClassSortType.TypeEnum)
        ClassMdbViewData1.SourceItemCount = 0
        Me.JkDataView1.DataItem = ClassMdbViewData1
        Me.JkDataView1.FilterColumnIndex = -1
        Me.JkDataView1.FilterStr = CType("", Object)
        Me.JkDataView1.IsClickColumnSort = True
        Me.JkDataView1.Location = New System.Drawing.Point(123, 37)
        Me.JkDataView1.Name = "JkDataView1"
        Me.JkDataView1.SelectIndex = -1
        Me.JkDataView1.SetSqlCmdText = ""
        Me.JkDataView1.SetSqlColumn = "*"
        Me.JkDataView1.SetSqlConditions = ""
        Me.JkDataView1.SetSqlSort = ""
        Me.JkDataView1.SetSqlSource = ""
        Me.JkDataView1.SetSqlTable = ""
        Me.JkDataView1.SetToolTipColumnIndex = -1
        Me.JkDataView1.Size = New System.Drawing.Size(356, 123)
        Me.JkDataView1.SortStr = "TW_STROKE"
        Me.JkDataView1.SortValue = CType(1028, JkDataView.ClassSortType.TypeEnum)
        Me.JkDataView1.SubFilterColumnIndex = -1
        Me.JkDataView1.SubFilterStr = CType("", Object)
        Me.JkDataView1.TabIndex = 1
        Me.JkDataView1.TopIndex = 0
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'Form3AddSong
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1087, 539)
        Me.Controls.Add(Me.PanelShowList)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.PanelShowMedia)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.StatusStrip2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PanelSearch)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form3AddSong"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form3AddSong"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageSource.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPageSongEnc.ResumeLayout(False)
        Me.TabPageSongEnc.PerformLayout()
        Me.GroupBoxSelectSrcEnc.ResumeLayout(False)
        Me.TabPageOptionOutput.ResumeLayout(False)
        Me.TabPageOptionOutput.PerformLayout()
        Me.PanelEdit.ResumeLayout(False)
        Me.PanelEdit.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.StatusStrip2.ResumeLayout(False)
        Me.StatusStrip2.PerformLayout()
        Me.PanelShowMedia.ResumeLayout(False)
        CType(Me.AxWindowsMediaPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelShowList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelSearch As System.Windows.Forms.Panel
    Friend WithEvents MenuItemOutPutTxt As System.Windows.Forms.Button
    Friend WithEvents ComboBoxPartyFilter As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonCheckFilterHaveSong As System.Windows.Forms.Button
    Friend WithEvents ComboBoxGroupsFilter As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxSingerSpaceIsAlike As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSongJoinAll As System.Windows.Forms.Button
    Friend WithEvents ButtonAlikeSongName As System.Windows.Forms.Button
    Friend WithEvents ComboBoxNdxFilter As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonXorSel As System.Windows.Forms.Button
    Friend WithEvents ButtonUnSel As System.Windows.Forms.Button
    Friend WithEvents ButtonSelAll As System.Windows.Forms.Button
    Friend WithEvents ButtonFilterSub As System.Windows.Forms.Button
    Friend WithEvents ButtonUnFilter As System.Windows.Forms.Button
    Friend WithEvents ButtonFilter As System.Windows.Forms.Button
    Friend WithEvents LabelFilter As System.Windows.Forms.Label
    Friend WithEvents TextBoxFilter As System.Windows.Forms.TextBox
    Friend WithEvents ListBoxFilter As System.Windows.Forms.ListBox
    Friend WithEvents ComboBoxLangFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageSource As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxIsMP3G As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSplitStr As System.Windows.Forms.Label
    Friend WithEvents LabelColumn4 As System.Windows.Forms.Label
    Friend WithEvents LabelColumn3 As System.Windows.Forms.Label
    Friend WithEvents LabelColumn2 As System.Windows.Forms.Label
    Friend WithEvents LabelColumn1 As System.Windows.Forms.Label
    Friend WithEvents ButtonAssay As System.Windows.Forms.Button
    Friend WithEvents CheckBoxIoSearchOption As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonPathIsLangWord As System.Windows.Forms.Button
    Friend WithEvents ButtonFileNameIsSongName As System.Windows.Forms.Button
    Friend WithEvents ButtonFileNameIsNumber As System.Windows.Forms.Button
    Friend WithEvents LabelSourceAddress As System.Windows.Forms.Label
    Friend WithEvents LabelSourceType As System.Windows.Forms.Label
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents TextBoxSource As System.Windows.Forms.TextBox
    Friend WithEvents TabPageSongEnc As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxUseRam As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageOptionOutput As System.Windows.Forms.TabPage
    Friend WithEvents ButtonCheckEdit As System.Windows.Forms.Button
    Friend WithEvents ButtonRunAddSong As System.Windows.Forms.Button
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents LabelEditSingerWarning As System.Windows.Forms.Label
    Friend WithEvents LabelParty As System.Windows.Forms.Label
    Friend WithEvents LabelGroups As System.Windows.Forms.Label
    Friend WithEvents ButtonSingerChange As System.Windows.Forms.Button
    Friend WithEvents Form1ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonSongJoin As System.Windows.Forms.Button
    Friend WithEvents LabelEditSinger2 As System.Windows.Forms.Label
    Friend WithEvents LabelEditSinger1 As System.Windows.Forms.Label
    Friend WithEvents ButtonAutoNumber As System.Windows.Forms.Button
    Friend WithEvents LabelSongNameLength As System.Windows.Forms.Label
    Friend WithEvents Form1LabelEditGender As System.Windows.Forms.Label
    Friend WithEvents ComboBoxNdx As System.Windows.Forms.ComboBox
    Friend WithEvents Form1LabelEditNumber As System.Windows.Forms.Label
    Friend WithEvents Form1LabelEditNdx As System.Windows.Forms.Label
    Friend WithEvents Form1LabelEditLang As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLang As System.Windows.Forms.ComboBox
    Friend WithEvents Form1LabelEditSongName As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelProgress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip2 As System.Windows.Forms.StatusStrip
    Friend WithEvents Form1SongCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Form1SongCountValue As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Form1SongShowCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Form1SongShowCountValue As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelTopIndex As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelTopIndexVal As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Form1SelectSongCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Form1SelectSongCountValue As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelFilePath As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelShowMedia As System.Windows.Forms.Panel
    Friend WithEvents AxWindowsMediaPlayer1 As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents PanelShowList As System.Windows.Forms.Panel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
