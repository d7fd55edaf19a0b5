' Provides the attribute-editing side of the style editor form. A control chosen in
' ComboBoxUseControl has its bounds copied into the Mouse selection state, scaled by
' ViewPrint.ViewZoom. ShowAttrib then rebuilds ListViewAttrib from the child elements of that
' control's XmlElement. Selecting a row places an inline editor over the value cell, and a change
' in the combo editor is written back to SelData.ControlAttrib and to the control through
' ChangeAttrib before the view is redrawn. SelData carries the selected control index and
' attribute index between handlers, and IsAttribChange is cleared while editors are filled so
' those changes are not written back.
Imports System.Xml

Partial Public Class FormStyleEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 检测选择的那个控件，保存到Mouse类中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckSelUseControl()
        ' The combo index is used directly as an index into ViewPrint.Controls, so both
        ' collections must stay in the same order; the Delete key handler removes from both at the
        ' same position to keep this true.
        Dim Index As Integer = ComboBoxUseControl.SelectedIndex

        '在联动模板类中选择了一个控件，修改鼠标属性
        Mouse.ActType = ClassMouse.ActTypeEnum.None
        ToolStripButtonUp.Enabled = False
        ToolStripButtonDown.Enabled = False

        If Index > -1 Then
            Dim Pc As Object = ViewPrint.Controls.Item(Index)

            ' Mouse holds view coordinates, which are control units times ViewZoom; a control at
            ' X=40 with ViewZoom 2 gives Mouse.Location.X = 80.
            Mouse.Location.X = Pc.Location.X * ViewPrint.ViewZoom
            Mouse.Location.Y = Pc.Location.Y * ViewPrint.ViewZoom
            Mouse.Size.Width = Pc.Size.Width * ViewPrint.ViewZoom
            Mouse.Size.Height = Pc.Size.Height * ViewPrint.ViewZoom

            ' RightLocation is the last pixel inside the box, hence the -1: Location.X 80 with
            ' width 100 gives 179.
            Mouse.RightLocation.X = Mouse.Location.X + Mouse.Size.Width - 1
            Mouse.RightLocation.Y = Mouse.Location.Y + Mouse.Size.Height - 1

            Mouse.BeginPoint.X = Mouse.Location.X
            Mouse.BeginPoint.Y = Mouse.Location.Y

            ' SelData is updated only when the first entry of ListView1 is selected; otherwise the
            ' previous SelData stays.
            If ListView1.SelectedIndices(0) = 0 Then
                SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl
                SelData.Index = Index
            End If

            NoSelectAttrib()
            ' Down is enabled for any control but the first and Up for any but the last; with
            ' three controls, index 0 enables only Up and index 2 enables only Down.
            If Index > 0 Then
                ToolStripButtonDown.Enabled = True
            End If

            If Index < ViewPrint.Controls.Count - 1 Then
                ToolStripButtonUp.Enabled = True
            End If
        Else
            '清空属性列表
            ClearAttrib()
        End If

        '刷新界面
        RePaintPicture()

        ' Focus moves to PictureBox1 so that its PreviewKeyDown handler receives the arrow and
        ' Delete keys.
        Me.PictureBox1.Focus()
        ShowAttrib()
    End Sub

    ''' <summary>
    ''' 显示属性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowAttrib()
        Dim Index As Integer = ComboBoxUseControl.SelectedIndex
        Dim MaxIndex As Integer

        If Index > -1 Then
            Dim Xmle As XmlElement = ViewPrint.Controls(Index).XmlElement
            ' Each child element of the control's XmlElement becomes one attribute row, so
            ' MaxIndex is the last row index.
            MaxIndex = Xmle.ChildNodes.Count - 1

            '保存当前选择的属性名
            Dim NowAttribName As String = ""

            ' The name of the currently selected attribute is read before the array is replaced,
            ' so that the row with the same name can be selected again after the rebuild, even
            ' when the new control is a different one.
            If Not IsNothing(SelData.ControlAttrib) Then
                If SelData.AttribIndex > -1 AndAlso SelData.AttribIndex < SelData.ControlAttrib.Length Then
                    NowAttribName = SelData.ControlAttrib(SelData.AttribIndex).Name
                End If
            End If

            '重新添加属性列表
            ListViewAttrib.Items.Clear()
            ' ReDim without Preserve discards the old entries, which is why the selected name was
            ' saved first.
            ReDim SelData.ControlAttrib(MaxIndex)
            Dim NowTX As String = ""
            Const MaxColor As Integer = 9
            ' TXs records each distinct text prefix in the order it is first seen, and TXNum
            ' counts them; the prefix's slot number selects its row color from BackColors.
            Dim TXs(MaxColor) As String
            Dim BackColorIndex As Integer = 0
            Dim TXNum As Integer = 0
            Dim BackColors(MaxColor) As ClassColor

            '每种设备的颜色都不相同，设置颜色列表
            BackColors(0) = New ClassColor("CDE5FF")
            BackColors(1) = New ClassColor("CDFFCE")
            BackColors(2) = New ClassColor("FEFFCD")
            BackColors(3) = New ClassColor("FFCDE5")
            BackColors(4) = New ClassColor("CECDFF")
            BackColors(5) = New ClassColor("CDFFE7")
            BackColors(6) = New ClassColor("FFE7CD")
            BackColors(7) = New ClassColor("FFCDFE")
            BackColors(8) = New ClassColor("E5FFCD")
            BackColors(9) = New ClassColor("E7CDFF")

            For I As Integer = 0 To MaxIndex
                SelData.ControlAttrib(I) = New ClassAttribType

                SelData.ControlAttrib(I).Name = Xmle.ChildNodes(I).Name
                SelData.ControlAttrib(I).Text = App.Lang(Xmle.ChildNodes(I).Name)
                ' Every child element must carry Value and Type attributes; the strings are copied
                ' as they are.
                SelData.ControlAttrib(I).Value = Xmle.ChildNodes(I).Attributes.GetNamedItem("Value").Value
                SelData.ControlAttrib(I).Type = Xmle.ChildNodes(I).Attributes.GetNamedItem("Type").Value
                SelData.ControlAttrib(I).Tooltip = App.Lang(Xmle.ChildNodes(I).Name & "Tooltip")

                NowTX = SelData.ControlAttrib(I).Text

                '取前面的字母
                BackColorIndex = NowTX.IndexOf(":")
                If BackColorIndex > 0 Then
                    NowTX = NowTX.Substring(0, BackColorIndex).ToUpper()

                    ' Slots of TXs that are not yet filled are Nothing, so they never match a
                    ' prefix.
                    BackColorIndex = Array.IndexOf(TXs, NowTX)
                    If BackColorIndex < 0 Then
                        ' The first nine distinct prefixes each take a new slot; for example, the
                        ' first prefix seen gets slot and color 0. From the tenth distinct prefix
                        ' onward, every new prefix shares BackColors(9).
                        If TXNum < MaxColor Then
                            TXNum += 1
                            TXs(TXNum - 1) = NowTX
                            BackColorIndex = TXNum - 1
                        Else
                            BackColorIndex = MaxColor
                        End If
                    End If
                End If

                Dim LvItem As ListViewItem = ListViewAttrib.Items.Add(SelData.ControlAttrib(I).Text)
                LvItem.SubItems.Add(SelData.ControlAttrib(I).Value)

                ' This restores the selection saved above, so the user stays on the same attribute
                ' after a move or an edit.
                If NowAttribName = SelData.ControlAttrib(I).Name Then
                    LvItem.Selected = True
                End If

                If BackColorIndex > -1 AndAlso BackColorIndex < BackColors.Length Then
                    '设置不同设备的背景色
                    LvItem.BackColor = BackColors(BackColorIndex).Color
                End If
            Next

            Dim PanelHeight As Integer = 0
            ' The list is made tall enough for all rows plus one extra row height, which leaves
            ' room for the header. Reading Items(1) needs at least two rows. For example, five
            ' attributes with 17-pixel rows give 17*6 = 102.
            PanelHeight = Me.ListViewAttrib.Items(1).Bounds.Height * (MaxIndex + 2)

            '重设PanelAttribList
            Me.ListViewAttrib.Height = PanelHeight

        Else
            '清空属性列表
            ClearAttrib()
            Me.ListViewAttrib.Height = Me.Panel2.Height
        End If

    End Sub

    ''' <summary>
    ''' 模板类键盘事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>不能用Me.PreviewKeyDown，否则Picturebox1不能获取焦点时，无法捕获事件</remarks>
    Private Sub PictureBox1_PreviewKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles PictureBox1.PreviewKeyDown, PanelView.PreviewKeyDown
        ' Every key, including PageUp and PageDown, is handled only while a UseControl selection
        ' exists.
        If SelData.SelectType = ClassSelectType.SelectTypeEnum.UseControl AndAlso SelData.Index > -1 Then
            Dim Index As Integer
            Dim CCC As Object

            '在联动模板类中移动对象
            Select Case e.KeyData
                Case Keys.Delete
                    ' The index is taken from SelData before the combo selection is cleared.
                    Index = SelData.Index

                    Me.ComboBoxUseControl.SelectedIndex = -1

                    '删除控件
                    ViewPrint.Controls.RemoveAt(Index)
                    ComboBoxUseControl.Items.RemoveAt(Index)

                    ShowView()

                    ' After a delete, the item that moved into the deleted position is selected,
                    ' or the last item if the deleted one was last. For example, deleting index 2
                    ' of three items selects index 1.
                    If ComboBoxUseControl.Items.Count > 0 Then
                        If ComboBoxUseControl.Items.Count > Index Then
                            ComboBoxUseControl.SelectedIndex = Index
                        Else
                            ComboBoxUseControl.SelectedIndex = ComboBoxUseControl.Items.Count - 1
                        End If
                    Else
                        ' With no controls left, the selection is reset to none, so later key
                        ' presses are ignored.
                        SelData.SelectType = ClassSelectType.SelectTypeEnum.None
                        SelData.Index = -1
                        ClearAttrib()
                    End If


                Case Keys.Up
                    ' The arrow keys use the combo's current index, not SelData.Index.
                    Index = Me.ComboBoxUseControl.SelectedIndex
                    CCC = ViewPrint.Controls.Item(Index)

                    ' CCC is late-bound, so X and Y are resolved at run time. One key press moves
                    ' the control one unit, which shows as ViewZoom pixels on screen.
                    CCC.Y = CCC.Y - 1

                    ' The order matters: redraw the view, recompute the Mouse box from the new
                    ' position, then rebuild the attribute list so it shows the new coordinates.
                    ShowView()
                    CheckSelUseControl()
                    ShowAttrib()

                Case Keys.Down
                    Index = Me.ComboBoxUseControl.SelectedIndex
                    CCC = ViewPrint.Controls.Item(Index)

                    CCC.Y = CCC.Y + 1

                    ShowView()
                    CheckSelUseControl()
                    ShowAttrib()

                Case Keys.Left
                    Index = Me.ComboBoxUseControl.SelectedIndex
                    CCC = ViewPrint.Controls.Item(Index)

                    CCC.X = CCC.X - 1

                    ShowView()
                    CheckSelUseControl()
                    ShowAttrib()

                Case Keys.Right
                    Index = Me.ComboBoxUseControl.SelectedIndex
                    CCC = ViewPrint.Controls.Item(Index)

                    CCC.X = CCC.X + 1

                    ShowView()
                    CheckSelUseControl()
                    ShowAttrib()
                Case Keys.PageDown
                    If VScrollBar1.Visible Then
                        If VScrollBar1.Value < VScrollBar1.Maximum Then
                            VScrollBar1.Value += 1
                            ' The picture scrolls ScrollOffset pixels per step with a 5-pixel
                            ' margin; Value 3 and ScrollOffset 20 put the top at -55.
                            PictureBox1.Top = -VScrollBar1.Value * ScrollOffset + 5
                        End If
                    End If
                Case Keys.PageUp
                    If VScrollBar1.Visible Then
                        If VScrollBar1.Value > VScrollBar1.Minimum Then
                            VScrollBar1.Value -= 1
                            PictureBox1.Top = -VScrollBar1.Value * ScrollOffset + 5
                        End If
                    End If
            End Select
        End If
    End Sub


    Private Sub ListViewAttrib_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles ListViewAttrib.ColumnWidthChanged
        Dim CC As Integer = 0
        Dim LastClumn As Integer = Me.ListViewAttrib.Columns.Count - 1

        If LastClumn >= 0 Then
            For I As Integer = 0 To LastClumn
                CC = CC + Me.ListViewAttrib.Columns(I).Width
            Next

            ' The list is as wide as all its columns plus 5 pixels. SelectAttrib then moves the
            ' open editor to the new cell bounds.
            Me.ListViewAttrib.Width = CC + 5

            SelectAttrib()
        End If
    End Sub

    Private Sub ListViewAttrib_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewAttrib.MouseWheel
        ' A positive Delta, which means the wheel moved away from the user, lowers the value to
        ' scroll up. Both directions are clamped to the scrollbar range, and
        ' VScrollBarAttrib_ValueChanged moves the panel.
        If e.Delta > 0 Then
            If Me.VScrollBarAttrib.Value > Me.VScrollBarAttrib.Minimum Then
                Me.VScrollBarAttrib.Value -= 1
            End If
        Else
            If Me.VScrollBarAttrib.Value < Me.VScrollBarAttrib.Maximum Then
                Me.VScrollBarAttrib.Value += 1
            End If
        End If
    End Sub

    Private Sub ListViewAttrib_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewAttrib.Resize
        Me.PanelAttribList.Width = Me.ListViewAttrib.Width + 5

        If Me.ListViewAttrib.Items.Count > 0 Then
            ' The panel is one row height taller than the list; with no rows, it fills Panel2 less
            ' 5 pixels.
            Me.PanelAttribList.Height = Me.ListViewAttrib.Height + Me.ListViewAttrib.Items(0).Bounds.Height * 1
        Else
            Me.PanelAttribList.Height = Me.Panel2.Height - 5
        End If

        If Me.PanelAttribList.Width > Me.Panel2.Width Then
            Me.HScrollBarAttrib.Show()
            Me.HScrollBarAttrib.Visible = True
            Me.HScrollBarAttrib.Minimum = 0
            ' Each scroll step is 50 pixels, matching HScrollBarAttrib_ValueChanged. The maximum
            ' covers the overflow plus 20 pixels; a panel 400 wide in a 300-wide Panel2 gives
            ' (400-280)/50+1 = 3.4, which CInt rounds to 3.
            Me.HScrollBarAttrib.Maximum = CInt((Me.PanelAttribList.Width - (Me.Panel2.Width - 20)) / 50 + 1)
        Else
            ' When the panel fits, the scroll offset is reset so the panel is not left shifted
            ' off-screen.
            Me.PanelAttribList.Left = 0
            Me.HScrollBarAttrib.Hide()
        End If

        If Me.PanelAttribList.Height > Me.Panel2.Height Then
            Me.VScrollBarAttrib.Show()
            Me.VScrollBarAttrib.Visible = True
            Me.VScrollBarAttrib.Minimum = 0
            ' This is the same 50-pixel step rule as for the width; a panel 520 high in a 300-high
            ' Panel2 gives (520-280)/50+1 = 5.8, which becomes 6.
            Me.VScrollBarAttrib.Maximum = CInt((Me.PanelAttribList.Height - (Me.Panel2.Height - 20)) / 50 + 1)
        Else
            Me.PanelAttribList.Top = 0
            Me.VScrollBarAttrib.Hide()
        End If
    End Sub

    Private Sub VScrollBarAttrib_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBarAttrib.Scroll

    End Sub

    Private Sub VScrollBarAttrib_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBarAttrib.ValueChanged
        If Me.VScrollBarAttrib.Visible Then
            ' The panel moves up by 50 pixels per step, the same step size used to compute
            ' Maximum.
            Me.PanelAttribList.Top = 0 - (Me.VScrollBarAttrib.Value * 50)
        End If
    End Sub

    Private Sub HScrollBarAttrib_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBarAttrib.Scroll
    End Sub

    Private Sub HScrollBarAttrib_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBarAttrib.ValueChanged
        If Me.HScrollBarAttrib.Visible Then
            Me.PanelAttribList.Left = 0 - (Me.HScrollBarAttrib.Value * 50)
        End If
    End Sub

    ''' <summary>
    ''' 点击属性改变 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListViewAttrib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewAttrib.SelectedIndexChanged
        SelectAttrib()
    End Sub

    ''' <summary>
    ''' 选择了属性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectAttrib()
        ' The flag stays False while the editors are filled, so setting ComboBoxAttrib.Text does
        ' not trigger a write-back in ComboBoxAttrib_SelectedIndexChanged.
        Me.IsAttribChange = False

        Dim SelItems As ListView.SelectedIndexCollection = Me.ListViewAttrib.SelectedIndices

        NoSelectAttrib()

        If SelItems.Count > 0 Then
            Dim Index As Integer = SelItems(0)

            Me.TextBoxAttribTooltip.Text = Me.SelData.ControlAttrib(Index).Tooltip  '显示使用说明

            Me.SelData.AttribIndex = Index

            ' Type names are compared in upper case. The Case labels written as "X".ToUpper() and
            ' the uppercase literals both match the same way.
            Dim AttribTypeU As String = Me.SelData.ControlAttrib(Index).Type.ToUpper()

            Select Case AttribTypeU
                Case "AlignHorizontalType".ToUpper(), "BOOLEAN", "AUTOSIZETYPE", "ControlAlignType".ToUpper(), "SHOWPINYINTYPE", "DataAlignType".ToUpper(), "CLASSIFYTEXTSHOWTYPE"

                    ' The array starts empty; each type in the outer Case gets its list below.
                    Dim ComboBoxText(-1) As String

                    Select Case AttribTypeU
                        Case "BOOLEAN"
                            ReDim ComboBoxText(1)
                            ComboBoxText(0) = "True"
                            ComboBoxText(1) = "False"
                        Case "AlignHorizontalType".ToUpper()
                            ' The choices are the enum member names, so the stored value is the
                            ' member name as text.
                            ComboBoxText = System.Enum.GetNames(GetType(ClassPrintControlEnum.AlignHorizontalType))
                        Case "AUTOSIZETYPE"
                            ComboBoxText = System.Enum.GetNames(GetType(ClassPrintControlEnum.AutoSizeType))
                        Case "ControlAlignType".ToUpper()
                            ComboBoxText = System.Enum.GetNames(GetType(ClassPrintControlEnum.ControlAlignType))
                        Case "SHOWPINYINTYPE"
                            ComboBoxText = System.Enum.GetNames(GetType(ClassPrintSongTable.ShowPinyinType))
                        Case "DataAlignType".ToUpper()
                            ComboBoxText = System.Enum.GetNames(GetType(ClassPrintControlEnum.DataAlignType))
                        Case "CLASSIFYTEXTSHOWTYPE"
                            ComboBoxText = System.Enum.GetNames(GetType(ClassPrintControlEnum.ClassifyTextShowType))
                    End Select

                    ' Each editor covers the value column (subitem 1), offset by 3 pixels.
                    Me.ComboBoxAttrib.Left = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Left + 3
                    Me.ComboBoxAttrib.Top = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Top + 3
                    Me.ComboBoxAttrib.Width = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Width
                    Me.ComboBoxAttrib.Height = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Height
                    Me.ComboBoxAttrib.Items.Clear()
                    Me.ComboBoxAttrib.Items.AddRange(ComboBoxText)
                    ' Setting Text shows the current value even if it is not one of the listed
                    ' choices.
                    Me.ComboBoxAttrib.Text = Me.SelData.ControlAttrib(Index).Value
                    Me.ComboBoxAttrib.Visible = True

                Case "STRING", "INT32", "PATH"
                    Dim T As Integer
                    Me.TextBoxAttrib.Left = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Left + 3
                    Me.TextBoxAttrib.Top = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Top + 3
                    Me.TextBoxAttrib.Width = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Width
                    Me.TextBoxAttrib.Height = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Height
                    Me.TextBoxAttrib.Text = Me.SelData.ControlAttrib(Index).Value
                    Me.TextBoxAttrib.Visible = True

                    If AttribTypeU = "PATH" Then
                        Me.ButtonAttribPath.Height = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Height - 2
                        Me.ButtonAttribPath.Top = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Top + 3
                        ' The path button is aligned to the right edge of the cell. The text box
                        ' is narrowed by the button's width, but never below 0.
                        Me.ButtonAttribPath.Left = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Left + 1 + Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Width - Me.ButtonAttribPath.Width
                        T = Me.TextBoxAttrib.Width - Me.ButtonAttribPath.Width
                        If T < 0 Then
                            T = 0
                        End If
                        Me.TextBoxAttrib.Width = T
                        Me.ButtonAttribPath.Visible = True
                    End If


                Case "FONT"
                    Me.ButtonAttribFont.Height = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Height - 2
                    Me.ButtonAttribFont.Top = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Top + 3
                    Me.ButtonAttribFont.Left = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Left + 1 + Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Width - Me.ButtonAttribFont.Width
                    Me.ButtonAttribFont.Visible = True
                Case "COLOR"
                    Me.ButtonAttribColor.Height = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Height - 2
                    Me.ButtonAttribColor.Top = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Top + 3
                    Me.ButtonAttribColor.Left = Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Left + 1 + Me.ListViewAttrib.Items(Index).SubItems(1).Bounds.Width - Me.ButtonAttribColor.Width
                    Me.ButtonAttribColor.Visible = True
            End Select

        End If

        ' Write-back is switched on again only after the editors hold the current values.
        Me.IsAttribChange = True
    End Sub


    '改变鼠标的位置和宽度
    Private Sub ChangeMouseXy()
        ' Uses the same scaling as CheckSelUseControl, but takes SelData.Index and leaves the
        ' selection and buttons unchanged.
        Dim CCC As Object = ViewPrint.Controls.Item(SelData.Index)

        Mouse.Location.X = CCC.Location.X * ViewPrint.ViewZoom
        Mouse.Location.Y = CCC.Location.Y * ViewPrint.ViewZoom
        Mouse.Size.Width = CCC.Size.Width * ViewPrint.ViewZoom
        Mouse.Size.Height = CCC.Size.Height * ViewPrint.ViewZoom

        Mouse.RightLocation.X = Mouse.Location.X + Mouse.Size.Width - 1
        Mouse.RightLocation.Y = Mouse.Location.Y + Mouse.Size.Height - 1

        Mouse.BeginPoint.X = Mouse.Location.X
        Mouse.BeginPoint.Y = Mouse.Location.Y
    End Sub

    Private Sub ComboBoxAttrib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxAttrib.SelectedIndexChanged
        ' Changes made while filling the combo are ignored. The flag is also cleared during the
        ' write, so that updating the list cell cannot re-enter this handler.
        If Me.IsAttribChange Then
            If Me.SelData.AttribIndex > -1 AndAlso Not IsNothing(Me.SelData.ControlAttrib) Then
                Me.IsAttribChange = False
                Me.SelData.ControlAttrib(SelData.AttribIndex).Value = Me.ComboBoxAttrib.Text

                Dim P As Object = Me.ViewPrint.Controls.Item(SelData.Index)

                ' ChangeAttrib receives the attribute name and the new value as text; the list
                ' cell is then updated to match SelData.
                P.ChangeAttrib(Me.SelData.ControlAttrib(SelData.AttribIndex).Name, Me.SelData.ControlAttrib(SelData.AttribIndex).Value)

                Me.ListViewAttrib.Items.Item(SelData.AttribIndex).SubItems(1).Text = Me.SelData.ControlAttrib(SelData.AttribIndex).Value

                Me.IsAttribChange = True

                ' After the control is changed, the view is redrawn and the Mouse box is
                ' recomputed, so the selection outline follows any new position or size before the
                ' repaint.
                ShowView()

                '改变鼠标的位置和宽度
                ChangeMouseXy()

                '刷新窗体
                RePaintPicture()
            End If
        End If

    End Sub
End Class
