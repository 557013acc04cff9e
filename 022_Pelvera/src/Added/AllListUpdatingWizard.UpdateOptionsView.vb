' The half of AllListUpdatingWizard/UpdateOptionsView that the first commit lacks: the option handlers call
' UpdateControlBackColor after marking the page dirty, where the page's twin (Wizards/UpdateViews/FileVersionStatusView)
' clears the error marker that a failed check left on a control (FormView.ClearError).
Namespace AllListUpdatingWizard
    Partial Friend Class UpdateOptionsView

        Private Sub UpdateControlBackColor()
            ClearError()
        End Sub

    End Class
End Namespace
