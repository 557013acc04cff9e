Imports System.IO

Namespace Retention
    ' Members of the task-history form that its commands call and that no file holds.
    Partial Public Class TaskHistoryForm

        Private Delegate Sub InvokeDelegate()

        ''' <summary>Commands follow the rows: view and remove need a selected run, remove-all any run.</summary>
        Private Sub UpdateControls()
            Dim hasRows As Boolean = TaskHistoryGridView.Rows.Count > 0
            Dim hasSelection As Boolean = TaskHistoryGridView.SelectedRows.Count > 0
            ViewActivityLogButton.Enabled = hasSelection
            RemoveButton.Enabled = hasSelection
            RemoveAllButton.Enabled = hasRows
            OpenLogFolderButton.Enabled = hasRows
        End Sub

        ''' <summary>Opens the activity log of the current run (its task name and type read first, as the other commands do).</summary>
        Private Sub ShowTaskActivityLog()
            If TaskHistoryGridView.CurrentRow IsNot Nothing AndAlso TaskHistoryGridView.CurrentRow.Tag IsNot Nothing Then
                ShowCurrentTaskDetails()
                LoadActivityLogViewerDialog(Me, New ActivityReports.ActivityLogReport(TaskName, TaskType, CStr(TaskHistoryGridView.CurrentRow.Tag)))
            End If
        End Sub

        Private Sub OpenLogFolder()
            Dim folder As String = AppPaths.ActivityLogFolderPathWithoutAppendedDomainUser()
            Directory.CreateDirectory(folder)
            Process.Start(folder)
        End Sub

        ''' <summary>Removes the current run: its activity log file and its row.</summary>
        Private Sub HandleDeleteRequest()
            If TaskHistoryGridView.CurrentRow IsNot Nothing Then DeleteRun(TaskHistoryGridView.CurrentRow)
        End Sub

        ''' <summary>Removes the selected runs (from the background process).</summary>
        Private Sub DeleteSelectedTasks()
            For Each row As DataGridViewRow In TaskHistoryGridView.SelectedRows.Cast(Of DataGridViewRow)().ToList()
                DeleteRun(row)
            Next
        End Sub

        Private Sub DeleteRun(ByVal row As DataGridViewRow)
            Dim logFile As String = If(row.Tag Is Nothing, "", CStr(row.Tag))
            If logFile <> "" AndAlso File.Exists(logFile) Then File.Delete(logFile)
            If TaskHistoryGridView.InvokeRequired Then
                TaskHistoryGridView.Invoke(New InvokeDelegate(Sub() TaskHistoryGridView.Rows.Remove(row)))
            Else
                TaskHistoryGridView.Rows.Remove(row)
            End If
        End Sub

    End Class
End Namespace
