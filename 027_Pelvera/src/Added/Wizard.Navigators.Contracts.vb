' Written from its callers: the Wizard/Navigators wizards (BlankTaskNavigator, MetadataFileNavigator,
' MetadataUpdationNavigator) implement ITaskcontext, which no file of the first commit holds: the task the pages edit
' (the pages read it as IFilesystemImporttoLibrary.Tasksettings, which the navigators implement through this contract)
' and the destination libraries' fields by library title (read by the column mapping page).
Namespace Pelvera.Dockit.UIManagement

    ''' <summary>The context a task wizard's navigator hands its pages: the task and the destination's fields.</summary>
    Public Interface ITaskcontext
        Inherits Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary
        Property FieldsList As System.Collections.Generic.Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection)
    End Interface

End Namespace
