Imports System.IO

''' <summary>
''' How far an outside encoder is, read from the "NN%" in its output lines.
''' </summary>
Public Class ClassProgress
    Public PercentDouble As Double = 0
End Class

''' <summary>
''' Runs an outside console encoder as "ExeFullPath Options InFile OutFile" and reports each output
''' line (stderr when IsOutputInError) with the percentage found in it. Done is raised when the
''' program ends, Canceled after Cancel.
''' </summary>
Public Class ClassCallExe
    Public IsOutputInError As Boolean = False
    Public ExeFullPath As String = ""
    Public InFile As String = ""
    Public OutFile As String = ""
    Public Options As String = ""

    Public Event Progress(ByRef Progress As ClassProgress, ByVal LineMsg As String)
    Public Event Done()
    Public Event Canceled()

    Private RunProcess As Process
    Private IsCanceled As Boolean = False

    Public Sub Start(ByVal Wait As Boolean)
        ' A program named without its folder ("lame.exe") is found on the PATH by its plain name.
        Dim TmpExe As String = ExeFullPath
        If Not File.Exists(TmpExe) AndAlso Path.GetDirectoryName(TmpExe) = "" Then TmpExe = Path.GetFileNameWithoutExtension(TmpExe)
        ' The program's backslash paths reach the outside program in the system's own form.
        Dim TmpInfo As New ProcessStartInfo(TmpExe, Options & " """ & InFile.Replace("\"c, Path.DirectorySeparatorChar) & """ """ & OutFile.Replace("\"c, Path.DirectorySeparatorChar) & """")
        TmpInfo.UseShellExecute = False
        TmpInfo.CreateNoWindow = True
        TmpInfo.RedirectStandardOutput = Not IsOutputInError
        TmpInfo.RedirectStandardError = IsOutputInError
        IsCanceled = False
        RunProcess = Process.Start(TmpInfo)
        If Wait Then ReadOutput()
    End Sub

    Private Sub ReadOutput()
        Dim TmpReader As StreamReader = If(IsOutputInError, RunProcess.StandardError, RunProcess.StandardOutput)
        Dim TmpProgress As New ClassProgress
        Dim TmpLine As New Text.StringBuilder
        Dim TmpChar As Integer = TmpReader.Read
        ' Encoders redraw their progress line with CR, so CR ends a line as LF does.
        While TmpChar >= 0
            If TmpChar = 13 OrElse TmpChar = 10 Then
                If TmpLine.Length > 0 Then
                    Dim TmpMatch As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(TmpLine.ToString, "(\d+(?:\.\d+)?)\s*%")
                    If TmpMatch.Success Then TmpProgress.PercentDouble = Val(TmpMatch.Groups(1).Value)
                    RaiseEvent Progress(TmpProgress, TmpLine.ToString)
                    TmpLine.Length = 0
                End If
            Else
                TmpLine.Append(ChrW(TmpChar))
            End If
            TmpChar = TmpReader.Read
        End While
        RunProcess.WaitForExit()
        If Not IsCanceled Then RaiseEvent Done()
    End Sub

    Public Sub Cancel()
        IsCanceled = True
        If RunProcess IsNot Nothing AndAlso Not RunProcess.HasExited Then
            RunProcess.Kill()
            RunProcess.WaitForExit()
        End If
        RaiseEvent Canceled()
    End Sub
End Class
