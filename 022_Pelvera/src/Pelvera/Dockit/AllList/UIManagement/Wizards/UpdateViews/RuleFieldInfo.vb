' Holds one field's display name, internal name, category, type and source, and builds strings
' that pair a name with its category in guillemets.
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
    Public Class RuleFieldInfo
        Public Property FieldName As String
        Public Property FieldCategory As String
        Public Property FieldInternalName As String
        Public Property FieldType As String
        Public Property FieldFrom As FieldComeFrom = FieldComeFrom.MetadataFile
        Sub New(ByVal fieldName As String, ByVal fieldCategory As String, ByVal internalName As String, ByVal fieldType As String, ByVal fieldFrom As FieldComeFrom)
            Me.FieldName = fieldName
            Me.FieldCategory = fieldCategory
            Me.FieldInternalName = internalName
            Me.FieldType = fieldType
            Me.FieldFrom = fieldFrom
        End Sub

        ''' <summary>
        ''' With FieldName "Title" and FieldCategory "Document" this returns "Title«Document»", so
        ''' equal names in different categories stay distinct.
        ''' </summary>
        Overrides Function ToString() As String
            Return Me.FieldName + "«" + Me.FieldCategory + "»"
        End Function
        ''' <summary>
        ''' Follows the same pattern as ToString but uses FieldInternalName in place of the display
        ''' name.
        ''' </summary>
        Public Function InternalName() As String
            Return Me.FieldInternalName + "«" + Me.FieldCategory + "»"
        End Function
    End Class
End Namespace
