' The status dialog's Cancel only set a flag that worker code polls (CancelRequested). Part 039's progress reporters
' (MetadataViewer's metadata, browser and task activity screens) also react when the user clicks it: the dialog and its
' controller hand the click on as an event.
Namespace WizardViews

    Partial Public Class StatusDialog
        Public Event CancelClicked As EventHandler

        Private Sub OnCancelClicked(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
            RaiseEvent CancelClicked(Me, e)
        End Sub
    End Class

    Partial Public Class StatusDialogController
        Public Event CancelClicked As EventHandler

        Private Sub statusDialog_CancelClicked(ByVal sender As Object, ByVal e As EventArgs) Handles _statusDialog.CancelClicked
            RaiseEvent CancelClicked(sender, e)
        End Sub
    End Class

End Namespace
