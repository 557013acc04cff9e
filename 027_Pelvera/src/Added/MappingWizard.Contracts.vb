' The mapping wizard's contracts (MappingWizard.MappingWizardForm implements them; SetValueForm, the value dialog it opens,
' calls it through them), missing from the first commit, written from the form's Implements clauses and the dialog's calls:
' the selected mapping row's values, writing a row back, moving through the rows, and the domain, user and permission
' mapping grids.
Namespace MetadataMappingContracts

    ''' <summary>The domain and user mapping grids of the wizard.</summary>
    Public Interface IMappingGrids
        Sub ModifyDomainGridView(ByVal newSource As String, ByVal newDestination As String)
        Sub ModifyUserGridView(ByVal newSource As String, ByVal newDestination As String)
        Function GetMappedUsersList() As Dictionary(Of String, String)
        Property UserMappingTable As DataTable
        Property DomainMappingTable As DataTable
    End Interface

    ''' <summary>The permission mapping grid of the wizard.</summary>
    Public Interface IPermissionMapping
        Sub ModifyPermissionGridView(ByVal newSource As String, ByVal newDestination As String)
        Property PermissionMappingTable As DataTable
    End Interface

    ''' <summary>The column mapping list as the value dialog drives it: the template, writing a row, moving through the rows.</summary>
    Public Interface IApprovalMappingView
        ReadOnly Property TemplateName As String
        Property IsFiredByNavigation As Boolean
        ''' <summary>Writes a mapping row (destination, source type, source value, alternate value).</summary>
        Sub ModifyListView(ByVal newDestination As String, ByVal newType As String, ByVal newSource As String, ByVal newDefault As String, ByVal isItemExists As Boolean)
        Function DoNext() As Boolean
        Function DoPrevious() As Boolean
        Function CanMoveNext() As Boolean
        Function CanMovePrevious() As Boolean
        Function IsFileContentApprovalEnabled() As Boolean
    End Interface

    ''' <summary>The selected mapping row's values.</summary>
    Public Interface IColumnMappingHost
        Property Destination As String
        Property SourceType As String
        Property Source As String
        Property AlternateValue As String
        Property ISFile As Boolean
    End Interface

End Namespace
