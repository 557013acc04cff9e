' The task manager's (008 App.TaskTree.MainForm) New Task command and the list exporter's task editor it opens (015
' TaskWizard.TaskWizardHost → TaskWizardForm), behind the window's licence check (the window is built, not shown).
Public Class TaskWizardTests

    Public Sub New()
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = System.IO.Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    ''' <summary>The wizard page the form's container panel shows.</summary>
    Private Shared Function PageShownIn(ByVal owner As Control) As Control
        For Each child As Control In owner.Controls
            If TypeOf child Is usynL.FormView Then Return child
            Dim inner As Control = PageShownIn(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub NewTaskOpensTheWizardOnTheExportTypePageOfANewListExportTask()
        Dim shownPage As Control = Nothing
        Using window As New App.TaskTree.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of TaskWizard.TaskWizardForm)(window.NewTaskButton,
                Sub(wizard)
                    shownPage = PageShownIn(wizard)
                    wizard.DialogResult = DialogResult.OK
                End Sub)
        End Using
        Assert.IsType(Of App.Export.Forms.ExportOptionsPage3)(shownPage)
    End Sub

    <Fact>
    Public Sub LauncherNewTaskOpensTheSameWizard()
        Dim shownPage As Control = Nothing
        Using window As New App.Forms.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of TaskWizard.TaskWizardForm)(window.MainToolStripButton_CopyTask,
                Sub(wizard)
                    shownPage = PageShownIn(wizard)
                    wizard.DialogResult = DialogResult.OK
                End Sub)
        End Using
        Assert.IsType(Of App.Export.Forms.ExportOptionsPage3)(shownPage)
    End Sub

End Class
