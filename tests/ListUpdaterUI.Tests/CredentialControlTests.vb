Imports System.Net
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 6, credential profiles, in the connection control of the updater's other version (Dialogs.CredentialControl):
''' a stored profile chosen without typing a password connects with its stored password, a typed account with the
''' password typed; the profile store of part 016 in a folder of the test.
''' </summary>
Public Class CredentialControlTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "credentialControl_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_root, "credentials.xml"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = _root
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        ErrorLog.ActiveErrorLogWriter = Nothing
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub AStoredProfileConnectsWithItsPasswordATypedAccountWithTheTypedOne()
        Pelvera.DMS.ProfileManagerBase.AddProfile("TEST\carol", "stored")
        Assert.True(Pelvera.DMS.ProfileManagerBase.IsProfileExists("TEST\carol"))
        Using form As New Form(), control As New CredentialControl()
            form.Controls.Add(control)
            form.Show()
            ' Loading puts the "no password typed" marker in the password box; choosing a profile keeps it.
            control.ProfileListCombo.Text = "TEST\carol"
            Dim stored = DirectCast(control.Credential, NetworkCredential)
            Assert.Equal("carol", stored.UserName)
            Assert.Equal("stored", stored.Password)

            control.ProfileListCombo.Text = "TEST\dave"
            control.txtPassword.Text = "typed"
            Dim typed = DirectCast(control.Credential, NetworkCredential)
            Assert.Equal("dave", typed.UserName)
            Assert.Equal("TEST", typed.Domain)
            Assert.Equal("typed", typed.Password)
        End Using
    End Sub

End Class
