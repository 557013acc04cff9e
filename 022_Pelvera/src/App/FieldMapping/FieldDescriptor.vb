' Describes one mappable field by its display name, category, internal name, type and origin, and
' builds two strings that each pair a name with its category.
Imports Pelvera.DocKIT.AllList.UIManagement.Wizards.UpdateViews

Namespace App.FieldMapping

    Public Class FieldDescriptor
        Public Property FieldName As String
        Public Property FieldCategory As String
        Public Property FieldInternalName As String
        Public Property FieldType As String
        Public Property FieldFrom As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal FieldName As String, ByVal FieldCategory As String, ByVal InternalName As String, ByVal FieldType As String, ByVal FieldFrom As FieldComeFrom)
            Me.FieldName = FieldName
            Me.FieldCategory = FieldCategory
            Me.FieldInternalName = InternalName
            Me.FieldType = FieldType
            Me.FieldFrom = FieldFrom
        End Sub

        Public Overrides Function ToString() As String
            ' Gives the display text: FieldName, then FieldCategory wrapped in CategoryPrefix and
            ' CategorySuffix, so name N with category C yields N, prefix, C, suffix.
            Return Me.FieldName & FormulaStrings.CategoryPrefix() & Me.FieldCategory & FormulaStrings.CategorySuffix()
        End Function

        Public Function GetInternalKey() As String
            ' Uses the same layout as ToString but starts with the internal name, so the key
            ' follows FieldInternalName and not the display name.
            Return Me.FieldInternalName & FormulaStrings.CategoryPrefix() & Me.FieldCategory & FormulaStrings.CategorySuffix()
        End Function

    End Class

End Namespace
