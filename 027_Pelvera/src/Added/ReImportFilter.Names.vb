' The names ReImportFilter (Pelvera/Dockit/UIManagement) reads and no file declares: the columns of its grid – each the
' Name its designer gives that column, as the code also reads row.Cells("Destination") by the designer's name – which
' are the columns of the task's re-import table it fills the grid from, and the module name it logs under.
Namespace Pelvera.Dockit.UIManagement
    Partial Class ReImportFilter
        Private Const _serialNoColumn As String = "SerialColumn"
        Private Const _indexColumn As String = "Index"
        Private Const _includeColumn As String = "DoesIncludeColumn"
        Private Const _settingsColumn As String = "SettingsColumn"
        Private Const _DestinationColumn As String = "Destination"
        Private Const _TotalColumn As String = "TotalColumn"
        Private Const _completedColumn As String = "Completed"
        Private Const _errorsColumn As String = "Errors"
        Private Const _unprocessedColumn As String = "UnprocessedColumn"
        Private Const _sizeColumn As String = "TotalSizeColumn"
        Private Const _moduleName As String = NameOf(ReImportFilter)
    End Class
End Namespace
