' Dialog that collects a run-as user name and password. OK first checks the entry locally, then
' refuses a name already held as a stored credential, then checks the pair against the credential
' store. Only that last success sets DialogResult to OK, which closes the modal form so the caller
' can read UserName and Password. Every failure shows a message and leaves the dialog open for
' another try.
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Namespace CredentialDialogs
Public Class RunAsCredentialsForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private m_UserName As String
    Private m_Password As String

    Public ReadOnly Property UserName() As String
        Get
            Return m_UserName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return m_Password
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If ValidateEntry() = True Then

            ' The fields are assigned before the store checks, so the properties can hold rejected
            ' values and callers should rely on DialogResult. The name is trimmed, but the
            ' password is kept exactly as typed.
            m_UserName = Me.txtUserName.Text.Trim()
            m_Password = Me.txtPassword.Text

            Try

                ' A name already stored as a credential is refused before any validation against
                ' the store is attempted.
                If StoredCredential.Exists(m_UserName, StoredCredentialType.Credential) = False Then

                    If CredentialHelpers.CredentialStore.ValidateCredential(m_UserName, m_Password) = True Then

                        Me.DialogResult = System.Windows.Forms.DialogResult.OK

                    Else

                        System.Windows.Forms.MessageBox.Show("Please enter valid user name and password", "Pelvera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                    End If

                Else

                    System.Windows.Forms.MessageBox.Show("The entered '" & m_UserName & "' user credential is already present. Please enter different credential.", "Pelvera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)

                End If

            Catch ex As Exception

                ' Any exception from the lookup or validation is logged and shown, and the dialog
                ' stays open.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UserCredentialForm", "validateCredential", ex.Message)
                System.Windows.Forms.MessageBox.Show("The credential could not be validated: " & ex.Message, "Pelvera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

            End Try

        End If

    End Sub

    Private Function ValidateEntry() As Boolean
        ' Rejects a blank name and one with a leading or trailing backslash: "\alice" and
        ' "DOMAIN\" fail, while "DOMAIN\alice" passes.
        If Trim(Me.txtUserName.Text) = "" OrElse Me.txtUserName.Text.Trim().StartsWith("\") OrElse Me.txtUserName.Text.Trim().EndsWith("\") Then
            System.Windows.Forms.MessageBox.Show("User name is not valid.", "Pelvera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            If Me.txtUserName.CanFocus Then
                Me.txtUserName.Focus()
            End If
            Return False
        End If
        ' A pair that passes must match exactly, so a whitespace-only password is always refused.
        ' For example, "  " with "  " trims to empty here, and "  " with " " fails the comparison
        ' below.
        If Me.txtPassword.Text.Trim() = "" And Me.txtConfirmPassword.Text.Trim() = "" Then
            System.Windows.Forms.MessageBox.Show("Password cannot be empty.", "Pelvera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            If Me.txtPassword.CanFocus Then
                Me.txtPassword.Focus()
            End If
            Return False
        Else
            ' An ordinal comparison is case-sensitive and culture-independent, so "Secret" and
            ' "secret" count as different.
            If String.CompareOrdinal(Me.txtPassword.Text, Me.txtConfirmPassword.Text) = 0 Then
                Return True
            Else
                System.Windows.Forms.MessageBox.Show("Password and confirm password values are not matching.", "Pelvera", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                If Me.txtPassword.CanFocus Then
                    Me.txtPassword.Focus()
                End If
                Return False
            End If

        End If

    End Function

    Private Sub Sep1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sep1.Enter

    End Sub

End Class
End Namespace
