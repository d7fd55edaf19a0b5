' Shows a drop-down ListBox of matching entries on the form that holds a text control, and reports
' the user's pick through ChangeSelected. TextControl must be set first, because it attaches
' MyList to that control's form, and both positioning and the selection handler do nothing without
' it. Each FilterText assignment rebuilds ShowItems from Items by case-insensitive prefix and
' places the list above the control. A selection copies the chosen row into SelectShowItem before
' raising the event.
Imports System.Windows.Forms
Imports System.Drawing


Public Class ClassInputSelectList
    ''' <summary>用於選擇的列表</summary>
    ''' <remarks></remarks>
    Public WithEvents MyList As ListBox = New ListBox
    ''' <summary>選擇變更事件</summary>
    ''' <remarks></remarks>
    Public Event ChangeSelected()
    ''' <summary>主控制項</summary>
    ''' <remarks></remarks>
    Private _TextControl As Control = Nothing
    ''' <summary>所在表單</summary>
    ''' <remarks></remarks>
    Private ShowForm As Form = Nothing
    ''' <summary>項目資料</summary>
    ''' <remarks></remarks>
    Public Items As New ClassInputSelectListItem
    ''' <summary>顯示的項目資料</summary>
    ''' <remarks></remarks>
    Public ShowItems(-1) As ClassInputSelectListItemBase
    ''' <summary>顯示的項目索引</summary>
    ''' <remarks></remarks>
    Public ShowItemIndex() As Integer
    ''' <summary>顯示的項目數量</summary>
    ''' <remarks></remarks>
    Public ShowCount As Integer = 0
    ''' <summary>選擇的項目索引</summary>
    ''' <remarks></remarks>
    Public SelectShowItemIndex As Integer = -1
    ''' <summary>選擇的項目資料</summary>
    ''' <remarks></remarks>
    Public SelectShowItem As New ClassInputSelectListItemBase

    ''' <summary>建構式,建立物件用</summary>
    ''' <remarks></remarks>
    Sub New()
        ' Starts hidden and without a parent; size and position are set again each time the list
        ' is shown.
        MyList.Visible = False
        MyList.Width = 100
        MyList.Height = 100
        MyList.Top = 0
        MyList.Left = 0
    End Sub
    ''' <summary>主控制項</summary>
    ''' <value>控制項</value>
    ''' <returns>控制項</returns>
    ''' <remarks></remarks>
    Public Property TextControl() As Control
        Get
            Return _TextControl
        End Get
        Set(ByVal value As Control)
            If Not IsNothing(value) Then
                _TextControl = value
                ' Attaches only when the form changes. If the control is on no form yet, FindForm
                ' gives Nothing and the list gets no parent, so set the property again once the
                ' control is on a form. The "test" row stays until the next FilterText assignment
                ' clears the list.
                If Not ShowForm Is _TextControl.FindForm Then
                    ShowForm = _TextControl.FindForm
                    MyList.Parent = ShowForm
                    MyList.BringToFront()
                    MyList.Items.Add("test")
                    MyList.Visible = True
                    MyList.Visible = False
                End If
            End If
        End Set
    End Property
    ''' <summary>添加項目</summary>
    ''' <param name="TmpText">文字</param>
    ''' <param name="TmpTextUpper">大寫文字</param>
    ''' <param name="TmpTagText">標註文字</param>
    ''' <param name="TmpTagInt">標註數字</param>
    ''' <param name="TmpIsSort">是否次序排列</param>
    ''' <remarks></remarks>
    Public Sub AddRange(ByVal TmpText() As String, _
                        Optional ByVal TmpTextUpper() As String = Nothing, _
                        Optional ByVal TmpTagText() As String = Nothing, _
                        Optional ByVal TmpTagInt() As Integer = Nothing, _
                        Optional ByVal TmpIsSort As Boolean = True)
        Items.AddRange(TmpText, TmpTextUpper, TmpTagText, TmpTagInt, True)
        ' When TmpIsSort is True the whole Items list is re-sorted after each call.
        If TmpIsSort Then
            Items.Sort()
        End If
    End Sub
    ''' <summary>添加項目</summary>
    ''' <param name="TmpText">文字</param>
    ''' <param name="TmpTagText">標註文字</param>
    ''' <param name="TmpTagInt">標註數字</param>
    ''' <param name="TmpTextUpper">大寫文字</param>
    ''' <param name="TmpIsSort">是否次序排列</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal TmpText As String, _
                     Optional ByVal TmpTagText As String = "", _
                     Optional ByVal TmpTagInt As Integer = 0, _
                     Optional ByVal TmpTextUpper As String = "", _
                     Optional ByVal TmpIsSort As Boolean = True)
        Items.Add(TmpText, TmpTagText, TmpTagInt, TmpTextUpper, True)
        If TmpIsSort Then
            Items.Sort()
        End If
    End Sub
    Private _FilterText As String = ""
    Public Property FilterText() As String
        Get
            Return _FilterText
        End Get
        Set(ByVal value As String)
            ' Every assignment starts over: the selection is dropped, SelectShowItem becomes a new
            ' object, and the list is emptied and hidden before matching again.
            SelectShowItemIndex = -1
            SelectShowItem = New ClassInputSelectListItemBase
            _FilterText = value.Trim
            MyList.Items.Clear()
            ShowCount = 0
            MyList.Visible = False
            '目標清單
            GetShowItems()
            If ShowCount > 0 Then
                ' A single match whose text is as long as the filter is selected at once instead
                ' of being shown. Setting SelectedIndex raises SelectedValueChanged, so
                ' MyList_SelectChange fills SelectShowItem and raises ChangeSelected. No match
                ' leaves the list hidden.
                If ShowCount = 1 AndAlso ShowItems(0).Text.Length = _FilterText.Length Then
                    MyList.SelectedIndex = 0
                Else
                    CheckShowFormLocal()
                End If
            Else
                '不顯示選擇清單
            End If
        End Set
    End Property

    ''' <summary>檢察顯示表單-本地使用</summary>
    ''' <remarks></remarks>
    Private Sub CheckShowFormLocal()
        If Not IsNothing(_TextControl) Then
            ' At most 11 rows high, otherwise one row more than the matches: 3 matches give 4 ×
            ' ItemHeight, and 20 give 11 × ItemHeight.
            If ShowCount > 11 Then
                MyList.Height = MyList.ItemHeight * 11
            Else
                MyList.Height = MyList.ItemHeight * (ShowCount + 1)
            End If
            MyList.Width = _TextControl.Width
            Dim TmpPoint As New Point(_TextControl.Left, _TextControl.Top)
            Dim TmpCtrl As Control = _TextControl
            ' Adds the Left and Top of each ancestor up to and including ShowForm. The control
            ' must still sit inside ShowForm, or the walk reaches a Nothing parent and throws.
            Do
                TmpCtrl = TmpCtrl.Parent
                TmpPoint.X += TmpCtrl.Left
                TmpPoint.Y += TmpCtrl.Top
            Loop While Not TmpCtrl Is ShowForm
            MyList.Left = TmpPoint.X
            ' The list opens above the control, with its bottom edge at the control's computed
            ' top.
            MyList.Top = TmpPoint.Y - MyList.Height
            MyList.Visible = True
        End If
    End Sub

    ''' <summary>取得顯示的項目順序</summary>
    ''' <remarks></remarks>
    Private Sub GetShowItems()
        Dim TmpShowText() As String = Nothing
        Dim TmpIndex As Integer = -1
        Dim TmpUFilterText As String = _FilterText.ToUpper
        If TmpUFilterText <> "" AndAlso Items.Count > 0 Then
            ReDim ShowItems(Items.Count - 1)
            ReDim TmpShowText(Items.Count - 1)

            Dim TmpCount As Integer
            TmpCount = TmpUFilterText.Length
            Dim TmpAll1 As String
            ' The uppercased filter is also converted simplified-to-traditional and
            ' traditional-to-simplified with the Microsoft.International.Converters library, so a
            ' prefix written in either script matches.
            TmpAll1 = Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter.ChineseConverter.Convert(TmpUFilterText, Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter.ChineseConversionDirection.SimplifiedToTraditional)
            Dim TmpAll2 As String
            TmpAll2 = Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter.ChineseConverter.Convert(TmpUFilterText, Microsoft.International.Converters.TraditionalChineseToSimplifiedConverter.ChineseConversionDirection.TraditionalToSimplified)
            Dim TmpString As String
            Dim TmpItem As ClassInputSelectListItemBase
            For ii As Integer = 0 To Items.Count - 1
                TmpItem = Items.Item(ii)
                ' Items shorter than the filter are skipped, and the first TmpCount characters of
                ' TextUpper are compared. TextUpper must be at least as long as Text, or Substring
                ' throws. Example: filter "ab" keeps an item whose TextUpper starts with "AB".
                If TmpItem.Text.Length >= TmpCount Then
                    '只處理與想要一樣字元的項目
                    TmpString = TmpItem.TextUpper.Substring(0, TmpCount)
                    If TmpString = TmpUFilterText OrElse _
                        TmpString = TmpAll1 OrElse _
                        TmpString = TmpAll2 Then
                        TmpIndex += 1
                        TmpShowText(TmpIndex) = TmpItem.Text
                        ' TextUpper is not copied here, so the TextUpper copied at selection is
                        ' that of a fresh ClassInputSelectListItemBase.
                        ShowItems(TmpIndex) = New ClassInputSelectListItemBase
                        ShowItems(TmpIndex).Text = TmpItem.Text
                        ShowItems(TmpIndex).TagInt = TmpItem.TagInt
                        ShowItems(TmpIndex).TagText = TmpItem.TagText
                    End If
                End If
            Next
        End If

        If TmpIndex > -1 Then
            ReDim Preserve ShowItems(TmpIndex)
            ReDim Preserve TmpShowText(TmpIndex)
            ShowCount = TmpIndex + 1
            ' Rows are added in ShowItems order, so MyList.SelectedIndex doubles as an index into
            ' ShowItems.
            MyList.Items.AddRange(TmpShowText)
        Else
            ReDim ShowItems(-1)
            ShowCount = 0
        End If
    End Sub

    Private Sub MyList_SelectChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyList.SelectedValueChanged
        ' SelectedIndex is -1 after the list is cleared, so that change is ignored. SelectShowItem
        ' is updated in place, so a reference kept by a handler sees later selections until
        ' FilterText replaces the object.
        If Not IsNothing(_TextControl) AndAlso MyList.SelectedIndex > -1 Then
            SelectShowItemIndex = MyList.SelectedIndex
            SelectShowItem.Text = ShowItems(SelectShowItemIndex).Text
            SelectShowItem.TextUpper = ShowItems(SelectShowItemIndex).TextUpper
            SelectShowItem.TagText = ShowItems(SelectShowItemIndex).TagText
            SelectShowItem.TagInt = ShowItems(SelectShowItemIndex).TagInt
            MyList.Visible = False
            RaiseEvent ChangeSelected()
        End If
    End Sub

End Class
