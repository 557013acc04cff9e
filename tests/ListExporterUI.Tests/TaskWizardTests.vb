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
            If TypeOf child Is WizardViews.FormView Then Return child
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

    ''' <summary>
    ''' The list export wizard's steps follow the task's choices (ExportTaskView.Validate): a saved task that exports
    ''' neither files nor a metadata file drops the five file and metadata-file steps of the twelve, leaving seven.
    ''' </summary>
    <Fact>
    Public Sub ASavedTaskWithoutFilesOrMetadataOpensWithSevenSteps()
        Dim taskName As String = "t20-wizard-" & Guid.NewGuid().ToString("N")
        Dim taskType As String = App.Strings.StringTable.ExportTaskViewType()
        Dim saved As Pelvera.SPListX.Exporting.Model.TaskSettings = Pelvera.SPListX.Exporting.Model.TaskSettings.CreateTaskSettings(String.Empty, taskType)
        saved.SetTaskName(taskName)
        saved.FileOptions.ExportPhysicalFile = False
        saved.Metadata.CreateMetadataFile = False
        Assert.True(saved.Save())
        Dim banner As String = Nothing
        Try
            Dim wizard As App.Core.ITaskWizard = New TaskWizard.TaskWizardHost()
            wizard.TaskName = taskName
            wizard.TaskType = taskType
            Using timer As New Timer With {.Interval = 50}
                AddHandler timer.Tick, Sub()
                                           For Each openForm As Form In Application.OpenForms
                                               Dim shown As TaskWizard.TaskWizardForm = TryCast(openForm, TaskWizard.TaskWizardForm)
                                               If shown IsNot Nothing AndAlso shown.Visible AndAlso banner Is Nothing Then
                                                   timer.Stop()
                                                   banner = shown.Controls.Find(App.Strings.StringTable.BannerTitleLabelName(), True)(0).Text
                                                   shown.DialogResult = DialogResult.OK
                                                   Exit For
                                               End If
                                           Next
                                       End Sub
                timer.Start()
                wizard.ShowWizard()
            End Using
        Finally
            System.IO.Directory.Delete(System.IO.Path.GetDirectoryName(saved.GetSettingsPath()), True)
        End Try
        ' The banner reads "<step> 1 <of> 7: <page title>".
        Assert.NotNull(banner)
        Assert.EndsWith("7", banner.Substring(0, banner.IndexOf(": ")))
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
