' The two windows' Copy Task items (task manager: CopyTaskMenuItem/CopyTaskButton; launcher: the designer's "&Copy Task..."
' menu item and "Copy Task" button, fields stopButton/importButton) had no handler. They hand the selected task to 015's
' ActivityReports.TaskCopier, the first commit's copier (ITaskCopier). The new name is asked with an input box, as 015's
' pages ask for names; the copy keeps the source task's schedule account (the copier copies "its schedule account").
Imports Pelvera.SPListX.Exporting.Model

Namespace TaskTree
    Partial Public Class MainForm

        Private Sub CopySelectedTask(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyTaskMenuItem.Click, CopyTaskButton.Click
            If TaskTreeGridView.SelectedRows.Count = 0 Then
                Exit Sub
            End If
            ' A task row carries its TaskKey in Tag (as SelectTaskByName reads it); a category row does not.
            Dim selectedRow As DataGridViewRow = TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1)
            If Not TypeOf selectedRow.Tag Is TaskKey Then
                Exit Sub
            End If
            Dim sourceTaskName As String = CType(selectedRow.Tag, TaskKey).TaskName
            If CopyTaskCommand.CopyTask(sourceTaskName, CopyTaskButton.Text) Then
                ReloadTaskTree()
            End If
        End Sub

    End Class
End Namespace

Namespace Forms
    Partial Public Class MainForm

        Private Sub CopySelectedTask(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stopButton.Click, importButton.Click
            LoadSelectedTask()
            If CopyTaskCommand.CopyTask(TaskName, importButton.Text) Then
                LoadTaskList()
            End If
        End Sub

    End Class
End Namespace

Friend NotInheritable Class CopyTaskCommand

    Private Sub New()
    End Sub

    ''' <summary>Asks the new name and copies the task under it; False when nothing was copied.</summary>
    Friend Shared Function CopyTask(ByVal sourceTaskName As String, ByVal caption As String) As Boolean
        If String.IsNullOrEmpty(sourceTaskName) OrElse Not AppEnvironment.AppPaths.TaskExists(sourceTaskName) Then
            Return False
        End If
        Dim destinationTaskName As String = InputBox(caption, caption, sourceTaskName).Trim()
        ' Cancel gives an empty name.
        Dim source As TaskSettings = TaskSettings.CreateInstance(sourceTaskName, String.Empty)
        If destinationTaskName = String.Empty OrElse source Is Nothing Then
            Return False
        End If
        Dim copier As App.Core.ITaskCopier = New ActivityReports.TaskCopier()
        Return copier.CopyTask(sourceTaskName, destinationTaskName, source.ScheduleSettings.UserName, source.ScheduleSettings.Password)
    End Function

End Class
