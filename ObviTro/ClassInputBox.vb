''' <summary>
''' Builds a small modal prompt dialog entirely in code: the constructor docks a text box, an info
''' label and a prompt label to the top of a fixed-size form and places OK and Cancel buttons at
''' computed positions. The Text_* properties read and write the controls directly, so texts stay on
''' the instance between showings. Each ShowDialog overload optionally sets texts, shows the form
''' modally, records the result in a field and returns it. After it returns, the caller reads
''' Text_Input for what was typed.
''' </summary>
Public Class ClassInputBox

    Private InputFm As New Form
    '一般的欄位: Text_InputInfo
    Private LabelPrompt As New Label
    Private LabelInputInfo As New Label
    Private InputTextBox As New TextBox
    Private ButtonOK As New Button
    Private ButtonCancle As New Button

    ''' <summary>
    ''' Last result of a showing; None before the first ShowDialog and reset to None at the start of
    ''' each one.
    ''' </summary>
    Private _ReturnDialogResult As DialogResult = DialogResult.None

    Public Sub New()
        InputFm.Width = 380
        InputFm.Height = 240
        InputFm.FormBorderStyle = FormBorderStyle.FixedSingle
        InputFm.MinimizeBox = False '取消最小化
        InputFm.MaximizeBox = False '取消最大化
        InputFm.Padding = New System.Windows.Forms.Padding(10)
        ' CenterParent takes effect because the form is only ever shown through ShowDialog.
        InputFm.StartPosition = FormStartPosition.CenterParent

        '輸入框(開始)
        InputFm.Controls.Add(InputTextBox)
        ' All three controls dock to Top, and the last one added takes the top edge first, so from
        ' the top the form shows the prompt label, then the info label, then the text box.
        InputTextBox.Dock = DockStyle.Top
        InputTextBox.Text = ""
        InputTextBox.Name = "InputTextBox"
        InputTextBox.Visible = True
        '輸入框(結束)

        '說明:(開始)
        InputFm.Controls.Add(LabelInputInfo)
        LabelInputInfo.TextAlign = ContentAlignment.BottomLeft
        LabelInputInfo.Font = New Drawing.Font("微軟正黑體", 14)
        ' With AutoSize on, the info label's height follows its text, pushing the text box down
        ' when the text is longer.
        LabelInputInfo.AutoSize = True
        LabelInputInfo.Dock = DockStyle.Top
        LabelInputInfo.Visible = True
        LabelInputInfo.Name = "InputInfo"
        LabelInputInfo.Text = ""
        '說明:(結束)

        '提示(開始)
        InputFm.Controls.Add(LabelPrompt)
        LabelPrompt.TextAlign = ContentAlignment.MiddleCenter
        LabelPrompt.Font = New Drawing.Font("微軟正黑體", 18, FontStyle.Bold)
        LabelPrompt.AutoSize = False
        LabelPrompt.Dock = DockStyle.Top
        ' AutoSize is off here so the prompt keeps a fixed 90-pixel band whatever its text.
        LabelPrompt.Height = 90
        LabelPrompt.BorderStyle = BorderStyle.Fixed3D
        LabelPrompt.Name = "LabelPrompt"
        LabelPrompt.Text = ""
        LabelPrompt.Visible = True
        '提示(結束)

        '確認鈕(開始)
        InputFm.Controls.Add(ButtonOK)
        ButtonOK.Width = 90
        ButtonOK.Height = 40
        ButtonOK.Visible = True
        ' Uses the text box's position and height as they stand when the constructor runs, placing
        ' the buttons half a text-box height below its bottom edge.
        ButtonOK.Top = CInt(InputTextBox.Top + InputTextBox.Height * 1.5)
        ' With the form 380 wide and the button 90 wide, Left = 190 - 108 = 82, so OK spans 82 to
        ' 172 and sits left of the center line.
        ButtonOK.Left = CInt(InputFm.Width / 2 - ButtonOK.Width * 1.2)
        ButtonOK.Name = "ButtonOK"
        ButtonOK.Text = "OK"
        InputFm.AcceptButton = ButtonOK 'Enter
        AddHandler ButtonOK.Click, AddressOf InputFm_ButtonOk
        '確認鈕(結束)

        '取消鈕(開始)
        InputFm.Controls.Add(ButtonCancle)
        ButtonCancle.Width = ButtonOK.Width
        ButtonCancle.Height = ButtonOK.Height
        ButtonCancle.Visible = True
        ButtonCancle.Top = ButtonOK.Top
        ' Left = 190 + 18 = 208, so Cancel spans 208 to 298 and the two buttons are 36 pixels
        ' apart around the center.
        ButtonCancle.Left = CInt(InputFm.Width / 2 + ButtonOK.Width * 0.2)
        ButtonCancle.Name = "ButtonCancle"
        ButtonCancle.Text = "Cancle"
        ' Esc activates this button; it has no Click handler of its own.
        InputFm.CancelButton = ButtonCancle  'ESC
        '取消鈕(結束)
    End Sub

    Public Property Text_Title() As String
        Get
            Return InputFm.Text
        End Get
        Set(ByVal value As String)
            InputFm.Text = value
        End Set
    End Property

    Public Property Text_Prompt() As String
        Get
            Return LabelPrompt.Text
        End Get
        Set(ByVal value As String)
            LabelPrompt.Text = value
        End Set
    End Property

    Public Property Text_InputInfo() As String
        Get
            Return LabelInputInfo.Text
        End Get
        Set(ByVal value As String)
            LabelInputInfo.Text = value
        End Set
    End Property

    Public Property Text_Input() As String
        Get
            Return InputTextBox.Text
        End Get
        Set(ByVal value As String)
            InputTextBox.Text = value
        End Set
    End Property

    Public Property Text_ButtonOk() As String
        Get
            Return ButtonOK.Text
        End Get
        Set(ByVal value As String)
            ButtonOK.Text = value
        End Set
    End Property

    Public Property Text_ButtonCancle() As String
        Get
            Return ButtonCancle.Text
        End Get
        Set(ByVal value As String)
            ButtonCancle.Text = value
        End Set
    End Property

    Public ReadOnly Property ReturnDialogResult() As DialogResult
        Get
            Return _ReturnDialogResult

        End Get

    End Property

    Private Sub InputFm_ButtonOk(sender As System.Object, e As System.EventArgs)

        ' Setting the form's DialogResult ends the modal loop, so OK returns DialogResult.OK from
        ' InputFm.ShowDialog.
        InputFm.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Public Function ShowDialog() As DialogResult
        _ReturnDialogResult = DialogResult.None

        _ReturnDialogResult = InputFm.ShowDialog()


        Return ReturnDialogResult

    End Function

    ''' <summary>
    ''' Leaves the text box as it was, so text typed in an earlier showing is still shown prefilled.
    ''' </summary>
    Public Function ShowDialog(ByVal TmpTitle As String, ByVal Tmpprompt As String, ByVal TmpInputInfo As String) As DialogResult


        Text_Title = TmpTitle
        Text_Prompt = Tmpprompt
        Text_InputInfo = TmpInputInfo
        _ReturnDialogResult = DialogResult.None

        _ReturnDialogResult = InputFm.ShowDialog()


        Return ReturnDialogResult

    End Function

    ''' <summary>
    ''' Also replaces the text box content, so the dialog opens with TmpInputText instead of
    ''' leftover input.
    ''' </summary>
    Public Function ShowDialog(ByVal TmpTitle As String, ByVal Tmpprompt As String, ByVal TmpInputInfo As String, ByVal TmpInputText As String) As DialogResult


        Text_Title = TmpTitle
        Text_Prompt = Tmpprompt
        Text_InputInfo = TmpInputInfo
        Text_Input = TmpInputText
        _ReturnDialogResult = DialogResult.None

        _ReturnDialogResult = InputFm.ShowDialog()


        Return ReturnDialogResult

    End Function

End Class
