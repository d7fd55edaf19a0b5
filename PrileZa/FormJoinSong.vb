''' <summary>
''' The join-songs window (加入歌曲): lists the songs being joined; the one chosen is the song the
''' others join into. OK and Cancel close it with their dialog result.
''' </summary>
Public Class FormJoinSong
    Inherits System.Windows.Forms.Form

    Friend ToolTip1 As New ToolTip
    Friend LabelJoinSong As New Label
    Friend ListBoxJoinSong As New ListBox
    Friend ButtonOK As New Button
    Friend ButtonCancel As New Button

    Public Sub New()
        Me.Name = "FormJoinSong"
        Me.Text = "Join songs"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(420, 240)
        LabelJoinSong.Name = "LabelJoinSong"
        LabelJoinSong.Text = "Join the songs into:"
        LabelJoinSong.SetBounds(12, 10, 396, 20)
        ListBoxJoinSong.SetBounds(12, 32, 396, 160)
        ButtonOK.Name = "ButtonOK"
        ButtonOK.Text = "OK"
        ButtonOK.SetBounds(222, 202, 90, 28)
        ButtonOK.DialogResult = DialogResult.OK
        ButtonCancel.Name = "ButtonCancel"
        ButtonCancel.Text = "Cancel"
        ButtonCancel.SetBounds(318, 202, 90, 28)
        ButtonCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {LabelJoinSong, ListBoxJoinSong, ButtonOK, ButtonCancel})
        Me.AcceptButton = ButtonOK
        Me.CancelButton = ButtonCancel
    End Sub
End Class
