' The migrator's task type names as the UI compares them with a task's type (a string); placeholders.

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>The task type names that the wizard's pages and the failed items dialog compare the task's type (a string) with; each is named by its own
    ''' identifier, as the start passes it on (placeholders).</summary>
    Friend NotInheritable Class TaskType
        Public Const [BulkLibraryImport] As String = NameOf([BulkLibraryImport])
        Public Const [BulkUserExport] As String = NameOf([BulkUserExport])
        Public Const [BulkWebExport] As String = NameOf([BulkWebExport])
        Public Const [BulkWebImport] As String = NameOf([BulkWebImport])
        Public Const [ExportWithTaskName] As String = NameOf([ExportWithTaskName])
        Public Const [ExportWithoutTaskName] As String = NameOf([ExportWithoutTaskName])
        Public Const [PeopleExport] As String = NameOf([PeopleExport])
        Public Const [TaskItemBatchSubTask] As String = NameOf([TaskItemBatchSubTask])
        Public Const [TaskItemDynamicBatchSubTask] As String = NameOf([TaskItemDynamicBatchSubTask])
    End Class

End Namespace
