' The half of AllListUpdatingWizard/MetadataImportView that the first commit lacks: the page calls ButtonsColumnCheck
' where its twin (Wizards/UpdateViews/MappingOptions) clears the error marker that a failed check left (FormView.ClearError),
' in the same handlers (file name, sheet, browse, clear).
Namespace AllListUpdatingWizard
    Partial Public Class MetadataImportView

        Private Sub ButtonsColumnCheck()
            ClearError()
        End Sub

    End Class
End Namespace
