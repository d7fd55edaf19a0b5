' Converts an audio file to MP3 by driving an external executable through a ClassCallExe instance,
' first decoding an .AC3 source to a temporary WAV file when needed. ToMp3 runs the conversion on
' the caller's thread, while ToMp3＿Thread runs it on a new thread. Both validate their inputs and
' then pass the paths to RunToMp3 through the shared SrcPath and DstPath fields. The runner's
' events update the public ProgressValue and IsRun fields, which callers poll.
Imports System.IO
Imports System.Threading

Public Class ClassAudio2MP3
    Private WithEvents CallExe As New ClassCallExe
    Private _Thread As Thread
    Private TempDir As String = ""

    Public ProgressMax As Integer = 100
    Public ProgressMin As Integer = 0
    Public ProgressValue As Integer = 0
    Public Bitrate As Integer = 192
    Public Hz As Double = 44100
    Public IsRun As Boolean = False
    Public IsHaveError As Boolean = False

    Private IsHaveRun2 As Boolean = False
    Private NowRunCount As Integer = 0

    Private _ExeFullPath As String = ""
    Public WavToMp3Exe As String = "lame.exe"
    Public Ac3ToWavExe As String = "lame.exe"

    Private SrcPath As String = ""
    Private DstPath As String = ""

    ''' <summary>
    ''' Builds the temp folder path using the separator found in the application path, so "C:\App"
    ''' becomes "C:\App\Temp\".
    ''' </summary>
    Sub New()
        CallExe.IsOutputInError = True
        TempDir = My.Application.Info.DirectoryPath
        Dim TmpStr As String = ""

        If TempDir.IndexOf("\") >= 0 Then
            TmpStr = "\"
        Else
            TmpStr = "/"
        End If

        If Right(TempDir, 1) <> TmpStr Then TempDir += TmpStr
        TempDir += "Temp" + TmpStr
    End Sub

    Private Property ExeFullPath() As String
        Get
            Return _ExeFullPath
        End Get
        Set(ByVal value As String)
            ' A blank value is ignored, so the previous executable path stays in effect.
            Dim path As String = value.Trim
            If path <> "" Then
                _ExeFullPath = path
                CallExe.ExeFullPath = path
            End If
        End Set
    End Property

    Private Sub RunToMp3()
        Dim F As New FileInfo(SrcPath)
        Dim TmpWavFilenName As String = ""
        Dim TmpRunFilenName As String = SrcPath
        Dim RunIsWav As Boolean = False

        IsHaveRun2 = False
        IsRun = True

        ' Only .AC3 sources, in any letter case, take two passes. IsHaveRun2 and NowRunCount tell
        ' the progress handler which half of the bar is in use.
        If F.Extension.ToUpper = ".AC3" Then
            IsHaveRun2 = True
            NowRunCount = 1
            TmpWavFilenName = TempDir + F.Name + ".WAV"
            ExeFullPath = Ac3ToWavExe
            CallExe.InFile = SrcPath
            CallExe.OutFile = TmpWavFilenName
            CallExe.Options = "-c normal -g 0.95 -L -3db -F wav"
            CallExe.Start(True)
            TmpRunFilenName = TmpWavFilenName
        End If

        ' The Canceled handler can clear IsRun during the first pass, which skips encoding.
        If IsRun = True Then
            NowRunCount = 2
            If Bitrate <= 0 Then Bitrate = 192
            ExeFullPath = WavToMp3Exe
            CallExe.InFile = TmpRunFilenName
            CallExe.OutFile = DstPath
            ' Hz is passed in kHz and Bitrate as given, so the defaults give "-s 44.1 -b 192".
            CallExe.Options = "-s " + CStr(Hz / 1000) + _
                " -b " + CStr(Bitrate)
            CallExe.Start(True)
        End If

        ' The temporary WAV is removed whether encoding ran or was skipped.
        If TmpWavFilenName <> "" Then
            If File.Exists(TmpWavFilenName) Then
                File.Delete(TmpWavFilenName)
            End If
        End If
    End Sub

    Public Sub ToMp3(ByVal TmpSrc As String, ByVal TmpDst As String)
        IsHaveError = False
        TmpSrc = TmpSrc.Trim
        TmpDst = TmpDst.Trim

        ' When the source is missing or the destination is blank, only the flags are set and
        ' nothing runs.
        If File.Exists(TmpSrc) = True AndAlso TmpDst <> "" Then
            SrcPath = TmpSrc
            DstPath = TmpDst
            RunToMp3()
        Else
            IsHaveError = True
            IsRun = False
        End If
    End Sub

    Public Sub ToMp3＿Thread(ByVal TmpSrc As String, ByVal TmpDst As String)
        IsHaveError = False
        TmpSrc = TmpSrc.Trim
        TmpDst = TmpDst.Trim

        If File.Exists(TmpSrc) = True AndAlso TmpDst <> "" Then
            SrcPath = TmpSrc
            DstPath = TmpDst
            _Thread = New Thread(AddressOf RunToMp3)
            ' As a foreground thread, it keeps the process alive until the conversion finishes.
            _Thread.IsBackground = False
            _Thread.Name = "RunToMp3"
            _Thread.Start()
        Else
            IsHaveError = True
            IsRun = False
        End If
    End Sub

    Private Sub CallExe_Progress(ByRef Progress As ClassProgress, ByVal LineMsg As String) Handles CallExe.Progress
        If IsHaveRun2 = True Then
            If NowRunCount = 1 Then
                ' In two-pass mode, each pass fills half the bar: 80% in pass one gives 40, and
                ' 80% in pass two gives 90.
                ProgressValue = CInt(Int(Progress.PercentDouble / 2))
            Else
                ProgressValue = CInt(50 + Int(Progress.PercentDouble / 2))
            End If
        Else
            ProgressValue = CInt(Progress.PercentDouble)
        End If
    End Sub

    Private Sub CallExe_Done() Handles CallExe.Done
        ' The end of the first pass only sets 50 and leaves IsRun true, so RunToMp3 goes on to
        ' encode.
        If IsHaveRun2 = True AndAlso NowRunCount = 1 Then
            ProgressValue = 50
        Else
            ProgressValue = ProgressMax
            IsRun = False
        End If
    End Sub

    Private Sub CallExe_Canceled() Handles CallExe.Canceled
        ProgressValue = 0
        IsRun = False
    End Sub

    Public Sub Canceled()
        CallExe.Cancel()
        ' Keeps retrying until the file is gone and swallows delete errors, so a locked file keeps
        ' this loop spinning.
        While File.Exists(DstPath)
            Try
                File.Delete(DstPath)
            Catch ex As Exception

            End Try
        End While
        IsRun = False
    End Sub
End Class
