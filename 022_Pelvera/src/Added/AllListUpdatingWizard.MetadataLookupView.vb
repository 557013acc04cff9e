' The half of AllListUpdatingWizard/MetadataLookupView that the first commit lacks: the page asks GetFieldError whether
' a check left an error on a control, where its twin (Wizards/UpdateViews/LookupFileView) asks FormView.GetError.
Namespace AllListUpdatingWizard
    Partial Public Class MetadataLookupView

        Private Function GetFieldError(ByVal targetControl As Control) As String
            Return GetError(targetControl)
        End Function

    End Class
End Namespace
