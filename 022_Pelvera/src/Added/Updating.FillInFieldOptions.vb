Imports Pelvera.SharePoint.Remoting

Namespace Pelvera.Dockit.AllList.Updating

    ''' <summary>
    ''' Written from its caller (UpdateViews/MappingLoadOption; no file of the first commit holds it): the fill-in choice
    ''' that the page sets on its task's metadata (032's FillInFieldAppendType) each time it loads and saves. Its one
    ''' member is the choice's default: add no new values.
    ''' </summary>
    Public Enum FillInFieldOptions
        At = FillInFieldAppendType.DoNotAddNewValues
    End Enum

End Namespace
