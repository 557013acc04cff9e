' Two column kinds: SharePoint's default columns and columns defined by the user.
Namespace Pelvera.DocKIT.UIManagement.Wizard.Pages
Public Enum ColumnType
    SharePointDefaultColumns
    UserDefinedColumns
End Enum
End Namespace
