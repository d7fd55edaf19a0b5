' Sets up the main form when it loads and saves its settings when it closes. Form1_Load stacks the
' filter controls in one place and reads the first license file. It then restores view options,
' column widths, sort mode, language and the pinyin default from the ini store, and builds the
' sort and language menus with click handlers. ActOk starts False and becomes True only after
' CheckLicense succeeds, and the closing handler saves the ini and singer data only when it is
' True. SetMeText rebuilds the window title from App fields and the disk format, and toggles the
' two transform menu items.
Option Explicit On
Option Strict Off
Imports JkDataView.JkDataViewBase

Partial Public Class Form1Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' While ModuleBase.IsCanClose is False, closing is cancelled outright and nothing is saved.
    ''' </summary>
    Private Sub Form1Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not ModuleBase.IsCanClose Then
            e.Cancel = True
            Exit Sub
        End If
        ' ActOk is True only after Form1_Load passed the license check, so a load that did not
        ' finish leaves the stored settings and singer data untouched.
        If ActOk Then
            Call SaveIni()
            ModuleBase.SingerType.SaveSinger()
        End If
    End Sub

    ''' <summary>
    ''' A 4-menu (S0) or 8-menu (S1) library disables the transform to its own format and enables
    ''' the other one.
    ''' </summary>
    Public Sub SetMeText()
        ' The title is App text, version and Text2 (set from the license text at load), followed
        ' by the localized disk-type label and a format suffix.
        Dim myNewText As String = ""
        myNewText = ModuleBase.App.Text & " " & ModuleBase.App.Version & "   " & ModuleBase.App.Text2
        Dim myOutText As String = myNewText & "     " & ModuleBase.App.Lang("Song Hard disk Type:")
        ' For None only the prompt is appended, and both transform menu items keep whatever
        ' Enabled state they already had.
        Select Case ModuleBase.UdbBase.UdbFormat
            Case ClassUdbSongType.UdbFormatType.None
                myOutText &= " " & ModuleBase.App.Lang("Did not select the destination disk, Please select the.")
            Case ClassUdbSongType.UdbFormatType.SongS0, ClassUdbSongType.UdbFormatType.AppendS0
                myOutText &= " 4 Menu UI"
                Form1MenuTransform4Menu.Enabled = False
                Form1MenuTransform8Menu.Enabled = True
            Case ClassUdbSongType.UdbFormatType.SongS1, ClassUdbSongType.UdbFormatType.AppEndS1
                myOutText &= " 8 Menu UI"
                Form1MenuTransform4Menu.Enabled = True
                Form1MenuTransform8Menu.Enabled = False
        End Select

        Me.Text = myOutText
    End Sub

    ''' <summary>
    ''' Column widths are joined with commas in column order, so widths 120, 80 and 200 give
    ''' "120,80,200", which Form1_Load splits back apart; the check boxes are written as "True" or
    ''' "False".
    ''' </summary>
    Public Sub SaveIni()
        Dim myStr As String = ""
        Dim myNdx As Integer
        For myNdx = 0 To JkDataView1.ColumnCount - 1
            If myStr <> "" Then
                myStr &= ","
            End If
            myStr &= JkDataView1.ColumnWidth(myNdx).ToString()
        Next
        ModuleBase.App.Ini("Settings.JkdataviewColumnWidth") = myStr
        ModuleBase.App.Ini("IsHdHaveNetwork") = CheckBoxIsHdHaveNetwork.Checked.ToString()

        ModuleBase.App.Ini("Form1ViewSearch") = Form1ToolStripMenuItemViewSearch.Checked.ToString()
        ModuleBase.App.Ini("Form1ViewLangNdx") = Form1ToolStripMenuItemViewLangNdx.Checked.ToString()
        ModuleBase.App.Ini("MakeSongDiscDataPath") = ModuleBase.BaseVar.FmMakeSongDiscDataPath
        ModuleBase.App.Ini.SaveFile()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Myndx As Integer
        Dim MyNum As Integer
        Dim ColumnNames() As String

        Dim myColumnSize() As String
        Dim myMainFiles() As String
        Dim MySortNames() As String
        Dim MySortValues() As Integer
        Dim MyItem As ToolStripMenuItem
        Dim MyDefItem As ToolStripMenuItem
        Dim IsFind As Boolean
        ' ActOk stays False until the license check further down succeeds, which keeps the closing
        ' handler from saving.
        ActOk = False
        PanelSongMode.Dock = System.Windows.Forms.DockStyle.Fill
        Form1ListBoxHd.Dock = System.Windows.Forms.DockStyle.Fill
        JkDataView1.Dock = System.Windows.Forms.DockStyle.Fill
        AxWindowsMediaPlayer1.Dock = System.Windows.Forms.DockStyle.Fill
        AxWindowsMediaPlayer1.settings.autoStart = False
        ' The filter text box and the three filter combo boxes below are placed exactly over the
        ' language filter combo box, so all five share one spot on the form.
        TextBoxFilter.Top = ComboBoxLangFilter.Top
        TextBoxFilter.Left = ComboBoxLangFilter.Left

        ComboBoxNdxFilter.Top = ComboBoxLangFilter.Top
        ComboBoxNdxFilter.Left = ComboBoxLangFilter.Left

        ComboBoxPartyFilter.Top = ComboBoxLangFilter.Top
        ComboBoxPartyFilter.Left = ComboBoxLangFilter.Left

        ComboBoxGroupsFilter.Top = ComboBoxLangFilter.Top
        ComboBoxGroupsFilter.Left = ComboBoxLangFilter.Left

        ' Only the first license file in the list is read; its text becomes App.Text2, which the
        ' SetMeText call right after puts into the title.
        myMainFiles = ModuleBase.App.License.LoadLicenseFileList("")
        If myMainFiles.Length > 0 Then
            ModuleBase.App.License.ReadLicenseFile(myMainFiles(0))
            ModuleBase.App.Text2 = ModuleBase.App.License.Text
        End If
        Call SetMeText()
        ' The grid stays hidden while its columns and stored widths are applied and is shown again
        ' at the end of that step.
        JkDataView1.Visible = False

        Dim MyStr As String = ModuleBase.App.Ini("IsHdHaveNetwork")
        If MyStr <> "" Then
            ' An empty value keeps the drive's current setting. CBool throws on text that is not a
            ' boolean. The check box carries the setting, so SaveIni writes it back; the drives
            ' were listed before it was known.
            CheckBoxIsHdHaveNetwork.Checked = CBool(MyStr)
            ModuleBase.App.Drive.GetDrives()
        End If
        ' Convert.ToBoolean throws on text other than True or False, in any case and with
        ' surrounding spaces.
        MyStr = ModuleBase.App.Ini("Form1ViewSearch")
        If MyStr <> "" Then
            Form1ToolStripMenuItemViewSearch.Checked = Convert.ToBoolean(MyStr)
        End If
        MyStr = ModuleBase.App.Ini("Form1ViewLangNdx").Trim()
        If MyStr <> "" Then
            Form1ToolStripMenuItemViewLangNdx.Checked = Convert.ToBoolean(ModuleBase.App.Ini("Form1ViewLangNdx"))
        End If


        ' Every column is added as a string column, in the order GetColumnNames returns the names.
        ColumnNames = ModuleBase.ColumnData.GetColumnNames()
        If ColumnNames.Length > 0 Then
            For Myndx = 0 To ColumnNames.Length - 1
                Call JkDataView1.ColumnAdd(ColumnNames(Myndx), TypeCode.String, "", Nothing)
            Next
        End If

        ModuleBase.BaseVar.FmMakeSongDiscDataPath = ModuleBase.App.Ini("MakeSongDiscDataPath")

        MyStr = ModuleBase.App.Ini("Settings.JkdataviewColumnWidth")
        If MyStr <> "" Then
            myColumnSize = MyStr.Split(","c)
            ' Only as many widths as the grid has columns are applied: with five stored widths and
            ' three columns, indexes 0 to 2 are set and the rest are ignored. Any entry that is
            ' not numeric leaves that column's width unchanged.
            Myndx = myColumnSize.Length - 1
            If Myndx > JkDataView1.ColumnCount - 1 Then
                Myndx = JkDataView1.ColumnCount - 1
            End If
            For MyNum = 0 To Myndx
                myColumnSize(MyNum) = myColumnSize(MyNum).Trim()
                If IsNumeric(myColumnSize(MyNum)) Then
                    JkDataView1.ColumnWidth(MyNum) = Convert.ToInt32(myColumnSize(MyNum), 10)
                End If
            Next
        End If
        JkDataView1.Visible = True

        MyItem = New ToolStripMenuItem
        MyDefItem = New ToolStripMenuItem
        IsFind = False
        ' The stored sort name is upper-cased and compared with each name from GetSortNames; an
        ' empty key falls back to the grid's current SortStr.
        MyStr = ModuleBase.App.Ini("SortTypeStr").Trim().ToUpper()
        If MyStr = "" Then
            MyStr = JkDataView1.SortStr
        End If
        MySortNames = JkDataView1.GetSortNames
        MySortValues = JkDataView1.GetSortValues
        IsFind = False
        For Myndx = 0 To MySortNames.Length - 1
            MyItem = CType(Form1MenuSetupSortMode.DropDownItems.Add(MySortNames(Myndx)), ToolStripMenuItem)
            MyItem.Name = MySortNames(Myndx)
            MyItem.Tag = MySortValues(Myndx)
            ' A match checks that item and sets the grid's sort, while the item named TW_Stroke
            ' (in any case) is kept as the fallback.
            If MySortNames(Myndx) = MyStr Then
                IsFind = True
                MyItem.Checked = True
                JkDataView1.SortValue = CType(MySortValues(Myndx), JkDataView.ClassSortType.TypeEnum)
            End If
            If MyItem.Name.ToUpper() = "TW_Stroke".ToUpper() Then
                MyDefItem = MyItem
            End If
            AddHandler MyItem.Click, AddressOf Form1MenuSetupSortMode_Click
        Next
        ' With no match, the fallback item is checked and its Tag value is applied to the grid,
        ' BaseVar.BaseSort and InputSelectList. If no item was named TW_Stroke, MyDefItem is still
        ' the unattached item created above; its Tag is Nothing, so CInt gives 0.
        If Not IsFind Then
            MyDefItem.Checked = True
            JkDataView1.SortValue = CType(CInt(MyDefItem.Tag), JkDataView.ClassSortType.TypeEnum)
            ModuleBase.BaseVar.BaseSort.Type = JkDataView1.SortValue
            InputSelectList.Items.SortValue = ModuleBase.BaseVar.BaseSort.Type
        End If

        ' With no stored language, the installed UI culture's LCID chooses the label: 1028, 3076
        ' and 5124 give the traditional label, 4100 and 2052 the simplified one, and any other
        ' value English.
        MyStr = ModuleBase.App.Ini("Language").Trim()
        If MyStr = "" Then
            Select Case My.Computer.Info.InstalledUICulture.LCID
                Case 1028
                    MyStr = "TW-繁體中文"
                Case 3076
                    MyStr = "TW-繁體中文"
                Case 5124
                    MyStr = "TW-繁體中文"
                Case 4100
                    MyStr = "CN-简体中文"
                Case 2052
                    MyStr = "CN-简体中文"
                Case Else
                    MyStr = "EN-English"
            End Select
        End If
        IsFind = False
        ' One menu item is added for each language file, and the item whose text equals the chosen
        ' label is checked and applied through ChangeLang. Otherwise the EN-English item is used,
        ' and with no language files no items are added and ChangeLang is never called.
        If ModuleBase.App.Lang.FileCount > 0 Then
            For Myndx = 0 To ModuleBase.App.Lang.FileCount - 1
                MyItem = CType(Form1MenuSetupLang.DropDownItems.Add(ModuleBase.App.Lang.MessFileText(Myndx)), ToolStripMenuItem)
                MyItem.Name = ModuleBase.App.Lang.MessFileText(Myndx)
                If ModuleBase.App.Lang.MessFileText(Myndx) = MyStr Then
                    MyItem.Checked = True
                    IsFind = True
                    Call ChangeLang(MyItem.Text)
                End If
                If MyItem.Name = "EN-English" Then
                    MyDefItem = MyItem
                End If
                AddHandler MyItem.Click, AddressOf Form1MenuSetupLang_Click
            Next
            If Not IsFind Then
                MyDefItem.Checked = True
                Call ChangeLang(MyDefItem.Text)
            End If
        End If

        ' These strings are read after ChangeLang, so they come from the language just applied.
        Me.HaveUpDateStr = ModuleBase.App.Lang("HaveUpDate")
        CheckAutoUpdate.Start()
        ModuleBase.AboutFm.SetFormTitle = ModuleBase.App.Lang("AboutTitle")

        ' Any stored value other than CN, including an empty one, selects the TW pinyin default.
        MyStr = ModuleBase.App.Ini("DefaultPinyin").Trim().ToUpper()
        If MyStr = "CN" Then
            ToolStripMenuItemDefPinyinCn.Checked = True
            ToolStripMenuItemDefPinyinTw.Checked = False
            ModuleBase.BaseVar.PinyinIsCn = True
        Else
            ToolStripMenuItemDefPinyinCn.Checked = False
            ToolStripMenuItemDefPinyinTw.Checked = True
            ModuleBase.BaseVar.PinyinIsCn = False
        End If

        ' A failed CheckLicense ends the application at once, with ActOk still False.
        If Not CheckLicense() Then
            End
        Else
            If Not ModuleBase.App.License.IsSetProtect Then
                CheckBoxProtect.Visible = False
            Else
                CheckBoxProtect.Visible = True
            End If
            ActOk = True
        End If

        ' A license DefPinyin of PINYINTW or PINYINCN overrides the ini choice and disables both
        ' menu items so the user cannot change it; any other non-empty value leaves them as set
        ' above.
        If ModuleBase.App.License.DefPinyin <> "" Then
            If ModuleBase.App.License.DefPinyin.ToUpper() = "PINYINTW" Then
                ToolStripMenuItemDefPinyinCn.Checked = False
                ToolStripMenuItemDefPinyinTw.Checked = True
                ModuleBase.BaseVar.PinyinIsCn = False
                ToolStripMenuItemDefPinyinCn.Enabled = False
                ToolStripMenuItemDefPinyinTw.Enabled = False
            ElseIf ModuleBase.App.License.DefPinyin.ToUpper() = "PINYINCN" Then
                ToolStripMenuItemDefPinyinCn.Checked = True
                ToolStripMenuItemDefPinyinTw.Checked = False
                ModuleBase.BaseVar.PinyinIsCn = True
                ToolStripMenuItemDefPinyinCn.Enabled = False
                ToolStripMenuItemDefPinyinTw.Enabled = False
            End If
        End If
    End Sub



End Class
