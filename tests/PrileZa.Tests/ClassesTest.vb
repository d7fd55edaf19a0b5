''' <summary>
''' Rules of the classes PrileZa lacked, where the jobs rest on them.
''' </summary>
Public Class ClassesTest

    <Fact>
    Public Sub EncodingTwiceWithOneCodeGivesTheFileBack()
        Dim TmpFile As String = Path.GetTempFileName
        Dim Plain As Byte() = {0, 1, 2, 250, 251, 252, 7}
        File.WriteAllBytes(TmpFile, Plain)
        Dim Enc As New ClassEvmeTorEnc With {.ReadToBytes = True, .SouFile = TmpFile, .DstFile = TmpFile, .Code = &H1234}
        Enc.Run()
        Dim Encoded As Byte() = File.ReadAllBytes(TmpFile)
        Assert.NotEqual(Plain, Encoded)
        Assert.False(Enc.IsRun)
        Enc.Run()
        Assert.Equal(Plain, File.ReadAllBytes(TmpFile))
        File.Delete(TmpFile)
    End Sub

    <Fact>
    Public Sub EncodedExtensionsFollowTheSongFileTypes()
        Dim Enc As New ClassEvmeTorEnc
        Assert.Equal(".MGX", Enc.ExtensionChangeToEnc(".mpg"))
        Assert.Equal(".M4X", Enc.ExtensionChangeToEnc(".AVI"))
        Assert.Equal(".MPG", Enc.ExtensionChangeToNoEnc(".MGX"))
        Assert.True(Enc.ExtensionIS(".CGX"))
        Assert.False(Enc.ExtensionIS(".CDG"))
        Assert.Equal(".TXT", Enc.ExtensionChangeToEnc(".TXT"))
    End Sub
End Class
