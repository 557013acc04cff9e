' The site sign-in dialog that Startup opens before an interactive run (missing from the first
' commit), written from its calls: SiteLoginForm confirms the sign-in of a site whose provider signs in
' through its own login page. The account dialog, CredentialsForm, is part 022's
' CredentialDialogs.CredentialsForm.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement

Friend Class SiteLoginForm
    Inherits Form

    Private ReadOnly _messageLabel As New Label With {.Left = 12, .Top = 12, .Width = 360, .Height = 40}
    Private ReadOnly _okButton As New Button With {.Text = "OK", .Left = 216, .Top = 60, .DialogResult = DialogResult.OK}
    Private ReadOnly _cancelButton As New Button With {.Text = "Cancel", .Left = 297, .Top = 60, .DialogResult = DialogResult.Cancel}

    Public Sub New(ByVal siteUrl As String)
        Me.Text = siteUrl
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(384, 94)
        Me.AcceptButton = _okButton
        Me.CancelButton = _cancelButton
        Me.Controls.AddRange(New Control() {_messageLabel, _okButton, _cancelButton})
    End Sub

    Public Sub SetCredentials(ByVal message As String)
        _messageLabel.Text = message
    End Sub

End Class
