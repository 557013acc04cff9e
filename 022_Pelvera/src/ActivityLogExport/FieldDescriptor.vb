' Holds one exportable field's display name, internal name, category and type, plus flags for
' numeric and rich-text content. Its two string forms join a name and the category with the same
' two FormulaStrings pieces, so they differ only in which name comes first.
Imports App.FieldMapping

Namespace ActivityLogExport
Public Class FieldDescriptor

#Region "Properties"

    Public Property FieldName() As String
    Public Property FieldInternalName() As String
    Public Property FieldCategory() As String
    Public Property FieldType() As String
    Public Property IsNumericField() As Boolean = False
    Public Property IsRichText() As Boolean = False

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The two flags are optional and default to False, so a caller passing only the four strings
    ''' gets a plain field.
    ''' </summary>
    Public Sub New(ByVal fieldName_ As String, ByVal fieldCategory_ As String, ByVal internalName_ As String, ByVal type_ As String, Optional ByVal isNumericValue_ As Boolean = False, Optional ByVal isRichText_ As Boolean = False)
        Me.FieldName = fieldName_
        Me.FieldCategory = fieldCategory_
        Me.FieldInternalName = internalName_
        Me.FieldType = type_
        Me.IsNumericField = isNumericValue_
        Me.IsRichText = isRichText_
    End Sub
#End Region

#Region "Functions"

    Public Overrides Function ToString() As String
        Return FieldName & FormulaStrings.czx() & FieldCategory & FormulaStrings.czy()
    End Function

    ''' <summary>
    ''' Same layout as ToString, but it leads with the internal name instead of the display name.
    ''' </summary>
    Public Function ToInternalString() As String
        Return FieldInternalName & FormulaStrings.czx() & FieldCategory & FormulaStrings.czy()
    End Function

#End Region

End Class
End Namespace
