Imports System.IO

''' <summary>
''' Converts an AVI into an MP4 with the ffmpeg encoder (H.264 video, AAC audio, every audio track
''' kept in its order). ReturnCode tells how it ended; its names are also language keys. While it
''' works, a small progress window can be shown over Parent.
''' </summary>
Public Class ClassAviTools
    Implements IDisposable

    Public Enum EnumReturnCodeType
        None = 0
        AviFileNotFound = 1
        ConvertExeNotFound = 2
        ConvertError = 3
    End Enum

    Public IsEnc As Boolean = False
    Public EncCode As Integer = 0
    Public IsShowProgressForm As Boolean = False
    Public Parent As Form = Nothing
    ''' <summary>
    ''' The encoder's log is written here.
    ''' </summary>
    Public PathTempDir As String = ""
    Public VoiceIs1 As Boolean = False
    Public PathFullAvi As String = ""
    Public PathFullMP4 As String = ""
    Public ReturnCode As EnumReturnCodeType = EnumReturnCodeType.None
    Public ConvertExe As String = "ffmpeg"

    Private ProgressForm As Form = Nothing

    ''' <summary>
    ''' Converts TmpAvi into TmpMp4; an empty path takes PathFullAvi or PathFullMP4. TmpIsShowMsg shows
    ''' a message when the conversion fails; otherwise only ReturnCode tells it.
    ''' </summary>
    Public Sub Avi2Mp4(ByVal TmpAvi As String, ByVal TmpMp4 As String, ByVal TmpIsShowMsg As Boolean)
        If TmpAvi <> "" Then PathFullAvi = TmpAvi
        If TmpMp4 <> "" Then PathFullMP4 = TmpMp4
        ReturnCode = EnumReturnCodeType.None
        If Not File.Exists(PathFullAvi) Then
            ReturnCode = EnumReturnCodeType.AviFileNotFound
        Else
            If IsShowProgressForm Then ShowProgressForm()
            Try
                ' The program's backslash paths reach ffmpeg in the system's own form.
                Dim TmpInfo As New ProcessStartInfo(ConvertExe, "-y -loglevel error -i """ & PathFullAvi.Replace("\"c, Path.DirectorySeparatorChar) & """ -map 0:v:0 -map 0:a? -c:v libx264 -c:a aac -f mp4 """ & PathFullMP4.Replace("\"c, Path.DirectorySeparatorChar) & """")
                TmpInfo.UseShellExecute = False
                TmpInfo.CreateNoWindow = True
                TmpInfo.RedirectStandardError = True
                Dim TmpProcess As Process = Process.Start(TmpInfo)
                Dim TmpLog As String = TmpProcess.StandardError.ReadToEnd
                TmpProcess.WaitForExit()
                If PathTempDir <> "" Then
                    Directory.CreateDirectory(PathTempDir)
                    File.WriteAllText(PathTempDir & "Avi2Mp4.log", TmpLog)
                End If
                If TmpProcess.ExitCode <> 0 OrElse Not File.Exists(PathFullMP4) Then ReturnCode = EnumReturnCodeType.ConvertError
            Catch ex As System.ComponentModel.Win32Exception
                ReturnCode = EnumReturnCodeType.ConvertExeNotFound
            End Try
            CloseProgressForm()
        End If
        If TmpIsShowMsg AndAlso ReturnCode <> EnumReturnCodeType.None Then
            MessageBox.Show(App.Lang(ReturnCode.ToString), App.Lang("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub ShowProgressForm()
        ProgressForm = New Form
        ProgressForm.Text = App.Lang("acting")
        ProgressForm.FormBorderStyle = FormBorderStyle.FixedToolWindow
        ProgressForm.ClientSize = New Size(300, 30)
        ProgressForm.StartPosition = If(Parent Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
        Dim TmpBar As New ProgressBar
        TmpBar.Style = ProgressBarStyle.Marquee
        TmpBar.Dock = DockStyle.Fill
        ProgressForm.Controls.Add(TmpBar)
        ProgressForm.Show(Parent)
        ProgressForm.Refresh()
    End Sub

    Private Sub CloseProgressForm()
        If ProgressForm IsNot Nothing Then
            ProgressForm.Close()
            ProgressForm.Dispose()
            ProgressForm = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseProgressForm()
    End Sub
End Class
