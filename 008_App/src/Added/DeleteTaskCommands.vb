' The two windows' Delete Task items (task manager: DeleteTaskMenuItem/DeleteTaskButton; launcher: the designer's
' "&Delete Task..." menu item addButton, DeleteTaskToolStripMenuItem and the "Delete Task" button copyButton) had no
' handler, and no file holds the deletion. The selected task's schedule is removed first (017
' ScheduleTaskSettings.DeleteTask, which leaves a running or foreign task in place: then nothing is deleted), then the
' task's folder, and the list reloads.
Imports System.IO
Imports Pelvera.Windows.Application.Schedule

Namespace TaskTree
    Partial Public Class MainForm

        Private Sub DeleteSelectedTask(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteTaskMenuItem.Click, DeleteTaskButton.Click
            If TaskTreeGridView.SelectedRows.Count = 0 Then
                Exit Sub
            End If
            ' A task row carries its TaskKey in Tag (as CopySelectedTask reads it); a category row does not.
            Dim selectedRow As DataGridViewRow = TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1)
            If Not TypeOf selectedRow.Tag Is TaskKey Then
                Exit Sub
            End If
            If DeleteTaskCommand.DeleteTask(CType(selectedRow.Tag, TaskKey).TaskName) Then
                ReloadTaskTree()
            End If
        End Sub

    End Class
End Namespace

Namespace Forms
    Partial Public Class MainForm

        Private Sub DeleteSelectedTask(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addButton.Click, DeleteTaskToolStripMenuItem.Click, copyButton.Click
            LoadSelectedTask()
            If DeleteTaskCommand.DeleteTask(TaskName) Then
                LoadTaskList()
            End If
        End Sub

    End Class
End Namespace

Friend NotInheritable Class DeleteTaskCommand

    Private Sub New()
    End Sub

    ''' <summary>Deletes the saved task's schedule and folder; False when nothing was deleted.</summary>
    Friend Shared Function DeleteTask(ByVal taskName As String) As Boolean
        If String.IsNullOrEmpty(taskName) OrElse Not AppEnvironment.AppPaths.TaskExists(taskName) Then
            Return False
        End If
        If ScheduleTaskSettings.IsTaskExists(taskName) AndAlso Not ScheduleTaskSettings.DeleteTask(taskName) Then
            Return False
        End If
        Directory.Delete(Path.GetDirectoryName(Pelvera.SPListX.TaskBase.BuildSettingsPath(taskName)), True)
        Return True
    End Function

End Class
