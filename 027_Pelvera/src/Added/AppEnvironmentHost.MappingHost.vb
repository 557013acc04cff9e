' The mapping host of the other version's mapping dialogs (ActivityExport MappingForm, ColumnMappingForm2), missing
' from the first commit, written from their calls: the window that opens them (ActivityExport MetadataMappingForm,
' out of the build, hands itself in) selects and moves through its mapping rows, writes a row back and tells whether
' the destination's content approval is on; the row's current values are read through IFormComponents.
Namespace AppEnvironmentHost

    Public Interface IMappingHost
        ''' <summary>Selects the mapping row of a destination column; False when it has none.</summary>
        Function DoSelect(ByVal destination As String) As Boolean
        ''' <summary>Writes a mapping row (destination, source type, source value, alternate value); isFile: the
        ''' file mapping, else the folder mapping.</summary>
        Sub ModifyListView(ByVal destination As String, ByVal sourceType As String, ByVal sourceValue As String, ByVal alternateValue As String, ByVal isFile As Boolean)
        Function DoNext() As Boolean
        Function DoPrevious() As Boolean
        Function CanMoveNext() As Boolean
        Function CanMovePrevious() As Boolean
        Function IsFileContentApprovalEnabled() As Boolean
        Function IsFolderContentApprovalEnabled() As Boolean
    End Interface

    ''' <summary>The selected mapping row's values.</summary>
    Public Interface IFormComponents
        Property Destination As String
        Property Source As String
        Property SourceType As String
        Property AlternateValue As String
        Property ISFile As Boolean
    End Interface

End Namespace
