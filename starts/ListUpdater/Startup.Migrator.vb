' The migrator's start, written beside the list updater's (Startup.vb), behind the same licence check (Main): the
' migrator's main window is not in the first commit, so the start opens, for the named task, what it would open:
'     ListUpdater.exe migrate <task> <task type>     the migrator's task wizard (039 Pelvera.XPlica.UIManagement.
'                                                    TaskWizardManager, whose LibraryTaskWizard picks its pages by the task
'                                                    type: Default, BatchTask, any other = bulk); a name that no saved
'                                                    task has opens the wizard for a new task
'     ListUpdater.exe publish <task> <task type>     the publish wizard (039 TaskWizards.FileExportTask.ShowWizard →
'                                                    TaskWizardForm, whose navigator App.ExportTasks.ExportTaskView walks
'                                                    the ExportWizard pages); Finish saves the task
'     ListUpdater.exe reimport <task> <task type> <history folder>
'                                                    the re-import of a run's failed and unprocessed entries (039
'                                                    ReImportFilter on the saved task, its history folder under the
'                                                    given folder); OK saves the task's re-import file and marks the
'                                                    task a re-import
'     ListUpdater.exe activity <task> <task type> <run's activity log folder>
'                                                    the task activity viewer of a run (039 Pelvera.XPlica.UIManagement.
'                                                    TaskActivityViewer in its window Dialogs.ActivityLogViewerDialog), the
'                                                    run handed in as the history record TaskValidationActivityController
'                                                    (task, type, log folder), whose LoadActivityLogViewerDialog opens them
' A saved migrator task runs through 042 (AppTaskMonitor.exe).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("MigratorUI.Tests")>

Partial Module Startup

    ''' <summary>The migrator's verbs: True when the first argument names one (the rest is then its task and type).</summary>
    Friend Function IsMigratorVerb(ByVal arguments() As String) As Boolean
        Return arguments.Length > 0 AndAlso (String.Equals(arguments(0), "migrate", StringComparison.OrdinalIgnoreCase) OrElse
                                             String.Equals(arguments(0), "publish", StringComparison.OrdinalIgnoreCase) OrElse
                                             String.Equals(arguments(0), "reimport", StringComparison.OrdinalIgnoreCase) OrElse
                                             String.Equals(arguments(0), "activity", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Opens what the migrator's verb names; False when the arguments name nothing or the wizard was not finished.</summary>
    Friend Function RunMigrator(ByVal arguments() As String) As Boolean
        If arguments.Length = 4 AndAlso String.Equals(arguments(0), "reimport", StringComparison.OrdinalIgnoreCase) Then Return ShowReimportFilter(arguments(1), arguments(2), arguments(3))
        If arguments.Length = 4 AndAlso String.Equals(arguments(0), "activity", StringComparison.OrdinalIgnoreCase) Then Return ShowTaskActivity(arguments(1), arguments(2), arguments(3))
        ' A verb that takes a folder opens nothing without it, as with a missing folder.
        If arguments.Length <> 3 OrElse String.Equals(arguments(0), "reimport", StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(arguments(0), "activity", StringComparison.OrdinalIgnoreCase) Then Return False
        If String.Equals(arguments(0), "publish", StringComparison.OrdinalIgnoreCase) Then Return ShowPublishWizard(arguments(1), arguments(2))
        Return ShowMigratorTaskWizard(arguments(1), arguments(2))
    End Function

    ''' <summary>Opens the publish wizard for the task; True when it was finished (the task saved).</summary>
    Friend Function ShowPublishWizard(ByVal taskName As String, ByVal taskType As String) As Boolean
        Dim task As New TaskWizards.FileExportTask With {.ApplicationPath = Application.StartupPath, .TaskName = taskName, .TaskType = taskType}
        Return task.ShowWizard() = DialogResult.OK
    End Function

    ''' <summary>Opens the re-import selection for the saved task; True when it was closed with OK (the re-import saved).</summary>
    Friend Function ShowReimportFilter(ByVal taskName As String, ByVal taskType As String, ByVal historyPath As String) As Boolean
        If Not Pelvera.XPlica.TaskManagerBase.IsTaskExists(taskName) Then Return False
        Dim settings As Pelvera.XPlica.Exporting.Model.TaskSettings = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(taskName, taskType)
        Using filter As New Pelvera.XPlica.UIManagement.ReImportFilter(settings, historyPath)
            Return filter.ShowDialog() = DialogResult.OK
        End Using
    End Function

    ''' <summary>Opens the task activity viewer for the run whose activity logs the folder holds; False when there is no such folder.</summary>
    Friend Function ShowTaskActivity(ByVal taskName As String, ByVal taskType As String, ByVal activityLogFolder As String) As Boolean
        If Not IO.Directory.Exists(activityLogFolder) Then Return False
        ' The viewer appends the log files' names to the path.
        Dim activityLogPath As String = activityLogFolder.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim run As New Pelvera.XPlica.UIManagement.TaskValidationActivityController(taskName, taskType, String.Empty, String.Empty, String.Empty, String.Empty, activityLogPath)
        Dim viewer As New Pelvera.XPlica.UIManagement.TaskActivityViewer(taskName, taskType)
        run.LoadActivityLogViewerDialog(run, viewer)
        Return True
    End Function

    ''' <summary>Opens the migrator's task wizard; True when it was finished (the task saved).</summary>
    Friend Function ShowMigratorTaskWizard(ByVal taskName As String, ByVal taskType As String) As Boolean
        Dim manager As New Pelvera.XPlica.UIManagement.TaskWizardManager()
        manager.ApplicationPath = Application.StartupPath
        manager.IsNewTask = Not Pelvera.XPlica.TaskManagerBase.IsTaskExists(taskName)
        manager.TaskName = If(manager.IsNewTask, String.Empty, taskName)
        manager.TaskType = taskType
        Return manager.ShowWizard() = DialogResult.OK
    End Function

End Module
