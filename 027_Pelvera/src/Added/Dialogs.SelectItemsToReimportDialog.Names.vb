' The names SelectItemsToReimportDialog (Pelvera/Dockit/UIManagement/Dialogs) reads and no file declares: the columns
' of its grid and of the task's re-import table, its process, log and message keys, the task types it tells apart, and
' the tick values. Placeholders, their own names; the tick values are the Booleans its grid parses back
' (Boolean.Parse(row.Cells(ColumnSelect).Value.ToString())).
Namespace Pelvera.Dockit.UIManagement.Dialogs
    Partial Class SelectItemsToReimportDialog
        Private Const ColumnSelect As String = NameOf(ColumnSelect)
        Private Const ColumnSerialNumber As String = NameOf(ColumnSerialNumber)
        Private Const ColumnErrorStatusImage As String = NameOf(ColumnErrorStatusImage)
        Private Const ColumnItemSource As String = NameOf(ColumnItemSource)
        Private Const ColumnErrorOccurred As String = NameOf(ColumnErrorOccurred)
        Private Const ColumnAttempts As String = NameOf(ColumnAttempts)
        Private Const ColumnActivityDuration As String = NameOf(ColumnActivityDuration)
        Private Const ColumnActivityDescription As String = NameOf(ColumnActivityDescription)
        Private Const ColumnActivityName As String = NameOf(ColumnActivityName)
        Private Const ColumnActivityStatus As String = NameOf(ColumnActivityStatus)
        Private Const ColumnActivityDate As String = NameOf(ColumnActivityDate)
        Private Const ColumnDimension As String = NameOf(ColumnDimension)
        Private Const ColumnDate As String = NameOf(ColumnDate)
        Private Const ColumnUnder As String = NameOf(ColumnUnder)
        Private Const ColumnTypeItemSource As String = NameOf(ColumnTypeItemSource)
        Private Const ColumnStatus As String = NameOf(ColumnStatus)
        Private Const ColumnLocation As String = NameOf(ColumnLocation)
        Private Const ImportActivitySenderType As String = NameOf(ImportActivitySenderType)
        Private Const SerialNumberHeading As String = NameOf(SerialNumberHeading)
        Private Const TypeHeading As String = NameOf(TypeHeading)
        Private Const ToReimportDescription As String = NameOf(ToReimportDescription)
        Private Const ActivityAddedBackColor As String = NameOf(ActivityAddedBackColor)
        Private Const ProgressKey As String = NameOf(ProgressKey)
        Private Const NoActivityFoundKey As String = NameOf(NoActivityFoundKey)
        Private Const ShouldCheckAnyOneActivityKey As String = NameOf(ShouldCheckAnyOneActivityKey)
        Private Const TaskTypeExport As String = NameOf(TaskTypeExport)
        Private Const TaskTypePromote As String = NameOf(TaskTypePromote)
        Private Const MeName As String = NameOf(SelectItemsToReimportDialog)
        Private Const _MethodName As String = NameOf(_MethodName)
        Private Const _PopulateReimportMethodName As String = NameOf(_PopulateReimportMethodName)
        Private Const _HasAnyOneMethodName As String = NameOf(_HasAnyOneMethodName)
        Private Const _startProcessName As String = NameOf(_startProcessName)
        Private Const CellMouseMoveClassName As String = NameOf(SelectItemsToReimportDialog)
        Private Const CellMouseMoveMethod As String = NameOf(CellMouseMoveMethod)
        Private Const CheckedValue As Boolean = True
        Private Const UncheckedValue As Boolean = False
    End Class
End Namespace
