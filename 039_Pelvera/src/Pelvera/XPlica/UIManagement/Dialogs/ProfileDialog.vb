' Collects a user name and password for a new profile and creates it through ProfileManagerBase
' when OK is clicked. The OK handler runs Validate first, then stores the trimmed text in the
' fields behind the UserName and Password properties, checks that the profile does not already
' exist, and only then adds it. DialogResult becomes OK only when AddProfile returns True.
' Failures are shown in message boxes, and exceptions are also logged.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class ProfileDialog

    Dim _userName As String
    Dim _password As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set only by cmdOK_Click after validation passes, so callers should check DialogResult before
    ''' reading it.
    ''' </summary>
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

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Me.Validate Then
            ' The values are stored before the existence check, so they stay set even when
            ' creation is refused.
            _userName = txtUserName.Text.Trim()
            _password = txtPassword.Text.Trim()

            Try
                If Not ProfileManagerBase.IsProfileExists(_userName) Then
                    ' A False return, not an exception, is reported as an unconfigured database.
                    If ProfileManagerBase.AddProfile(_userName, _password) Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Else
                        MessageBox.Show("Profile was not created because XPlica Database is not configured." + _
                                        vbNewLine + "Use XPlica Database Configuration tool to configure XPlica Database.", _
                                        "Validation Error", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    MessageBox.Show("Profile : " + _userName + " has Already created !", _
                                    "Validation Error", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' The exception is logged and the user is shown its message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileDialog", "cmdOK_Click", ex.Message)
                MessageBox.Show("Profile was not created : " + ex.Message, "Error", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
    End Sub

    Private Function Validate() As Boolean

        ' Rejects blank names and names that start or end with a slash or backslash, e.g. " \bob "
        ' trims to "\bob" and fails.
        If Trim(txtUserName.Text) = "" OrElse _
           txtUserName.Text.Trim.StartsWith("\") OrElse _
           txtUserName.Text.Trim.EndsWith("\") OrElse _
           txtUserName.Text.Trim.EndsWith("/") OrElse _
           txtUserName.Text.Trim.StartsWith("/") Then
            MessageBox.Show("Please enter valid user name", "Validation Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtUserName.CanFocus Then txtUserName.Focus()
            Return False
        ElseIf txtPassword.Text.Trim = "" And txtConfirmPassword.Text.Trim = "" Then
            MessageBox.Show("Password fields are Empty !", "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtPassword.CanFocus Then txtPassword.Focus()
            Return False
        ElseIf String.Compare(txtPassword.Text.Trim, txtConfirmPassword.Text.Trim, False, Globalization.CultureInfo.InvariantCulture) <> 0 Then
            MessageBox.Show("Password and Confirm password fields should be same.", "Validation Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtPassword.CanFocus Then txtPassword.Focus()
            Return False
        End If
        Return True

    End Function

End Class
End Namespace
