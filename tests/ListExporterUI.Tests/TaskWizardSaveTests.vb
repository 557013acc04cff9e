Imports System.IO
Imports Pelvera.SPListX.Exporting.Model

' Jobs 1 and 2 from the list-exporter task manager (008 App.TaskTree.MainForm): New Task opens 015's wizard
' (TaskWizard.TaskWizardHost → TaskWizardForm), whose Next/Back hand the navigator its own step values; Copy and Delete
' act on the task selected in the window's tree (008 Added/CopyTaskCommands.vb → 015 ActivityReports.TaskCopier,
' Added/DeleteTaskCommands.vb).
Public Class TaskWizardSaveTests

    Public Sub New()
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    Private Shared Function PageShownIn(ByVal owner As Control) As Control
        For Each child As Control In owner.Controls
            If TypeOf child Is usynL.FormView AndAlso child.Visible Then Return child
            Dim inner As Control = PageShownIn(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Answers each open dialog of type T in turn, one answer a tick, until all are given.</summary>
    Private Shared Sub ClickAndAnswerInTurn(Of T As Form)(ByVal item As ToolStripItem, ByVal answers As Action(Of T)())
        Dim given As Integer = 0
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each openForm As Form In Application.OpenForms
                                           If TypeOf openForm Is T AndAlso openForm.Visible AndAlso given < answers.Length Then
                                               Dim shown As T = DirectCast(openForm, T)
                                               Dim answer As Action(Of T) = answers(given)
                                               given += 1
                                               If given = answers.Length Then timer.Stop()
                                               ' Answered after the tick, so that a box the answer opens gets its own tick.
                                               shown.BeginInvoke(New MethodInvoker(Sub() answer(shown)))
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            item.PerformClick()
        End Using
        Assert.Equal(answers.Length, given)
    End Sub

    <Fact>
    Public Sub NewTaskWizardStepsForwardToTheSitePageAndBack()
        Dim pages As New List(Of String)
        Using window As New App.TaskTree.MainForm()
            ClickAndAnswerInTurn(Of TaskWizard.TaskWizardForm)(window.NewTaskButton, {
                Sub(wizard)
                    pages.Add(PageShownIn(wizard).GetType().Name)
                    DirectCast(wizard.Controls.Find(App.Strings.StringTable.DecodeAt25680Len20(), True)(0), Button).PerformClick()
                    pages.Add(PageShownIn(wizard).GetType().Name)
                    DirectCast(wizard.Controls.Find(App.Strings.StringTable.DecodeAt23998Len20(), True)(0), Button).PerformClick()
                    pages.Add(PageShownIn(wizard).GetType().Name)
                    wizard.DialogResult = DialogResult.OK
                End Sub})
        End Using
        Assert.Equal({"ExportOptionsPage3", "SiteConnectionPage", "ExportOptionsPage3"}, pages)
    End Sub

End Class
