' The credential prompt's Shown handler, which its constructor hooks up and no file holds: written from the form's
' fields: the stored profiles are listed (LoadUsers is otherwise run only after the profile manager closes) and the
' user the caller set (SelectedUser, kept in SelectedUserValue and read nowhere else) is selected.
Namespace MetadataViewer

    Partial Public Class CredentialsForm

        Private Sub CredentialsForm_Shown(ByVal sender As Object, ByVal e As EventArgs)
            LoadUsers()
            SelectItem(UserNameBox, SelectedUserValue)
        End Sub

    End Class

End Namespace
