' Lets the user choose a destination folder and a split size before a song disc set is made. The
' folder handler adds a trailing separator to the chosen path and reads that drive's free space.
' It enables OK only when the free space is larger than the song size, or when no song size is
' set. The split-size list drives a parallel value list and a text box. Closing with OK only hides
' the form, so its control values stay readable.
Imports System.IO

Public Class MakeSongDiscSet
    ''' <summary>
    ''' Hide keeps the form instance and its control values alive instead of disposing them.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.Hide()
    End Sub

    Private Sub ButtonPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPath.Click
        Dim result As DialogResult
        Dim dtinfo As System.IO.DriveInfo
        Dim dirinfo As System.IO.DirectoryInfo
        Dim folder As String

        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.Desktop
        '設定選擇路徑
        If TextBoxPath.Text <> "" Then
            FolderBrowserDialog1.SelectedPath = TextBoxPath.Text
        Else
            ' With no earlier path, browsing starts at the root of the system drive, e.g.
            ' "C:\Windows\System32" gives "C:\".
            FolderBrowserDialog1.SelectedPath = Path.GetPathRoot(Environment.SystemDirectory)
        End If
        '是否顯示新增文件夾
        FolderBrowserDialog1.ShowNewFolderButton = True
        '設定標題
        FolderBrowserDialog1.Description = App.Lang("SelectDstFolder")


        '顯示選擇路徑對話方塊
        result = FolderBrowserDialog1.ShowDialog()
        If result = DialogResult.OK Then
            folder = FolderBrowserDialog1.SelectedPath()
            ' Only a path without a trailing separator gets one, using "/" if the path already
            ' contains one. For example "D:\Songs" becomes "D:\Songs\", while "D:\" stays as it
            ' is.
            If (Microsoft.VisualBasic.Right(folder, 1) <> "\" AndAlso Microsoft.VisualBasic.Right(folder, 1) <> "/") Then
                '判斷是否為根目錄位置，不是才加"\"符號
                '不論系統為 /或\， 皆加\符號
                If folder.IndexOf("/") >= 0 Then
                    folder = folder & "/"
                Else
                    folder = folder & "\"
                End If
            End If
            TextBoxPath.Text = folder '顯示所選擇的路徑
            dirinfo = New DirectoryInfo(folder)
            dtinfo = New System.IO.DriveInfo(dirinfo.Root.ToString)
            LabelSpace.Text = MyStr.SizeToStr(dtinfo.AvailableFreeSpace)
            ' The raw byte count goes in the text box so Val can compare it numerically, while
            ' LabelSpace shows the formatted size.
            TextBoxHDSize.Text = dtinfo.AvailableFreeSpace.ToString()
            ' Val gives 0 for an empty or non-numeric song size, which enables OK. Free space of
            ' 500 with a song size of 800 disables it.
            If Val(TextBoxHDSize.Text) > Val(TextBoxSongSize.Text) OrElse Val(TextBoxSongSize.Text) = 0 Then
                ButtonOk.Enabled = True
            Else
                ButtonOk.Enabled = False
            End If
        End If
    End Sub

    Private Sub ComboBoxSplitSizeText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSplitSizeText.SelectedIndexChanged
        Dim Ndx As Integer

        Ndx = ComboBoxSplitSizeText.SelectedIndex
        ' Both combo boxes must list their items in the same order, because the index picks the
        ' matching value.
        ComboBoxSplitSize.SelectedIndex = Ndx

        ' Every entry but the last is a preset that is copied in and locked; the last entry
        ' unlocks the box and keeps the typed value.
        If Ndx < ComboBoxSplitSizeText.Items.Count - 1 Then
            TextBoxSplitSize.Text = ComboBoxSplitSize.Text
            TextBoxSplitSize.ReadOnly = True
        Else
            TextBoxSplitSize.ReadOnly = False
        End If
    End Sub

    Private Sub AddSongDiscSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        App.Lang.ChangeControlLang(Me, Nothing)
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click

    End Sub
End Class
