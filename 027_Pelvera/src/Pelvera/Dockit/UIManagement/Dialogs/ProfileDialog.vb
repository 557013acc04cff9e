' Collects a user name and password, checks them in Validate, then asks ProfileManagerBase to
' create a profile for that name. When OK is clicked, the trimmed text is stored in the two fields
' and returned by the UserName and Password properties. DialogResult becomes OK only when the name
' is not yet a profile and AddProfile returns True. An existing name, a False result or an
' exception shows a message and leaves the dialog open.
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class ProfileDialog

#Region " Data Members "

    ''' <summary>
    ''' Set from the trimmed text box before the profile is added, so it also holds a value when
    ''' adding fails.
    ''' </summary>
    Private _userName As String
    Private _password As String

#End Region ' Data Members

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region ' Constructor

#Region " Public Properties"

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
#End Region ' Public Properties 

#Region " Implementation "

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If Me.Validate = True Then
            'Assigns the values in the control to the member attributes'
            _userName = Me.txtUserName.Text.Trim
            _password = Me.txtPassword.Text.Trim
            Try
                ' The existence check runs first, so an existing name gets its own message instead
                ' of an AddProfile call.
                If Pelvera.DMS.ProfileManagerBase.IsProfileExists(_userName) = False Then
                    If Pelvera.DMS.ProfileManagerBase.AddProfile(_userName, _password) = True Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Else
                        MessageBox.Show(My.Resources.InvalidUser, My.Resources.ProfileScheduleText, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(My.Resources.ProfileAlreadyExists1 & _userName & My.Resources.ProfileAlreadyExists2, My.Resources.ProfileScheduleText, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Failures are logged and shown; the dialog stays open.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ProfileDialog, My.Resources.AddProfileFunction, ex.Message)
                MessageBox.Show(ex.Message, My.Resources.ProfileScheduleText, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

    End Sub

    'Validates the entered values'
    Private Function Validate() As Boolean

        ' Trimming makes a name of only spaces count as empty.
        If Trim(txtUserName.Text) = "" Then
            MessageBox.Show(My.Resources.UserNameErrorMessage, My.Resources.ProfileScheduleText, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtUserName.CanFocus Then
                txtUserName.Focus()
            End If
            Return False
        ElseIf txtPassword.Text.Trim = "" And txtConfirmPassword.Text.Trim = "" Then
            MessageBox.Show(My.Resources.EnterPasswordInfo, My.Resources.ProfileScheduleText, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtPassword.CanFocus Then
                txtPassword.Focus()
            End If
            Return False
        ElseIf String.Compare(txtPassword.Text.Trim, txtConfirmPassword.Text.Trim, False, System.Globalization.CultureInfo.InvariantCulture) <> 0 Then
            MessageBox.Show(My.Resources.PasswordMatch, My.Resources.ProfileScheduleText, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtPassword.CanFocus Then
                txtPassword.Focus()
            End If
            Return False
        End If

        ' Reached only when the name is filled and both password boxes hold the same non-blank
        ' text.
        Return True

    End Function

#End Region ' Implementation
End Class
End Namespace
