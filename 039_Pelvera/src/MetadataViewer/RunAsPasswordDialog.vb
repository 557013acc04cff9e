' Collects a login name and password, checks them, and saves them as a new generic stored
' credential if none exists under that name. The OK handler validates first, then trims and keeps
' both values, checks the store, and sets DialogResult to OK only when CreateCredentials returns
' True. Callers read UserName and Password after that. On every other outcome the dialog stays
' open.
Imports System.Resources
Imports Pelvera.Windows.Management
Imports ExportWizard
Namespace MetadataViewer
Public Class RunAsPasswordDialog

    ''' <summary>
    ''' Set from the trimmed boxes before the store is touched, so these keep the last entered
    ''' values even when creation is refused or throws.
    ''' </summary>
    Private SelectedLoginName As String
    Private SelectedPassword As String

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property UserName() As String
        Get
            Return SelectedLoginName
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return SelectedPassword
        End Get
    End Property


    Private Sub AddUser(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateAccountInformation() = True Then
            SelectedLoginName = Me.UserNameBox.Text.Trim
            SelectedPassword = Me.PasswordBox.Text.Trim
            Try

                ' An existing credential with this name is never overwritten; the user is asked
                ' for a different name instead.
                If StoredCredential.Exists(SelectedLoginName, StoredCredentialType.Generic) = False Then
                    If AppHost.CredentialStore.CreateCredentials(SelectedLoginName, SelectedPassword) = True Then
                        ' Setting DialogResult on a modally shown form closes it, so success is
                        ' the only path that ends the dialog from this handler.
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                    Else
                        MessageBox.Show(Strings2.GetInvalidCredentialsMessage(), Strings2.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(Strings2.GetCredentialExistsMessage() & SelectedLoginName & Strings2.GetTryDifferentNameMessage(), Strings2.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            Catch ex As Exception
                ' Failures are logged and shown to the user. The dialog stays open
                ' with its result unchanged.
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetFormName(), Strings2.GetCreateCredentialAction(), ex.Message)
                MessageBox.Show(ex.Message, Strings2.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Rejects a blank name, or one that starts or ends with the domain separator or quote mark.
    ''' Passwords must not both be blank and must match exactly after trimming.
    ''' </summary>
    Private Function ValidateAccountInformation() As Boolean

        If (Trim(UserNameBox.Text) <> "") Then
            If (UserNameBox.Text.Trim.StartsWith(Strings2.GetDomainSeparator())) = True Then GoTo Display
            If (UserNameBox.Text.Trim.EndsWith(Strings2.GetDomainSeparator())) = True Then GoTo Display
            If (UserNameBox.Text.Trim.EndsWith(Strings2.GetQuoteMark())) = True Then GoTo Display
            If (UserNameBox.Text.Trim.StartsWith(Strings2.GetQuoteMark())) = True Then GoTo Display
        Else
            GoTo Display
        End If
        GoTo NextCheck
' All name failures arrive here, show one message and put focus back in the name box.
Display:
        MessageBox.Show(Strings2.GetInvalidLogonInfoMessage(), Strings2.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        If UserNameBox.CanFocus = True Then UserNameBox.Focus()
        Return False

NextCheck:
        ' Only both-blank is caught here; one blank box with text in the other fails the
        ' comparison below, e.g. "abc" against "" gives an invalid-password message.
        If PasswordBox.Text.Trim = "" And ConfirmPasswordBox.Text.Trim = "" Then
            MessageBox.Show(Strings2.GetBlankPasswordMessage(), Strings2.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            If PasswordBox.CanFocus = True Then PasswordBox.Focus()
            Return False
        Else
            ' The False argument makes the comparison case-sensitive, so "Pass" and "pass" do not
            ' match.
            If String.Compare(PasswordBox.Text.Trim, ConfirmPasswordBox.Text.Trim, False, System.Globalization.CultureInfo.InvariantCulture) <> 0 Then
                MessageBox.Show(Strings2.GetInvalidPasswordMessage(), Strings2.GetApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                If PasswordBox.CanFocus = True Then PasswordBox.Focus()
                Return False
            End If
        End If

        Return True

    End Function


End Class
End Namespace
