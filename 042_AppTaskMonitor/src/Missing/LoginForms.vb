' The sign-in dialogs that AppBootstrap opens before an interactive run (missing from the first commit),
' written from its calls: PasswordForm confirms the sign-in of a site behind a security token service,
' CredentialDialog asks for the other site's account, ProviderLoginForm for both sites' accounts.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement

Friend Class PasswordForm
    Inherits Form

    Private ReadOnly _descriptionLabel As New Label With {.Left = 12, .Top = 12, .Width = 360, .Height = 40}

    Public Sub New(ByVal siteUrl As String)
        Me.Text = siteUrl
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(384, 94)
        Dim okButton As New Button With {.Text = "OK", .Left = 216, .Top = 60, .DialogResult = DialogResult.OK}
        Dim cancelButton As New Button With {.Text = "Cancel", .Left = 297, .Top = 60, .DialogResult = DialogResult.Cancel}
        Me.AcceptButton = okButton
        Me.CancelButton = cancelButton
        Me.Controls.AddRange(New Control() {_descriptionLabel, okButton, cancelButton})
    End Sub

    Public Sub SetCaption(ByVal caption As String)
        Me.Text = caption
    End Sub

    Public Sub SetDescription(ByVal description As String)
        _descriptionLabel.Text = description
    End Sub

End Class

''' <summary>An account box with user name and password, shared by the two credential dialogs.</summary>
Friend Class AccountBox
    Inherits Panel

    Private ReadOnly _userBox As New TextBox With {.Left = 0, .Top = 0, .Width = 260}
    Private ReadOnly _passwordBox As New TextBox With {.Left = 0, .Top = 28, .Width = 260, .UseSystemPasswordChar = True}
    Public AuthenticationMode As SPAuthenticationMode

    Public Sub New()
        Me.Size = New Size(260, 52)
        Me.Controls.AddRange(New Control() {_userBox, _passwordBox})
    End Sub

    Public Property UserName() As String
        Get
            Return _userBox.Text.Trim()
        End Get
        Set(ByVal value As String)
            _userBox.Text = value
        End Set
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return _passwordBox.Text
        End Get
    End Property

    Public Function GetCredentials() As ICredentials
        Dim account As String = Nothing
        Dim domain As String = Nothing
        If SettingsStore.SplitUserName(UserName, account, domain) Then Return New NetworkCredential(account, Password, domain)
        Return New NetworkCredential(UserName, Password)
    End Function

End Class

Friend Class CredentialDialog
    Inherits Form

    Private ReadOnly _account As New AccountBox With {.Left = 12, .Top = 12}
    Private _credentialFile As String

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(284, 106)
        Dim okButton As New Button With {.Text = "OK", .Left = 116, .Top = 72, .DialogResult = DialogResult.OK}
        Dim cancelButton As New Button With {.Text = "Cancel", .Left = 197, .Top = 72, .DialogResult = DialogResult.Cancel}
        Me.AcceptButton = okButton
        Me.CancelButton = cancelButton
        Me.Controls.AddRange(New Control() {_account, okButton, cancelButton})
    End Sub

    Public Property UserName() As String
        Get
            Return _account.UserName
        End Get
        Set(ByVal value As String)
            _account.UserName = value
        End Set
    End Property

    Public ReadOnly Property Credentials() As ICredentials
        Get
            Return _account.GetCredentials()
        End Get
    End Property

    Public Sub SetAuthenticationMode(ByVal mode As SPAuthenticationMode)
        _account.AuthenticationMode = mode
    End Sub

    Public Function GetAuthenticationMode() As SPAuthenticationMode
        Return _account.AuthenticationMode
    End Function

    ''' <summary>
    ''' Names the credential file of the task's site that this dialog asks for (the site beside the one
    ''' signed in through the token service); it is written when the dialog closes with OK.
    ''' </summary>
    Public Sub CreateSTSCredentialFile(ByVal taskName As String, ByVal taskKind As String, ByVal stsSiteUrl As String, ByVal siteUrl As String, ByVal isSource As Boolean)
        Me.Text = siteUrl
        _credentialFile = IO.Path.Combine(SettingsStore.GetErrorLogFilePath(), taskName & If(isSource, ".source", ".destination") & ".sts")
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If Me.DialogResult = DialogResult.OK AndAlso Not String.IsNullOrEmpty(_credentialFile) Then
            IO.File.WriteAllLines(_credentialFile, New String() {UserName, _account.Password})
        End If
        MyBase.OnFormClosed(e)
    End Sub

End Class

Friend Class ProviderLoginForm
    Inherits Form

    Private ReadOnly _source As New AccountBox With {.Left = 12, .Top = 12}
    Private ReadOnly _destination As New AccountBox With {.Left = 12, .Top = 72}
    Private ReadOnly _sourceProvider As StsProvider
    Private ReadOnly _destinationProvider As StsProvider

    Public Sub New(ByVal sourceProvider As StsProvider, ByVal destinationProvider As StsProvider)
        _sourceProvider = sourceProvider
        _destinationProvider = destinationProvider
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(284, 166)
        Dim okButton As New Button With {.Text = "OK", .Left = 116, .Top = 132, .DialogResult = DialogResult.OK}
        Dim cancelButton As New Button With {.Text = "Cancel", .Left = 197, .Top = 132, .DialogResult = DialogResult.Cancel}
        Me.AcceptButton = okButton
        Me.CancelButton = cancelButton
        Me.Controls.AddRange(New Control() {_source, _destination, okButton, cancelButton})
    End Sub

    Public Sub SetTaskName(ByVal taskName As String)
        Me.Text = taskName
    End Sub

    Public Sub SetUrls(ByVal sourceUrl As String, ByVal destinationUrl As String)
        _source.Tag = sourceUrl
        _destination.Tag = destinationUrl
    End Sub

    Public Sub SetSourceUserName(ByVal userName As String)
        _source.UserName = userName
    End Sub
    Public Sub SetDestinationUserName(ByVal userName As String)
        _destination.UserName = userName
    End Sub
    Public Function GetSourceUserName() As String
        Return _source.UserName
    End Function
    Public Function GetDestinationUserName() As String
        Return _destination.UserName
    End Function
    Public Function GetSourceCredentials() As ICredentials
        Return _source.GetCredentials()
    End Function
    Public Function GetDestinationCredentials() As ICredentials
        Return _destination.GetCredentials()
    End Function
    Public Sub SetSourceAuthMode(ByVal mode As SPAuthenticationMode)
        _source.AuthenticationMode = mode
    End Sub
    Public Sub SetDestinationAuthMode(ByVal mode As SPAuthenticationMode)
        _destination.AuthenticationMode = mode
    End Sub
    Public Function GetSourceAuthMode() As SPAuthenticationMode
        Return _source.AuthenticationMode
    End Function
    Public Function GetDestinationAuthMode() As SPAuthenticationMode
        Return _destination.AuthenticationMode
    End Function

End Class
