' Integer-backed enumerations naming where a column's or field's value comes from and whether a
' column is a SharePoint default or user-defined; FieldDescriptor stores a FieldComeFrom.
Namespace Pelvera.DocKIT.AllList.UIManagement.Wizards.UpdateViews

    Public Enum ColumnFrom As Integer
        SPDefault = 0
        MetadataFile = 1
        FileProperties = 2
        CustomProperties = 3
        UseFunction = 4
        Specific = 5
    End Enum

    Public Enum ColumnType As Integer
        SharePointDefaultColumns = 0
        UserDefinedColumns = 1
    End Enum

    Public Enum FieldComeFrom As Integer
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum

End Namespace
