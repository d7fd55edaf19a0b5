' Menu, list and licensing handlers for the main form: a start-up license password check and a
' registry-backed key check, sort-mode and language switching, select-all, invert and
' clear-selection commands, and the drive list. ChangeLang is the hub: it stores the chosen
' language, rebuilds the drive text through ChangeHdListLang, relabels controls on this form and
' on JoinSongFm, FmMakeSongDisc, FmSelectHdFormat and AddSongFm, and refills every
' language-dependent combo and list box while keeping earlier selections where it can.
' FilterIndexs and AddSongFm.AssayId are filled in step with the translated column lists, so each
' list position maps back to a data column index. JkDataView1 events update the count and position
' labels, and the FormEnabled property gates selection updates through IsShowSongListRun.
Imports PrileZa.ModuleBase
Imports PrileZa.FileDir
Imports PrileZa.ModuleBase.BaseVar
Imports PrileZa.ConstVar

Partial Public Class Form1Main
    Inherits System.Windows.Forms.Form

    '顯示列表進行中
    '資料表有效的欄位名
    '全選動作完成

    ''' <summary>
    ''' 檢查使用許可
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CheckLicense() As Boolean
        ' Returns True only when a license is accepted; every rejected path either ends the
        ' process or returns False.
        Dim Lics() As String
        Dim Ok As Boolean = False
        Dim Pass As Boolean

        '讀入授權檔
        Lics = App.License.LoadLicenseFileList("")
        ' Without any license file the message is shown and End stops the whole application, so
        ' the method never returns in that case.
        If App.License.IsHaveLicenseFile = False Then
            '找不到授權檔
            MessageBox.Show(App.Lang("Could not find the license files") & vbCrLf & vbCrLf & App.Lang("Please contact your program tenderer", "Obtains the license files"), App.Lang("Could not find the license files"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        Else
            '授權檔OK
            Dim InStr1 As Integer
            Dim Index As Integer
            InStr1 = 0
            ' A password prompt is needed when the loaded license has a password or when there are
            ' several license files to choose between; a single file with no password is accepted
            ' without asking.
            If App.License.Password <> "" OrElse Lics.Length > 1 Then
                Pass = True
            Else
                Pass = False
            End If
            If Pass = True Then
                Dim frm As FormInputKey

                frm = New FormInputKey

                ' The serial label and box are blanked because this dialog is reused here only for
                ' a password.
                frm.SetFormTitle = App.Lang("Please input the password?")
                frm.SetLabelSn = ""
                frm.SetTextBoxSn = ""
                frm.SetLabelKey = App.Lang("Please input the password?")
                frm.SetTextBoxKey = ""
                frm.SetButtonAbout = App.Lang("AboutTitle")
                frm.SetButtonOk = App.Lang("Confirm")
                frm.SetButtonCancel = App.Lang("End")

                frm.SetAboutForm = AboutFm
                ' The loop runs until a password matches; cancelling the dialog ends the
                ' application.
                While Ok = False
                    If frm.ShowDialog() = DialogResult.OK Then

                        ' With several files, each one is loaded in turn and the trimmed input is
                        ' compared case-insensitively against its password; the first match wins
                        ' and its data stays loaded.
                        For Index = 0 To Lics.Length - 1
                            If Lics.Length > 1 Then
                                ' With only one entry no file is re-read, so the comparison uses
                                ' the license data already current.
                                App.License.ReadLicenseFile(Lics(Index))
                            End If
                            If frm.SetTextBoxKey.Trim.ToUpper() = App.License.Password.ToUpper() Then
                                App.Text2 = App.License.Text
                                SetMeText()
                                ' The matching license's text and EncCode are copied out so the
                                ' title and the database layer use that license.
                                UdbBase.EncCode = App.License.EncCode
                                Ok = True
                                Exit While
                            End If
                        Next
                        ' Reached only when no file matched; the title and label change to an
                        ' error prompt before the dialog is shown again.
                        frm.SetFormTitle = App.Lang("Input error, please input again!")
                        frm.SetLabelKey = App.Lang("Input error, please input again!")
                        ' InStr1 counts failed attempts: it becomes 4 on the fourth wrong
                        ' password, 4 > 3 is true, and the program ends, so four tries are
                        ' allowed.
                        InStr1 = InStr1 + 1
                        If InStr1 > 3 Then
                            End
                        End If
                    Else
                        End
                    End If
                End While
            Else
                ' Covers the no-prompt case; if the list is empty here, Ok stays False and the
                ' caller receives False.
                If Lics.Length = 1 AndAlso App.License.Password = "" Then
                    App.Text2 = App.License.Text
                    SetMeText()
                    UdbBase.EncCode = App.License.EncCode
                    Ok = True
                End If
            End If
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' 排序方式切換
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1MenuSetupSortMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Index As Integer
        Dim ItemR As ToolStripMenuItem
        Dim ItemN As Integer


        ' Clears every check mark first so exactly one sort item ends up checked, acting like a
        ' radio group.
        For Index = 0 To Form1MenuSetupSortMode.DropDownItems.Count - 1
            ItemR = Form1MenuSetupSortMode.DropDownItems(Index)
            ItemR.Checked = False
        Next

        ItemR = sender
        ItemR.Checked = True
        ' The menu item's Name must equal one of JkDataView1's sort names; IndexOf gives -1 when
        ' it does not, and then only the check mark changes.
        ItemN = Array.IndexOf(JkDataView1.GetSortNames(), ItemR.Name)
        '找出資料名
        If ItemN >= 0 Then
            ' Sort names and sort values are parallel arrays, so the same index gives the matching
            ' value.
            JkDataView1.SortValue = JkDataView1.GetSortValues(ItemN)
            ' 記錄排序條件
            App.Ini("SortTypeStr") = ItemR.Name

            ' The same sort value is copied to BaseSort.Type and to InputSelectList so the other
            ' lists sort the same way as the main view.
            BaseVar.BaseSort.Type = JkDataView1.SortValue

            InputSelectList.Items.SortValue = BaseVar.BaseSort.Type

        End If
    End Sub

    ''' <summary>
    ''' Reapplies every language-dependent text in the main form and its child forms; TmpLang is the
    ''' language name taken from the menu item text.
    ''' </summary>
    Private Sub ChangeLang(ByVal TmpLang As String)
        Dim LineNum As String
        Dim Index As Integer
        Dim Index2 As Integer
        Dim MyImageFileName As String = ""
        Dim ImageName As String


        Dim tmpList() As String
        Dim ShowList() As String

        Dim Select1 As Integer

        Dim Tmp As Integer

        Dim tmpColumnS() As String
        Dim Items1() As String

        ' An empty TmpLang keeps the current language and does not touch the ini, but everything
        ' below still runs, so ChangeLang("") just refreshes all texts.
        If TmpLang <> "" Then
            '記錄變換的語言
            App.Lang.SetLang = TmpLang
            '記錄變換的語言
            App.Ini("Language") = TmpLang
        End If

        '變更搜尋列表連動更新
        ChangeHdListLang()

        '改變所有控件的語言
        App.Lang.ChangeControlLang(Me, ToolTip1)
        ' Child forms are relabelled here too, each with its own ToolTip, since they are shown
        ' later without a refresh of their own.
        App.Lang.ChangeControlLang(JoinSongFm, JoinSongFm.ToolTip1)
        App.Lang.ChangeControlLang(BaseVar.FmMakeSongDisc, BaseVar.FmMakeSongDisc.ToolTip1)
        App.Lang.ChangeControlLang(BaseVar.FmSelectHdFormat, BaseVar.FmSelectHdFormat.ToolTip1)

        ' Menu images come from an Image subfolder of the language folder, with file names read
        ' from the language table, so each language can ship its own pictures.
        MyImageFileName = App.AddPath(App.LangPath & "Image")

        '第四階選單的圖片
        ImageName = MyImageFileName & App.Lang("Menu4Image")
        BaseVar.FmSelectHdFormat.PictureBoxMenu4.BackgroundImage = System.Drawing.Image.FromFile(ImageName)
        '第八階選單的圖片
        ImageName = MyImageFileName & App.Lang("Menu8Image")
        BaseVar.FmSelectHdFormat.PictureBoxMenu8.BackgroundImage = System.Drawing.Image.FromFile(ImageName)

        ' 變更曲種
        Select1 = ComboBoxGender.SelectedIndex
        ' The song type names are translated by ColumnS and the translated list fills both gender
        ' combo boxes in the same order.
        ShowList = UdbBase.SongType.GetSongKeyNames()

        Index2 = ShowList.Length - 1
        ComboBoxGender.Items.Clear()
        AddSongFm.ComboBoxGender.Items.Clear()

        tmpColumnS = App.Lang.ColumnS(ShowList)
        For Index = 0 To Index2
            LineNum = tmpColumnS(Index)

            ComboBoxGender.Items.Add(LineNum)
            AddSongFm.ComboBoxGender.Items.Add(LineNum)

        Next
        ' The earlier selection is restored by position, which works because the item order does
        ' not depend on the language.
        If Select1 > -1 Then
            ComboBoxGender.SelectedIndex = Select1
        End If

        '關於視窗
        AboutFm.SetFormTitle = App.Lang("AboutTitle")

        ' Filter lists and their index maps are cleared together, so if the view has no columns
        ' all stay empty instead of mismatched.
        FilterIndexs.Clear()
        ListBoxFilter.Items.Clear()
        AddSongFm.ListBoxFilter.Items.Clear()
        AddSongFm.ComboBoxColumn1.Items.Clear()
        AddSongFm.ComboBoxColumn2.Items.Clear()
        AddSongFm.ComboBoxColumn3.Items.Clear()
        AddSongFm.ComboBoxColumn4.Items.Clear()

        AddSongFm.AssayId.Clear()

        '搜尋類型
        If JkDataView1.ColumnCount > 0 Then
            ' 改變搜尋條件的語言
            Items1 = App.Lang.ColumnS(JkDataView1.ColumnNames)
            ' Fifteen filter entries are built in a fixed order, and FilterIndexs records each
            ' entry's source column, e.g. list position 0 maps to column 1 and position 14 maps to
            ' column 0.
            ReDim tmpList(14)
            tmpList(0) = Items1(1) : FilterIndexs.Add(1)
            tmpList(1) = Items1(7) : FilterIndexs.Add(7)
            tmpList(2) = Items1(8) : FilterIndexs.Add(8)
            tmpList(3) = Items1(4) : FilterIndexs.Add(4)
            tmpList(4) = Items1(6) : FilterIndexs.Add(6)
            tmpList(5) = Items1(15) : FilterIndexs.Add(15)
            tmpList(6) = Items1(17) : FilterIndexs.Add(17)
            tmpList(7) = Items1(9) : FilterIndexs.Add(9)
            tmpList(8) = Items1(13) : FilterIndexs.Add(13)
            tmpList(9) = Items1(23) : FilterIndexs.Add(23)
            tmpList(10) = Items1(20) : FilterIndexs.Add(20)
            tmpList(11) = Items1(18) : FilterIndexs.Add(18)
            tmpList(12) = Items1(19) : FilterIndexs.Add(19)
            tmpList(13) = Items1(21) : FilterIndexs.Add(21)
            tmpList(14) = Items1(0) : FilterIndexs.Add(0)

            ListBoxFilter.Items.AddRange(tmpList)
            AddSongFm.ListBoxFilter.Items.AddRange(tmpList)

            ' Six field choices for AddSongFm's four column combos, with AssayId holding the
            ' column index of each position, e.g. position 5 maps to column 2.
            ReDim tmpList(5)
            tmpList(0) = Items1(1) : AddSongFm.AssayId.Add(1)
            tmpList(1) = Items1(7) : AddSongFm.AssayId.Add(7)
            tmpList(2) = Items1(9) : AddSongFm.AssayId.Add(9)
            tmpList(3) = Items1(4) : AddSongFm.AssayId.Add(4)
            tmpList(4) = Items1(6) : AddSongFm.AssayId.Add(6)
            tmpList(5) = Items1(2) : AddSongFm.AssayId.Add(2)

            AddSongFm.ComboBoxColumn1.Items.AddRange(tmpList)
            AddSongFm.ComboBoxColumn2.Items.AddRange(tmpList)
            AddSongFm.ComboBoxColumn3.Items.AddRange(tmpList)
            AddSongFm.ComboBoxColumn4.Items.AddRange(tmpList)
        End If

        ' 變更「語系.csv」使用語系設定
        '變更「語系ID.csv」文件名
        LangNdx = New ClassLangNdx(App.LangPath & App.Lang("Lang ID FileName"), App.LangPath & App.Lang("Ndx ID FileName"))

        ' Selections are saved before the lists are cleared so they can be put back after
        ' refilling.
        Tmp = ComboBoxLang.SelectedIndex
        Index2 = ComboBoxNdx.SelectedIndex
        ComboBoxLang.Items.Clear()
        AddSongFm.ComboBoxLang.Items.Clear()
        ComboBoxLangFilter.Items.Clear()
        AddSongFm.ComboBoxLangFilter.Items.Clear()

        Items1 = LangNdx.Lang.GetAllStr()
        If Items1.Length > 0 Then
            ComboBoxLang.Items.AddRange(Items1)
            ' The test also lets -1 through, which leaves ComboBoxLang with no selection when it
            ' had none before.
            If Tmp >= -1 Then
                ComboBoxLang.SelectedIndex = Tmp
            End If
            If Index2 > -1 Then
                ' ComboBoxNdx is not cleared or refilled here; only its earlier selection index is
                ' reapplied.
                ComboBoxNdx.SelectedIndex = Index2
            End If
            AddSongFm.ComboBoxLang.Items.AddRange(Items1)
            ComboBoxLangFilter.Items.AddRange(Items1)
            AddSongFm.ComboBoxLangFilter.Items.AddRange(Items1)

            ComboBoxNdxFilter.Items.Clear()
            AddSongFm.ComboBoxNdxFilter.Items.Clear()
            ' The filter combos use GetAllStr(-1), while the main language combos use GetAllStr()
            ' with no argument.
            Items1 = LangNdx.Ndx.GetAllStr(-1)
            ComboBoxNdxFilter.Items.AddRange(Items1)
            AddSongFm.ComboBoxNdxFilter.Items.AddRange(Items1)
        End If

        ' Groups and party names use the same two-file ClassLangNdx layout as the language and
        ' index lists and are refreshed the same way.
        UdbBase.GroupsParty = New ClassLangNdx(App.LangPath & App.Lang("Groups ID FileName"), App.LangPath & App.Lang("Party ID FileName"))

        Tmp = ComboBoxGroups.SelectedIndex
        Index2 = ComboBoxParty.SelectedIndex
        ComboBoxGroups.Items.Clear()
        AddSongFm.ComboBoxGroups.Items.Clear()
        ComboBoxGroupsFilter.Items.Clear()
        AddSongFm.ComboBoxGroupsFilter.Items.Clear()

        Items1 = UdbBase.GroupsParty.Lang.GetAllStr()
        If Items1.Length > 0 Then
            ComboBoxGroups.Items.AddRange(Items1)
            If Tmp >= -1 Then
                ComboBoxGroups.SelectedIndex = Tmp
            End If
            If Index2 > -1 Then
                ComboBoxParty.SelectedIndex = Index2
            End If
            AddSongFm.ComboBoxGroups.Items.AddRange(Items1)
            ComboBoxGroupsFilter.Items.AddRange(Items1)
            AddSongFm.ComboBoxGroupsFilter.Items.AddRange(Items1)

            ComboBoxPartyFilter.Items.Clear()
            AddSongFm.ComboBoxPartyFilter.Items.Clear()
            Items1 = UdbBase.GroupsParty.Ndx.GetAllStr(-1)
            ComboBoxPartyFilter.Items.AddRange(Items1)
            AddSongFm.ComboBoxPartyFilter.Items.AddRange(Items1)
        End If

        '變更國家名稱
        UdbBase.SingerData.AttrBase.CountryIdFilePath = App.LangPath & App.Lang("Country FileName")
        ' The gender texts are translated and stored back on AttrBase, so later readers of
        ' GenderShowText get the current language.
        UdbBase.SingerData.AttrBase.GenderShowText = App.Lang.ColumnS(UdbBase.SingerData.AttrBase.GetGenderTexts())
        Items1 = App.Lang.ColumnS(UdbBase.SingerData.AttrBase.GetCountryTexts())
        ' The singer gender and country combos are all refilled only when the translated country
        ' list is not empty.
        If Items1.Length > 0 Then
            With ComboBoxSinger1Gender
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(UdbBase.SingerData.AttrBase.GenderShowText)
                ' A saved selection is kept only while it is within range; otherwise the first
                ' item is chosen, e.g. a saved index 3 with GenderCount 2 becomes 0.
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.GenderCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            With ComboBoxSinger2Gender
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(UdbBase.SingerData.AttrBase.GenderShowText)
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.GenderCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            With ComboBoxSinger1Country
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(Items1)
                ' Same range rule as the gender combos, checked against CountryCount.
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.CountryCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            With ComboBoxSinger2Country
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(Items1)
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.CountryCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            ' AddSongFm's singer combos get the same refill and range rule, so both forms offer
            ' identical choices.
            With AddSongFm.ComboBoxSinger1Gender
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(UdbBase.SingerData.AttrBase.GenderShowText)
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.GenderCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            With AddSongFm.ComboBoxSinger2Gender
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(UdbBase.SingerData.AttrBase.GenderShowText)
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.GenderCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            With AddSongFm.ComboBoxSinger1Country
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(Items1)
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.CountryCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With

            With AddSongFm.ComboBoxSinger2Country
                Select1 = .SelectedIndex
                .Items.Clear()
                .Items.AddRange(Items1)
                If Select1 > -1 AndAlso Select1 < UdbBase.SingerData.AttrBase.CountryCount Then
                    .SelectedIndex = Select1
                Else
                    .SelectedIndex = 0
                End If
            End With
        End If
        ' The ini is saved only when ActOk is set, so a language change made before ActOk is set
        ' is not written by SaveIni here.
        If ActOk Then
            '記下Ini
            SaveIni()
        End If

        '顯示標題
        SetMeText()
    End Sub

    ''' <summary>
    ''' 文字串顯示在目前選擇硬碟的列表
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeHdListLang()
        ' Builds one fixed-width text line per drive and stores it in App.Drive.DriveText, so list
        ' positions match drive indexes.
        Form1ListBoxHd.Items.Clear()

        Dim Item1 As Integer
        Dim Line1 As String = ""

        For Item1 = 0 To App.Drive.DriveCount - 1
            ' 變更硬碟型態的語言
            Line1 = App.Lang(App.Drive.Data(Item1).DriveType)

            ' 使硬碟型態名稱佔 10 + 1 + 1 (TC補空格) 的字元數
            If System.Text.Encoding.Default.GetByteCount(Line1) < 12 Then
                ' Width is measured in bytes of the system default encoding, so a double-byte
                ' character takes two columns; a type name of 5 bytes gets 7 spaces to reach 12.
                Line1 = Line1 & Space(12 - System.Text.Encoding.Default.GetByteCount(Line1))
            End If

            ' 將硬碟型態名稱、磁碟機代號、總大小、可用空間全部串接起來
            Line1 = Line1 & " " & App.Drive.Data(Item1).Name & " "
            ' Total and free sizes are right-aligned in 9-byte fields, e.g. a 5-byte size string
            ' is preceded by 4 spaces.
            Line1 = Line1 & Space(9 - System.Text.Encoding.Default.GetByteCount(App.Drive.Data(Item1).TotalSizeStr)) & App.Drive.Data(Item1).TotalSizeStr
            Line1 = Line1 & Space(9 - System.Text.Encoding.Default.GetByteCount(App.Drive.Data(Item1).TotalFreeSpaceStr)) & App.Drive.Data(Item1).TotalFreeSpaceStr

            Line1 = Line1 & " " & App.Drive.Data(Item1).VolumeLabel
            ' The finished line is stored back on App.Drive and the whole array is added to the
            ' list box at once after the loop.
            App.Drive.DriveText(Item1) = Line1
        Next

        '放入選單
        Form1ListBoxHd.Items.AddRange(App.Drive.DriveText)

    End Sub

    ''' <summary>
    ''' 語言選單
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1MenuSetupLang_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ItemC As Integer
        Dim Index As Integer
        Dim ItemR As ToolStripMenuItem

        ' The language menu works like the sort menu: only the clicked item stays checked.
        ItemC = Form1MenuSetupLang.DropDownItems.Count - 1
        For Index = 0 To ItemC
            ItemR = Form1MenuSetupLang.DropDownItems(Index)
            ItemR.Checked = False
        Next
        ItemR = sender
        ItemR.Checked = True
        ' The item's Text is passed as the language name, so menu captions must match the names
        ' the language table accepts.
        ChangeLang(ItemR.Text)
    End Sub

    ''' <summary>
    ''' 全選
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1MenuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuEditSelectAll.Click
        JkDataView1.SelectedAll()
    End Sub

    ''' <summary>
    ''' 反選
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1MenuEditXorSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuEditXorSelectAll.Click
        JkDataView1.SelectedReverse(True)
    End Sub

    Private Sub Form1MenuEditNoSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuEditNoSelect.Click
        JkDataView1.SelectedClear()
    End Sub

    ''' <summary>
    ''' Switching this turns the menu, the four panels and IsShowSongListRun on or off together, so
    ''' while it is False selection changes do not update the counts.
    ''' </summary>
    Private Property FormEnabled() As Boolean
        Get
            Return _FormEnabled
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                Form1Menu.Enabled = False
                PanelSearch.Enabled = False
                PanelShowList.Enabled = False
                PanelShowMediaPlay.Enabled = False
                Panel2.Enabled = False
                IsShowSongListRun = False
                _FormEnabled = False
            Else
                Form1Menu.Enabled = True
                PanelSearch.Enabled = True
                PanelShowList.Enabled = True
                PanelShowMediaPlay.Enabled = True
                Panel2.Enabled = True
                IsShowSongListRun = True
                _FormEnabled = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' 更新目前列表資料總數
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="NewAllCount"></param>
    ''' <remarks></remarks>
    Private Sub JkDataView1_OnRowAllCountChange(ByVal Sender As Object, ByVal NewAllCount As Integer) Handles JkDataView1.OnRowAllCountChange
        ' Both count handlers read the current value back from JkDataView1 and ignore the event
        ' argument.
        Form1SongCountValue.Text = JkDataView1.RowAllCount()
    End Sub

    Private Sub JkDataView1_OnRowCountChange(ByVal Sender As Object, ByVal NewCount As Integer) Handles JkDataView1.OnRowCountChange
        Form1SongShowCountValue.Text = JkDataView1.RowCount()
    End Sub

    ''' <summary>
    ''' 選擇數改變要執行的主程式
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub JkDataView1_OnSelectChange(ByVal Sender As Object, ByVal SelectIndex As Integer) Handles JkDataView1.OnSelectChange
        ' Selection updates are skipped while IsShowSongListRun is False, such as while
        ' FormEnabled is False.
        If IsShowSongListRun Then
            ' 顯示目前選擇數量
            IsEditTextBox = False
            Form1SelectSongCountValue.Text = JkDataView1.SelectedCount
            CheckEditEnable()
            IsEditTextBox = True

        End If
    End Sub

    Private Sub JkDataView1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JkDataView1.Load

    End Sub

    ''' <summary>
    ''' 改變顯示範圍起始列
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="TmpTopIndex"></param>
    ''' <remarks></remarks>
    Private Sub JkDataView1_OnTopIndexChange(ByVal sender As Object, ByVal TmpTopIndex As Integer) Handles JkDataView1.OnTopIndexChange
        ' Shows the first visible row index in the status bar.
        ToolStripStatusLabelTopIndexVal.Text = JkDataView1.TopIndex
    End Sub

    Private Sub JkDataView1_OnVScrollChange(ByVal sender As Object, ByVal VscrollIndex As Integer) Handles JkDataView1.OnVScrollChange
    End Sub

    Private Sub Form1MenuItemAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1MenuItemAbout.Click
        ' About and add-song dialogs are modal; the add-song form is owned by this form.
        AboutFm.ShowDialog()
    End Sub

    Private Sub Form1ToolStripMenuItemAddSong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1ToolStripMenuItemAddSong.Click
        AddSongFm.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Reads a stored key from a registry subkey under the current user, checks it, and keeps
    ''' prompting until a valid key is entered; with TmpReInput True the stored key is not tried and
    ''' the prompt appears at once.
    ''' </summary>
    Private Sub CheckKey(Optional ByVal TmpReInput As Boolean = False)
        ' 取回安全碼
        Dim SnString As String = ""
        ' 設定ini檔OBJ
        Dim IniReg As ClassRegKey


        IniReg = New ClassRegKey
        IniReg.SubKey = "HKEY_CURRENT_USER\Software\EVMETOR\EvmeTor New HD Tools"

        ' A missing subkey is created; a Key value that is not a string is deleted so it cannot be
        ' read as a key; otherwise it becomes the starting key.
        If Not IniReg.IsHaveRegKey Then
            IniReg.AddSubKey()
        Else
            If IniReg.ReadData("Key") <> ClassRegKey.RegKeyMess.Is_String Then
                IniReg.DelData("Key")
            Else
                SnString = IniReg.ReadString
            End If
        End If


        ' The input box is relabelled each time so it follows the current language.
        CpuKey.InputBox.SetFormTitle = App.Lang("InputKey")
        CpuKey.InputBox.SetLabelSn = App.Lang("Serial")
        CpuKey.InputBox.SetLabelKey = App.Lang("InputKey")
        CpuKey.InputBox.SetButtonAbout = App.Lang("AboutTitle")
        CpuKey.InputBox.SetButtonOk = App.Lang("Confirm")
        CpuKey.InputBox.SetButtonCancel = App.Lang("End")

        CpuKey.InputBox.SetAboutForm = AboutFm

        Dim ok As Boolean = False
        ' 取得user輸入的安全碼
        CpuKey.UserInKey = SnString
        If Not TmpReInput Then
            ok = CheckKeyValue(CpuKey.CheckKey)
        End If

        ' The loop only ends when CheckKeyValue returns True; a dialog result other than OK just
        ' loops to show the prompt again.
        While ok = False
            If CpuKey.UserInputKey(Nothing) = System.Windows.Forms.DialogResult.OK Then
                ' 檢查輸入的密碼是否正確
                ok = CheckKeyValue(CpuKey.CheckKey)
            End If
        End While
        If ok Then
            ' The registry is written only when the accepted key differs from the stored one,
            ' which avoids rewriting on every start.
            If SnString <> CpuKey.UserInKey Then
                ' 記錄輸入密碼
                IniReg.WriteData("Key", CpuKey.UserInKey)
            End If
        End If

    End Sub

    ''' <summary>
    ''' 檢查密碼
    ''' </summary>
    ''' <param name="TmpValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckKeyValue(ByVal TmpValue As Integer) As Boolean
        ' Accepts only result codes 0, 9, 10, 11 and 12: e.g. 9 gives True, 3 gives False, and any
        ' negative code gives False without entering the Select.
        Dim Ok As Boolean = False
        If TmpValue > -1 Then
            Ok = True
            Select Case TmpValue
                Case 0
                Case 9
                Case 10
                Case 11
                Case 12
                Case Else
                    ' Assigning 0 to a Boolean makes it False.
                    Ok = 0
            End Select
        End If
        Return Ok
    End Function
    ''' <summary>
    ''' 執行硬碟資料更新
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1ButtonHdReNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1ButtonHdReNew.Click
        ' The form is disabled while drives are re-enumerated so the list cannot be used
        ' mid-refresh, then the drive texts are rebuilt.
        Me.Enabled = False
        App.Drive.GetDrives()
        ChangeHdListLang()
        Me.Enabled = True
    End Sub

    Private Sub Form1CheckBoxIsHdHaveNetwork_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxIsHdHaveNetwork.CheckedChanged
        ' The setting is stored in the ini as "True" or "False", applied to the drive list, and
        ' the drive list is refreshed through the button's click handler.
        App.Ini("IsHdHaveNetwork") = CType(sender, CheckBox).Checked.ToString
        App.Drive.IsHaveNetWork = CType(sender, CheckBox).Checked
        Form1ButtonHdReNew.PerformClick()
    End Sub

    Private Sub Form1ListBoxHd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Form1ListBoxHd.SelectedIndexChanged
        ' Each drive list selection change reloads the database through LoadUdb.
        LoadUdb()
    End Sub
End Class
