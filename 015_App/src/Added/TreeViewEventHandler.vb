' The task wizard's call on close (TaskWizard/TaskWizardForm.vb, ITreeViewEventHandler.RefreshTreeView), which no
' file holds: it asks the window that shows the task tree to reload it. A window that shows the tasks handles
' RefreshRequested.
Partial Public Class ITreeViewEventHandler

    ''' <summary>Raised when the saved tasks may have changed and the task tree is to be read again.</summary>
    Public Shared Event RefreshRequested As EventHandler

    Public Shared Sub RefreshTreeView()
        RaiseEvent RefreshRequested(Nothing, EventArgs.Empty)
    End Sub

End Class
