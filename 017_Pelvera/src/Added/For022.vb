' The wizard view's error helpers under the names that the list updater's views call (missing from the first
' commit): each shows the message beside the control as FormView.ShowErrorMessage does, or clears the marks
' as ClearError does; SetFocus gives the view the focus back after a message.
Namespace Pelvera.Windows.Application.UI

    Partial Public Class FormView

        Protected Sub ShowControlError(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        End Sub

        Protected Sub SetErrorMessage(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        End Sub

        Protected Sub ShowFieldError(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            ShowErrorMessage(targetControl, message, caption, buttons, icon)
        End Sub

        Protected Sub ClearFieldErrors()
            ClearError()
        End Sub

        Protected Sub SetFocus()
            Me.Focus()
        End Sub

    End Class

End Namespace
