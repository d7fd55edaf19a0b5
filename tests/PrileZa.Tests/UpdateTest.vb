''' <summary>
''' The start-up check for a new version (RunAutoUpDate) with update3.upd beside the program.
''' </summary>
Public Class UpdateTest

    ''' <summary>
    ''' Runs the check once and returns the captions of the questions it asked, each answered No.
    ''' </summary>
    Private Shared Function Check(ByVal TmpUpd As String) As List(Of String)
        Dim TmpFile As String = App.Path & "update3.upd"
        If TmpUpd Is Nothing Then File.Delete(TmpFile) Else File.WriteAllText(TmpFile, TmpUpd, Text.Encoding.Unicode)
        Dim TmpAsked As New List(Of String)
        Dim TmpTimer As New Timer With {.Interval = 100}
        AddHandler TmpTimer.Tick, Sub()
                                      For Each TmpForm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                          If TmpForm.Modal AndAlso TmpForm.Visible Then
                                              TmpAsked.Add(TmpForm.Text)
                                              TmpForm.DialogResult = DialogResult.No
                                          End If
                                      Next
                                  End Sub
        TmpTimer.Start()
        Program.Run(Program.Main, "RunAutoUpDate")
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
