' What the column mapping dialog (Pelvera\XPlica\UIManagement\NewColumnDialog) is handed and no file holds, written from
' it: the mapping controller that takes each mapping the dialog collects (destination, source type, source value,
' blank-source value) into its list, selects an existing destination and gives back that mapping's source, source type
' and alternate value.
Namespace Pelvera.XPlica.UIManagement

    Public Interface IMappingController
        Sub ModifyListView(ByVal destination As String, ByVal sourceType As String, ByVal source As String, ByVal alternateValue As String, ByVal isNew As Boolean)
        Function DoSelect(ByVal destination As String) As Boolean
        ReadOnly Property Source() As String
        ReadOnly Property SourceType() As String
        ReadOnly Property AlternateValue() As String
    End Interface

End Namespace
