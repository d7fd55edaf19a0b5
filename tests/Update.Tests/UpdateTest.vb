''' <summary>
''' update3.exe's job, run as PrileZa runs it, and the rule of Module1 it rests on: the
''' name=value split of update3.upd.
''' </summary>
Public Class UpdateTest

    Private Shared Function NewFolder() As String
        Dim TmpDir As String = Path.Combine(Path.GetTempPath(), "upd" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(TmpDir)
        Return TmpDir
    End Function

    <Fact>
    Public Sub MainCopiesTheNewVersionAndStartsTheProgramAgain()
        Dim App As String = NewFolder(), NewVer As String = NewFolder(), Later As String = NewFolder()
        File.Copy(GetType(Module1).Assembly.Location, Path.Combine(App, "update3.exe"))
        File.WriteAllText(Path.Combine(App, "a.txt"), "old")
        File.WriteAllText(Path.Combine(App, "keep.txt"), "keep")
        File.WriteAllText(Path.Combine(App, "update3.upd"), "Version=V 2" & vbCrLf & "Path=" & NewVer & vbCrLf & "Run=update3.exe" & vbCrLf, Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(NewVer, "a.txt"), "new")
        File.WriteAllBytes(Path.Combine(NewVer, "b.dat"), New Byte(1535) {})
        ' The running updater is not overwritten: this one would not start.
        File.WriteAllText(Path.Combine(NewVer, "update3.exe"), "not a program")
        ' The restarted program here is update3 again; the new version's settings send it to Later.
        File.WriteAllText(Path.Combine(NewVer, "update3.upd"), "Path=" & Later & vbCrLf)
        File.WriteAllText(Path.Combine(Later, "restarted.txt"), "yes")

        Dim Run As New ProcessStartInfo("mono", """" & Path.Combine(App, "update3.exe") & """")
        Run.UseShellExecute = False
        Run.RedirectStandardOutput = True
        Dim Shown As String
        Using P As Process = Process.Start(Run)
            Shown = P.StandardOutput.ReadToEnd()
            P.WaitForExit()
            Assert.Equal(0, P.ExitCode)
        End Using

        Assert.Contains("b.dat  1.50 KB", Shown)
        Assert.Equal("new", File.ReadAllText(Path.Combine(App, "a.txt")))
        Assert.Equal(1536, New FileInfo(Path.Combine(App, "b.dat")).Length)
        Assert.Equal("keep", File.ReadAllText(Path.Combine(App, "keep.txt")))
        Assert.Equal(File.ReadAllBytes(GetType(Module1).Assembly.Location), File.ReadAllBytes(Path.Combine(App, "update3.exe")))
        Dim Waited As Integer = 0
        While Not File.Exists(Path.Combine(App, "restarted.txt")) AndAlso Waited < 200
            Threading.Thread.Sleep(100)
            Waited += 1
        End While
        Assert.True(File.Exists(Path.Combine(App, "restarted.txt")))
        For Each TmpDir As String In {App, NewVer, Later}
            Directory.Delete(TmpDir, True)
        Next
    End Sub

    <Fact>
    Public Sub SplitIniStrKeepsTwoPiecesPerCrLfLine()
        Dim Pairs(,) As String = Nothing
        Assert.Equal(3, SplitIniStr("Path=/a/b" & vbCrLf & "Run=x=y" & vbCrLf & "note" & vbCrLf, "=", Pairs))
        Assert.Equal({"Path", "/a/b", "Run", "x", "", "", "", ""}, Pairs.Cast(Of String)())
        ' Lines end in CR LF; a bare LF does not split.
        Assert.Equal(0, SplitIniStr("Path=/a" & vbLf & "Run=x", "=", Pairs))
    End Sub
End Class
