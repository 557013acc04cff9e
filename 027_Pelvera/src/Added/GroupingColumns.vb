' Written from its callers (Pelvera/Dockit/UIManagement/Dialogs/ImportConditionDialog; 022's ColumnMapping page names it
' too): one entry of a GroupingCombobox's list - the text shown, the group it is listed under and its index.
Namespace Pelvera.DocKIT.Controls
    Public Class GroupingColumns
        Public Property Display As String
        Public Property Group As String
        Public Property Value As Integer
    End Class
End Namespace
