''' <summary>
''' A dialog that asks the user to pick one of two machine UI formats and hands the choice back
''' through SelectFormat.
''' </summary>
Public Class FormSelectUdbFormat



    ''' <summary>
    ''' Holds SongS0 or SongS1 only after OK succeeds with a radio button checked; Cancel sets it
    ''' back to None.
    ''' </summary>
    Public SelectFormat As ClassUdbSongType.UdbFormatType = ClassUdbSongType.UdbFormatType.None

    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        SelectFormat = ClassUdbSongType.UdbFormatType.None
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' Menu4 maps to SongS0 and Menu8 maps to SongS1.
        If RadioButtonMenu4.Checked = True Then
            SelectFormat = ClassUdbSongType.UdbFormatType.SongS0
        ElseIf RadioButtonMenu8.Checked = True Then
            SelectFormat = ClassUdbSongType.UdbFormatType.SongS1
        Else
            SelectFormat = ClassUdbSongType.UdbFormatType.None
        End If

        ' If neither button is checked, an error box is shown and DialogResult stays unset, so the
        ' dialog remains open for another try.
        If SelectFormat = ClassUdbSongType.UdbFormatType.None Then
            Dim lang_temp As String = App.Lang("Please select the format of the machine ui")
            MessageBox.Show(lang_temp, lang_temp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Clicking a picture checks its matching radio button.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxMenu4.Click
        RadioButtonMenu4.Checked = True
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBoxMenu8.Click
        RadioButtonMenu8.Checked = True
    End Sub

End Class
