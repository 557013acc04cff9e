' Dialog that asks whether to connect as the current user or as a typed user. The custom-user
' radio button turns the name and password fields on or off. OK closes the dialog with an OK
' result only after the user name passes a format check, and Cancel always closes it. TrySplitPath
' is a separate helper that splits a domain-qualified name into its two parts.
Imports Pelvera.Windows.Application.Logging

Namespace FileRenaming
Partial Public Class LoginForm
    Implements ICredentialSource
#Region "UI Events"
    Public Sub New()
        InitializeComponent()
        AddHandler Shown, AddressOf ShowEvent
    End Sub

    Public Property UseCurrentUserContext() As Boolean
        Get
            Return CurrentUserContextRadio.Checked
        End Get
        Set(ByVal value As Boolean)
            CurrentUserContextRadio.Checked = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return UserNameBox.Text
        End Get
        Set(ByVal value As String)
            UserNameBox.Text = value
        End Set
    End Property

    ''' <summary>
    ''' This runs on both check and uncheck, so the fields are enabled exactly while the custom-user
    ''' option is selected.
    ''' </summary>
    Private Sub optCustomUserContext_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseUserContextRadio.CheckedChanged
        Dim enabled As Boolean = UseUserContextRadio.Checked
        UserNameLabel.Enabled = enabled
        PasswordLabel.Enabled = enabled
        ExampleLabel.Enabled = enabled
        UserNameBox.Enabled = enabled
        PasswordBox.Enabled = enabled
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' On failed validation the dialog stays open with no DialogResult set.
        If Validation() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The check applies only to a typed user, and the password is never checked. The name is
    ''' rejected if it is empty or begins or ends with a backslash or @. For example, "\bob" and
    ''' "bob@" fail, while "corp\bob" passes.
    ''' </summary>
    Private Function Validation() As Boolean
        If UseUserContextRadio.Checked Then
            Dim PassCode As String = UserNameBox.Text.Trim
            Dim FirstBACKSLASHH As Int32 = PassCode.IndexOf("\"c)
            Dim FirstAt As Int32 = PassCode.IndexOf("@"c)

            Dim LastChar As Int32 = PassCode.Length - 1


            If String.IsNullOrEmpty(PassCode) Then
                MessageBox.Show(ErrorMessages.InvalidCredentials, "Connect To Server.", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If (FirstBACKSLASHH = 0 OrElse PassCode.LastIndexOf("\"c) = LastChar OrElse FirstAt = 0 OrElse PassCode.LastIndexOf("@"c) = LastChar) Then
                MessageBox.Show(ErrorMessages.PleaseCheckUserName, ErrorMessages.PleaseCheckUserNameCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

        End If

        Return (True)
    End Function

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region


    ''' <summary>
    ''' The split happens at the first backslash, so "a\b\c" gives domain "a" and name "b\c". Input
    ''' with no backslash, or one at position 0, keeps the whole trimmed text as the name and an
    ''' empty domain.
    ''' </summary>
    Public Function TrySplitPath(ByVal domainName As String, ByRef domainNameResult As String, ByRef extractedDomain As String) As Boolean
        Dim blnSuccess As Boolean = True
        Dim intSepIndex As Integer = -1

        Try
            domainName = domainName.Trim()

            intSepIndex = domainName.IndexOf("\"c)

            If (intSepIndex > 0) And (Not domainName.EndsWith(ProjectText.BACKSLASH)) Then
                extractedDomain = domainName.Substring(0, intSepIndex)
                domainNameResult = domainName.Substring((intSepIndex + 1))
            Else
                extractedDomain = String.Empty
                domainNameResult = domainName
            End If

        Catch ex As Exception
            ' False comes only from an exception, such as null input failing on Trim; in that case
            ' the outputs are left unassigned.
            blnSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ProjectText.CommonFormsBLME1426, ProjectText.CommonFormsBLME1427, ex.Message)
        End Try

        Return blnSuccess

    End Function


End Class
End Namespace
