' The two sign-in dialogs that Startup opens before an interactive run (missing from the first
' commit), written from its calls: CredentialsForm asks for a Windows/forms account, SiteLoginForm
' confirms the sign-in of a site whose provider signs in through its own login page.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement

Friend Class CredentialsForm
    Inherits Form

    Private ReadOnly _userBox As New TextBox With {.Left = 12, .Top = 12, .Width = 260}
    Private ReadOnly _passwordBox As New TextBox With {.Left = 12, .Top = 40, .Width = 260, .UseSystemPasswordChar = True}
    Private ReadOnly _okButton As New Button With {.Text = "OK", .Left = 116, .Top = 72, .DialogResult = DialogResult.OK}
    Private ReadOnly _cancelButton As New Button With {.Text = "Cancel", .Left = 197, .Top = 72, .DialogResult = DialogResult.Cancel}
    Private _authentication As SPAuthenticationMode

    ''' <param name="storeCredentials">Whether the dialog offers to keep the credentials (not kept by the runner).</param>
    Public Sub New(ByVal storeCredentials As Boolean)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(284, 106)
        Me.AcceptButton = _okButton
        Me.CancelButton = _cancelButton
        Me.Controls.AddRange(New Control() {_userBox, _passwordBox, _okButton, _cancelButton})
    End Sub

    Public Sub LoginUI_Mode(ByVal mode As SPAuthenticationMode)
        _authentication = mode
    End Sub

    Public Sub SetImpersonationName(ByVal userName As String)
        _userBox.Text = userName
    End Sub

    Public ReadOnly Property Authentication() As SPAuthenticationMode
        Get
            Return _authentication
        End Get
    End Property

    Public Function GetUserLogIn() As String
        Return _userBox.Text.Trim()
    End Function

    ''' <summary>The entered account as network credentials; DOMAIN\user and user@domain are split.</summary>
    Public Function GetComputedCredential() As ICredentials
        Dim account As String = Nothing
        Dim domain As String = Nothing
        If HostHelper.TrySplitUserName(GetUserLogIn(), account, domain) Then
            Return New NetworkCredential(account, _passwordBox.Text, domain)
        End If
        Return New NetworkCredential(GetUserLogIn(), _passwordBox.Text)
    End Function

End Class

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
