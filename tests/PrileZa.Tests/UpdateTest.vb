''' <summary>
''' The start-up check for a new version (RunAutoUpDate) with update3.upd beside the program.
''' </summary>
Public Class UpdateTest

    ''' <summary>
    ''' Runs the check once on its own thread, as Form1_Load starts it, and returns the captions of
    ''' the questions it asked, each answered No; a question not on the window's thread is marked.
    ''' </summary>
    Private Shared Function Check(ByVal TmpUpd As String) As List(Of String)
        Dim TmpFile As String = App.Path & "update3.upd"
        If TmpUpd Is Nothing Then File.Delete(TmpFile) Else File.WriteAllText(TmpFile, TmpUpd, Text.Encoding.Unicode)
        Dim TmpAsked As New List(Of String)
        Dim TmpTimer As New Timer With {.Interval = 100}
        AddHandler TmpTimer.Tick, Sub()
                                      For Each TmpForm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                          If TmpForm.Modal AndAlso TmpForm.Visible Then
                                              TmpAsked.Add(TmpForm.Text & If(TmpForm.InvokeRequired, " (not on the window's thread)", ""))
                                              TmpForm.DialogResult = DialogResult.No
                                          End If
                                      Next
                                  End Sub
        TmpTimer.Start()
        Dim TmpMain As Form1Main = Program.Main
        Dim TmpCheck As New Threading.Thread(Sub() Program.Run(TmpMain, "RunAutoUpDate"))
        TmpCheck.Start()
        While Not TmpCheck.Join(10)
            Application.DoEvents()
        End While
        TmpTimer.Dispose()
        File.Delete(TmpFile)
        Return TmpAsked
    End Function

    <Fact>
    Public Sub OnlyANewerVersionAsksToUpdate()
        Assert.Empty(Check(Nothing))
        Assert.Empty(Check("Version = " & App.Version & vbCrLf & "Path = /tmp"))
        Assert.Equal(New String() {App.Text}, Check("Version = V 9.99.20991231" & vbCrLf & "Path = /tmp").ToArray)
    End Sub
End Class
