' The lookup file preview that AllListUpdatingWizard/MetadataLookupView opens (CredentialDialogs.LookupPreviewDialog),
' declared in no file: its twin (Wizards/UpdateViews/LookupFileView) opens Dialogs.DataFileViewerDialog at the same
' place with the same RowCount/DataFilePageReader, so it is that dialog under this name.
Namespace CredentialDialogs

    Public Class LookupPreviewDialog
        Inherits Pelvera.Dockit.AllList.UIManagement.Dialogs.DataFileViewerDialog
    End Class

End Namespace
