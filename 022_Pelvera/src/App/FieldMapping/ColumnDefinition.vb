' Bundles a column's name, title, description, kind and source from UpdateViews into one object,
' filled in a single constructor call.
Imports Pelvera.DocKIT.AllList.UIManagement.Wizards
Namespace App.FieldMapping
Public Class ColumnDefinition

    Public ColumnName As String
    Public ColumnTitle As String
    Public ColumnDescription As String
    ''' <summary>
    ''' The only constructor requires kind and source, so it always overwrites these defaults.
    ''' </summary>
    Public ColumnKind As UpdateViews.ColumnType = UpdateViews.ColumnType.SharePointDefaultColumns
    Public ColumnSource As UpdateViews.ColumnFrom = UpdateViews.ColumnFrom.SPDefault
    Public Sub New(ByVal name As String, ByVal title As String, ByVal description As String, ByVal kind As UpdateViews.ColumnType, ByVal source As UpdateViews.ColumnFrom)
        ColumnName = name
        ColumnTitle = title
        ColumnDescription = description
        ColumnKind = kind
        ColumnSource = source
    End Sub

End Class
End Namespace
