' The results verb of the list updater's start (Startup.vb), behind the same licence check (Main): the window that lists a
' task's runs is not in the first commit, so the start opens, for the named task and one run, what that window opens:
'     ListUpdater.exe <task> <task type> results <run's activity log folder>
'         022's results viewer Pelvera.Dockit.AllList.UIManagement.UpdateTaskActivityViewer (its tabs; Save writes them to a
'         workbook) in its window CredentialDialogs.TaskActivityForm, for the run whose logs the folder holds (the folder
'         the runner writes, ActivityLogFolder under the run's log folder); the run is 027's ActivityExport.ActivityLogItem
'         (the activity log entry the window moves through, AppEnvironmentHost.IActivityLogController).

Partial Module Startup

    ''' <summary>The results verb: True when the third argument names it (the fourth is then the run's log folder).</summary>
    Friend Function IsResultsVerb(ByVal arguments() As String) As Boolean
        Return arguments.Length = 4 AndAlso String.Equals(arguments(2), "results", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Opens the task's results viewer for the run whose activity logs the folder holds; False when there is no such folder.</summary>
    Friend Function ShowTaskResults(ByVal taskName As String, ByVal taskType As String, ByVal activityLogFolder As String) As Boolean
        If Not IO.Directory.Exists(activityLogFolder) Then Return False
        ' The viewers append the log files' names to the path.
        Dim activityLogPath As String = activityLogFolder.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim run As New ActivityExport.ActivityLogItem(taskName, taskType, String.Empty, String.Empty, String.Empty, String.Empty, activityLogPath)
        Dim viewer As New Pelvera.Dockit.AllList.UIManagement.UpdateTaskActivityViewer(taskName, taskType)
        Using window As New CredentialDialogs.TaskActivityForm(run, viewer)
            window.ShowDialog()
        End Using
        Return True
    End Function

End Module
