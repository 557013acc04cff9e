' Collects a run-as user name and password, checks them, and saves them as a profile. Clicking OK
' first runs ValidateRunAsUser; only if it passes are the values captured, checked against
' existing enterprise stored credentials, and passed to StoreProfile. The dialog result becomes OK
' only when storing succeeds.
Imports Pelvera.Windows.Application.Logging
Imports System.Globalization
Imports Pelvera.Windows.Management

Namespace SharePointConnection
Public Class RunAsDialog

    ''' <summary>
    ''' Both stay Nothing until OK is clicked with input that passes validation.
    ''' </summary>
    Dim _userName, _password As String


    Public ReadOnly Property UserName() As String
        Get
            Return _userName
        End Get
    End Property
    Public ReadOnly Property Password() As String
        Get
            Return _password
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateRunAsUser() = True Then
            ' The name is stored trimmed, the password as typed; both are kept even when the checks
            ' below fail, so read them only after an OK result.
            _userName = txtUserName.Text.Trim()
            _password = txtPassword.Text

            Try
                ' A name that already exists as an enterprise stored credential is refused with a
                ' message, and the dialog stays open.
                If (StoredCredential.Exists(_userName, StoredCredentialType.Enterprise) = False) Then

                    ' Setting DialogResult on a modal form closes it, so the dialog closes only
                    ' when StoreProfile returns True.
                    If (AppEnvironmentHost.ProfileHelper.StoreProfile(_userName, _password)) Then
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    Else
                        MessageBox.Show(My.Resources.RunAsUserResource.EnterValidUserNamePasswordMsg, My.Resources.SelectSPListsResource.RunAs, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(My.Resources.DocumentListResource.UserNameExistsMsg1 + _userName + My.Resources.DocumentListResource.UserNameExistsMsg2, My.Resources.SelectSPListsResource.RunAs, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                ' Any exception is logged and shown, and the dialog stays open.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.GeneralResouce.ExceptionLogTag, ex.Message)
                MessageBox.Show(ex.Message, My.Resources.SelectSPListsResource.RunAs, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
    End Sub

    Private Function ValidateRunAsUser() As Boolean
        ' The checks run in order (name, password, match), and the first failure shows its
        ' message, focuses its field when possible and returns False.
        If (Trim(txtUserName.Text) = "") Then
            MessageBox.Show(My.Resources.RunAsUserResource.UserNameRequiredMsg, My.Resources.SelectSPListsResource.RunAs, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtUserName.CanFocus Then txtUserName.Focus()
            Return False
        End If

        ' The message appears only when both boxes are blank or whitespace. For example, password
        ' "a" with an empty confirmation falls through to the mismatch check below.
        If (txtPassword.Text.Trim() = "") And (txtConfirmPassword.Text.Trim() = "") Then
            MessageBox.Show(My.Resources.RunAsUserResource.PasswordRequiredMsg, My.Resources.SelectSPListsResource.RunAs, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtPassword.CanFocus Then txtPassword.Focus()
            Return False
        End If

        ' Case-sensitive comparison of the text as typed.
        If (String.Compare(txtPassword.Text, txtConfirmPassword.Text, False, CultureInfo.InvariantCulture) <> 0) Then
            MessageBox.Show(My.Resources.RunAsUserResource.PasswordNotMatchMsg, My.Resources.SelectSPListsResource.RunAs, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtPassword.CanFocus Then txtPassword.Focus()
            Return False
        End If

        Return True
    End Function

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


End Class
End Namespace
