Namespace My

    Partial Friend Class MyApplication
        ''' <summary>
        ''' PrileZa starts this tool as "EVMETOR Print.exe" /lang=&lt;language name&gt; /nokey; the
        ''' name picks the language before the editor opens. An unknown name keeps the default.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            For Each TmpArg As String In e.CommandLine
                If TmpArg.ToLower.StartsWith("/lang=") Then App.Lang.SetLang = TmpArg.Substring(6)
            Next
        End Sub
    End Class
End Namespace
