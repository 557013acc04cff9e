' The runner field that MigrationProgressForm uses and its designer file does not declare.
Partial Public Class MigrationProgressForm
    Private _taskRunner As AppSupport.ITaskRunner
End Class
