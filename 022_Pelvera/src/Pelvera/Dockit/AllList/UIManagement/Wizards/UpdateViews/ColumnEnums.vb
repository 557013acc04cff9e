' Fixed integer codes for where a column's value comes from, whether a column is a default or
' user-defined one, and where a field originates.
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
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
