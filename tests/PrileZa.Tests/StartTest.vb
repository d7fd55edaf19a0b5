''' <summary>
''' The start up to the licence check, with the data the program ships.
''' </summary>
Public Class StartTest

    <Fact>
    Public Sub StartLoadsLanguageListsAndColumns()
        ' Getting Main runs the start steps on the first use only.
        Dim TmpMain As Form1Main = Program.Main
        Assert.Equal("EN-English", App.Lang.SetLang)
        Assert.Equal(26, TmpMain.JkDataView1.ColumnCount)
        Assert.True(LangNdx.Lang.Count > 0)
        Assert.True(LangNdx.Ndx.GroupCount > 0)
        Assert.True(TmpMain.ComboBoxLang.Items.Count > 0)
        Assert.True(TmpMain.ComboBoxSinger1Country.Items.Count > 0)
        Assert.True(TmpMain.ListBoxFilter.Items.Count > 0)
    End Sub

    <Fact>
    Public Sub LanguageLookupJoinsKeysAndReturnsAMissingKeyUpperCased()
        Dim TmpLang As New ClassLanguage
        Dim TmpDir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Directory.CreateDirectory(TmpDir)
        ' The single-slash line is not taken as a key, so at the end its lookup comes back
        ' upper-cased as a missing key. The \n in a value becomes CRLF.
        File.WriteAllText(Path.Combine(TmpDir, "x.message.txt"), "// XX-Test" & vbCrLf & "/ comment=no" & vbCrLf & "Yes = Sure\nthing" & vbCrLf & "No=Never", Text.Encoding.Unicode)
        File.WriteAllText(Path.Combine(TmpDir, "x.control.txt"), "", Text.Encoding.Unicode)
        TmpLang.Dir = TmpDir
        TmpLang.SetLang = "XX-Test"
        ' The folder is deleted before any lookup, which shows that setting SetLang reads the
        ' files at once.
        Directory.Delete(TmpDir, True)
        Assert.Equal("Sure" & vbCrLf & "thing", TmpLang("yes"))
        ' Two keys are joined with no separator, and the key case is ignored.
        Assert.Equal("Sure" & vbCrLf & "thingNever", TmpLang("Yes", "NO"))
        Assert.Equal("MISSING KEY", TmpLang("Missing key"))
        Assert.Equal("/ COMMENT", TmpLang("/ comment"))
    End Sub

    <Fact>
    Public Sub LangNdxReadsGroupIdTextLinesAndSkipsComments()
        Dim TmpLangFile As String = Path.GetTempFileName
        Dim TmpNdxFile As String = Path.GetTempFileName
        ' Each line is group=id=text, and lines starting with // are skipped.
        File.WriteAllText(TmpLangFile, "// languages" & vbCrLf & "1=3=台語" & vbCrLf & "1=1=國語", Text.Encoding.Unicode)
        File.WriteAllText(TmpNdxFile, "1=2=二字部" & vbCrLf & "// index" & vbCrLf & "1=1=一字部", Text.Encoding.Unicode)
        Dim TmpLangNdx As New ClassLangNdx(TmpLangFile, TmpNdxFile)
        File.Delete(TmpLangFile)
        File.Delete(TmpNdxFile)
        Assert.Equal(2, TmpLangNdx.Lang.Count)
        Assert.Equal("國語", TmpLangNdx.AllDataLangId2Str(1))
        Assert.Equal("台語", TmpLangNdx.AllDataLangId2Str(3))
        Assert.Equal("二字部", TmpLangNdx.AllDataNdxId2Str(1, 2))
        ' The index texts come back ordered by id, 1 then 2, though the file lists 2 first.
        Assert.Equal(New String() {"一字部", "二字部"}, TmpLangNdx.Ndx.GetAllStr(1))
    End Sub

    <Fact>
    Public Sub PinyinOfAChineseNameInBothForms()
        Dim TmpMain As Form1Main = Program.Main
        Assert.Equal("YueLiang", MyPinYin.GetPinyinFull("月亮"))
        Assert.Equal("YL", MyPinYin.GetPinyinQuick("月亮"))
        Assert.Equal("ㄩㄌ", MyPinYin.GetPinyinTwQuick("月亮"))
        ' Tw2PinYin turns the zhuyin initials ㄩㄌ back into the Latin quick form YL.
        Assert.Equal("YL", MyPinYin.Tw2PinYin(MyPinYin.GetPinyinTwQuick("月亮")))
    End Sub
End Class
