Namespace Pelvera.Dockit.UIManagement.Dialogs
    Partial Public Class SelectItemsDialog
        Implements Pelvera.Dockit.Importing.Model.IFilesystemImporttoLibrary, ISPSite

    End Class
End Namespace
