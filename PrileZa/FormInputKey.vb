''' <summary>
''' Asks for a password or a serial key: the serial (read only), the key box, and About, OK and
''' Cancel buttons. Each Set... property reads or writes the title, a label, a box or a button text.
''' OK and Cancel close it with their dialog result; About shows SetAboutForm.
''' </summary>
Public Class FormInputKey
    Inherits System.Windows.Forms.Form

    Private LabelSn As New Label
    Private TextBoxSn As New TextBox
    Private LabelKey As New Label
    ''' <summary>
    ''' TextBoxKey is public, so callers can reach the key box directly as well as through
    ''' SetTextBoxKey.
    ''' </summary>
    Public TextBoxKey As New TextBox
    Private ButtonAbout As New Button
    Private ButtonOk As New Button
    Private ButtonCancel As New Button
    ''' <summary>
    ''' Stays Nothing until a caller assigns a form; while it is Nothing, About does nothing.
    ''' </summary>
    Public SetAboutForm As Form = Nothing

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        ' Height 170 leaves a 14 px bottom margin under the buttons, which sit at y 126 and are 30
        ' high, ending at 156.
        Me.ClientSize = New Size(400, 170)

        LabelSn.SetBounds(12, 10, 376, 20)
        TextBoxSn.SetBounds(12, 32, 376, 22)
        ' Read only so the serial can be shown and copied but not edited.
        TextBoxSn.ReadOnly = True
        LabelKey.SetBounds(12, 62, 376, 20)
        TextBoxKey.SetBounds(12, 84, 376, 22)
        ButtonAbout.SetBounds(12, 126, 90, 30)
        ' Cancel at 298 plus width 90 ends at 388, which leaves the same 12 px right margin as the
        ' left one in the 400-wide client area; OK sits 6 px before it.
        ButtonOk.SetBounds(202, 126, 90, 30)
        ' A button with a DialogResult closes a form opened with ShowDialog and returns that
        ' result, so OK and Cancel need no Click handlers.
        ButtonOk.DialogResult = DialogResult.OK
        ButtonCancel.SetBounds(298, 126, 90, 30)
        ButtonCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {LabelSn, TextBoxSn, LabelKey, TextBoxKey, ButtonAbout, ButtonOk, ButtonCancel})
        ' Enter presses OK and Esc presses Cancel.
        Me.AcceptButton = ButtonOk
        Me.CancelButton = ButtonCancel
        AddHandler ButtonAbout.Click, AddressOf ButtonAbout_Click
    End Sub

    Private Sub ButtonAbout_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Shown modal over this dialog.
        If SetAboutForm IsNot Nothing Then SetAboutForm.ShowDialog()
    End Sub

    Public Property SetFormTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property
    Public Property SetLabelSn() As String
        Get
            Return LabelSn.Text
        End Get
        Set(ByVal value As String)
            LabelSn.Text = value
        End Set
    End Property
    Public Property SetTextBoxSn() As String
        Get
            Return TextBoxSn.Text
        End Get
        Set(ByVal value As String)
            TextBoxSn.Text = value
        End Set
    End Property
    Public Property SetLabelKey() As String
        Get
            Return LabelKey.Text
        End Get
        Set(ByVal value As String)
            LabelKey.Text = value
        End Set
    End Property
    Public Property SetTextBoxKey() As String
        Get
            Return TextBoxKey.Text
        End Get
        Set(ByVal value As String)
            TextBoxKey.Text = value
        End Set
    End Property
    Public Property SetButtonAbout() As String
        Get
            Return ButtonAbout.Text
        End Get
        Set(ByVal value As String)
            ButtonAbout.Text = value
        End Set
    End Property
    Public Property SetButtonOk() As String
        Get
            Return ButtonOk.Text
        End Get
        Set(ByVal value As String)
            ButtonOk.Text = value
        End Set
    End Property
    Public Property SetButtonCancel() As String
        Get
            Return ButtonCancel.Text
        End Get
        Set(ByVal value As String)
            ButtonCancel.Text = value
        End Set
    End Property
End Class
