' Collects a user name and password, validates them and creates a new profile through
' ProfileManagerBase. Clicking OK runs Validate, then copies the trimmed text into two fields that
' the read-only properties expose to the caller. Only a new, successfully added profile sets
' DialogResult to OK. A duplicate name, a failed add or an exception is reported in a message box,
' and the exception is also logged.
Imports Pelvera.Dockit.AllList.UIManagement
Imports System.Globalization
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
    Public Class ProfileDialog

        Public Sub New()
            InitializeComponent()
        End Sub

#Region "Private Variables"
        ''' <summary>
        ''' Both fields stay Nothing until OK passes validation, and they keep their values even
        ''' when the profile is not added.
        ''' </summary>
        Private _userName As String
        Private _password As String
#End Region

#Region "Properties"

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

#End Region

#Region "Control Events"

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            If Validate() Then
                'Adding new Schedule Profile
                _userName = txtUserName.Text.Trim
                _password = txtPassword.Text.Trim
                Try
                    ' A name that already exists is reported and never passed to AddProfile.
                    If Not ProfileManagerBase.IsProfileExists(_userName) Then
                        If ProfileManagerBase.AddProfile(_userName, _password) Then
                            ' On a form shown with ShowDialog, assigning OK closes it and returns
                            ' that result to the caller.
                            Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Else
                            MessageBox.Show(Integratables.ProfileCreationFailed, Integratables.NewProfile, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show(Integratables.Profile & _userName & Integratables.ProfileAlreadyExists, Integratables.NewProfile, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Catch ex As Exception
                    ' The exception is logged and the user is shown its message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ProfileDialog", Integratables.ProfileOperation, ex.Message)
                    ' The raw exception message is shown after logging, and DialogResult is left
                    ' unset.
                    MessageBox.Show(ex.Message, Integratables.NewProfile, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Sub

#End Region

#Region "Private Function"

        Private Function Validate() As Boolean

            Dim strUsername As String = Trim(txtUserName.Text)
            ' Names are checked after trimming, so "  " counts as empty.
            If strUsername = "" OrElse strUsername.Trim.StartsWith(SPAN) OrElse strUsername.Trim.EndsWith(SPAN) Then
                MessageBox.Show(Integratables.EnterUserName, Integratables.NewProfile, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (txtUserName.CanFocus) Then
                    txtUserName.Focus()
                End If
                Return False
            ElseIf txtPassword.Text.Trim = "" And txtConfirmPassword.Text.Trim = "" Then
                ' This message appears only when both boxes are blank. If one is blank and the
                ' other is "abc", the comparison below reports a mismatch instead.
                MessageBox.Show(Integratables.EnterPassword, Integratables.NewProfile, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (txtPassword.CanFocus) Then
                    txtPassword.Focus()
                End If
                Return False
            ElseIf String.Compare(txtPassword.Text.Trim, txtConfirmPassword.Text.Trim, False, CultureInfo.InvariantCulture) <> 0 Then
                ' The comparison is ordinal-like and case-sensitive on trimmed text, so "Abc"
                ' against "abc" fails but " abc " against "abc" passes.
                MessageBox.Show(Integratables.PasswordValidationFailed, Integratables.NewProfile, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (txtPassword.CanFocus) Then
                    txtPassword.Focus()
                End If
                Return False
            End If

            Return True
        End Function

#End Region

        Private Sub Sep1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Sep1.Enter

        End Sub
    End Class
End Namespace
