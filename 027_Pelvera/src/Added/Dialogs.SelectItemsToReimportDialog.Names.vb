' The half of the re-import selection dialog (Pelvera/Dockit/UIManagement/Dialogs/SelectItemsToReimportDialog) that no
' file holds: its column, text, log and process names. The serial number, tick and location columns it reads from the
' task's ReimportItems.ReimportTable are the table's own (010's ItemsToReimport: action serial number, does-include,
' source path); the other names are placeholders (their own names) – the activity columns its non-export branch reads
' (description, under, dimension, attempts, duration, date, status, sender type) are no columns of that table, so those
' rows are skipped as the dialog skips a row that throws. The tick values are the tick box's True/False.
Namespace Pelvera.Dockit.UIManagement.Dialogs
    Partial Friend Class SelectItemsToReimportDialog

        Private Const ActivityAddedBackColor As String = NameOf(ActivityAddedBackColor)
        Private Const CellMouseMoveClassName As String = NameOf(CellMouseMoveClassName)
        Private Const CellMouseMoveMethod As String = NameOf(CellMouseMoveMethod)
        Private Const CheckedValue As Boolean = True
        Private Const ColumnActivityDate As String = NameOf(ColumnActivityDate)
        Private Const ColumnActivityDescription As String = NameOf(ColumnActivityDescription)
        Private Const ColumnActivityDuration As String = NameOf(ColumnActivityDuration)
        Private Const ColumnActivityName As String = NameOf(ColumnActivityName)
        Private Const ColumnActivityStatus As String = NameOf(ColumnActivityStatus)
        Private Const ColumnAttempts As String = NameOf(ColumnAttempts)
        Private Const ColumnDate As String = NameOf(ColumnDate)
        Private Const ColumnDimension As String = NameOf(ColumnDimension)
        Private Const ColumnErrorOccurred As String = NameOf(ColumnErrorOccurred)
        Private Const ColumnErrorStatusImage As String = NameOf(ColumnErrorStatusImage)
        Private Const ColumnItemSource As String = NameOf(ColumnItemSource)
        Private Const ColumnLocation As String = Pelvera.Dockit.Importing.Model.LocalizableString.ImportLogSourcePath
        Private Const ColumnSelect As String = Pelvera.Dockit.Importing.Model.LocalizableString.ImportLogDoesInclude
        Private Const ColumnSerialNumber As String = Pelvera.Dockit.Importing.Model.LocalizableString.ImportLogActionSerialNumber
        Private Const ColumnStatus As String = NameOf(ColumnStatus)
        Private Const ColumnTypeItemSource As String = NameOf(ColumnTypeItemSource)
        Private Const ColumnUnder As String = NameOf(ColumnUnder)
        Private Const ImportActivitySenderType As String = NameOf(ImportActivitySenderType)
        Private Const MeName As String = NameOf(MeName)
        Private Const NoActivityFoundKey As String = NameOf(NoActivityFoundKey)
        Private Const ProgressKey As String = NameOf(ProgressKey)
        Private Const SerialNumberHeading As String = NameOf(SerialNumberHeading)
        Private Const ShouldCheckAnyOneActivityKey As String = NameOf(ShouldCheckAnyOneActivityKey)
        Private Const TaskTypeExport As String = NameOf(TaskTypeExport)
        Private Const TaskTypePromote As String = NameOf(TaskTypePromote)
        Private Const ToReimportDescription As String = NameOf(ToReimportDescription)
        Private Const TypeHeading As String = NameOf(TypeHeading)
        Private Const UncheckedValue As Boolean = False
        Private Const _HasAnyOneMethodName As String = NameOf(_HasAnyOneMethodName)
        Private Const _MethodName As String = NameOf(_MethodName)
        Private Const _PopulateReimportMethodName As String = NameOf(_PopulateReimportMethodName)
        Private Const _startProcessName As String = NameOf(_startProcessName)

    End Class
End Namespace
