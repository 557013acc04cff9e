Imports System.Net
Imports System.Windows.Forms
Imports CredentialDialogs
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The runner's (002) account prompt before an interactive run: part 022's credential dialog, opened and read
''' as Startup does (behind the licence check), with the profile store of part 016 in a folder of the test.
''' </summary>
Public Class CredentialDialogTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "credential-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_root, "credentials.xml"))
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>Opens the dialog as Startup does and, once it is shown, types the password and presses OK.</summary>
    Private Shared Function AskAccount(ByVal dialog As CredentialsForm, ByVal userName As String, ByVal password As String) As DialogResult
        dialog.LoginUI_Mode(SPAuthenticationMode.Windows)
        dialog.SetImpersonationName(userName)
        AddHandler dialog.Shown, Sub()
                                     If password IsNot Nothing Then
                                         DirectCast(dialog.Controls.Find("txtPassword", True)(0), TextBox).Text = password
                                     End If
                                     DirectCast(dialog.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                 End Sub
        Return dialog.ShowDialog()
    End Function

    <Fact>
    Public Sub RunnerRunsAsTheAccountEntered()
        Using dialog As New CredentialsForm(False)
            Assert.Equal(DialogResult.OK, AskAccount(dialog, "TEST\alice", "secret"))
            Dim credential = DirectCast(dialog.GetComputedCredential(), NetworkCredential)
            Assert.Equal("alice", credential.UserName)
            Assert.Equal("TEST", credential.Domain)
            Assert.Equal("secret", credential.Password)
            Assert.Equal("TEST\alice", dialog.GetUserLogIn())
        End Using
    End Sub

    <Fact>
    Public Sub TheSignedInAccountRunsWithTheLogonsCredentials()
        Using dialog As New CredentialsForm(False)
            Assert.Equal(DialogResult.OK, AskAccount(dialog, Environment.UserDomainName & "\" & Environment.UserName, Nothing))
            Assert.True(dialog.UseCurrentUserContext)
            Assert.Same(CredentialCache.DefaultCredentials, dialog.GetComputedCredential())
        End Using
    End Sub

    <Fact>
    Public Sub AStoredAccountIsOfferedAgainWithItsPassword()
        Using dialog As New CredentialsForm(True)
            Assert.Equal(DialogResult.OK, AskAccount(dialog, "TEST\bob", "kept"))
        End Using
        Using dialog As New CredentialsForm(False)
            ' Nothing typed: the dialog shows the stored profile and answers with its password.
            Assert.Equal(DialogResult.OK, AskAccount(dialog, "TEST\bob", Nothing))
            Dim credential = DirectCast(dialog.GetComputedCredential(), NetworkCredential)
            Assert.Equal("bob", credential.UserName)
            Assert.Equal("kept", credential.Password)
        End Using
    End Sub

End Class
