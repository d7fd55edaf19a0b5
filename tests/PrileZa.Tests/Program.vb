Imports System.Reflection

' The program's forms and ModuleBase are shared state, as in the running program.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Brings PrileZa to where its start leaves it once the licence check has passed. Form1_Load ends
''' the process at the check (no licence file is made), so it is taken off the program's own main
''' form and its steps before the check are taken here: the grid columns, the sort and the
''' language (ChangeLang), then ActOk as after a passed check, and the window is shown.
''' </summary>
Public Module Program
    Private IsStarted As Boolean = False

    Public ReadOnly Property Main() As Form1Main
        Get
            Dim TmpMain As Form1Main = PrileZa.My.MyProject.Forms.Form1Main
            If Not IsStarted Then
                IsStarted = True
                GetType(Form).GetEvent("Load").RemoveEventHandler(TmpMain, [Delegate].CreateDelegate(GetType(EventHandler), TmpMain, "Form1_Load"))
                For Each TmpName As String In ColumnData.GetColumnNames()
                    TmpMain.JkDataView1.ColumnAdd(TmpName, TypeCode.String, "", Nothing)
                Next
                BaseVar.BaseSort.Type = TmpMain.JkDataView1.SortValue
                Run(TmpMain, "ChangeLang", "EN-English")
                TmpMain.ActOk = True
                TmpMain.Show()
                Application.DoEvents()
            End If
            Return TmpMain
        End Get
    End Property

    ''' <summary>
    ''' Calls a private method of the form, as its menus and buttons do.
    ''' </summary>
    Public Function Run(ByVal TmpForm As Object, ByVal TmpName As String, ByVal ParamArray TmpArgs() As Object) As Object
        Try
            Return TmpForm.GetType.GetMethod(TmpName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(TmpForm, TmpArgs)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function
End Module
