' Pairs a source column name with a target name, an alternate value, and enum values for the
' column's kind and origin, all held in public mutable fields.
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

Public Class ColumnInfo
Public SourceName As String
Public TargetName As String
Public AlternateValue As String
Public Type As ColumnType = ColumnType.SharePointDefaultColumns
Public From As ColumnFrom = ColumnFrom.SPDefault


''' <summary>
''' The only constructor assigns every field, so the defaults on Type and From are always replaced
''' when an instance is built.
''' </summary>
Public Sub New(ByVal sourceName As String, ByVal targetName As String, ByVal alternate As String, ByVal fieldType As ColumnType, ByVal fieldFrom As ColumnFrom)
    Me.SourceName = sourceName
    Me.TargetName = targetName
    Me.AlternateValue = alternate
    Me.Type = fieldType
    Me.From = fieldFrom
End Sub
End Class
End Namespace
