' Implements a sign-in dialog that returns network credentials for a SharePoint connection. The
' user can pick a saved profile, use the current Windows account, or type an account and password.
' The password box's Tag holds a marker resource that means "use stored or current-user
' credentials" and not a typed password. Editing the password text clears that marker, so every
' handler sets Text first and Tag second. Credentials reads the marker and the profile name to
' choose the credential source, and the Shown handler sets the starting state once.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging


Namespace SharePointConnection
Public Class LoginForm

    ''' <summary>
    ''' When changeCredentials is True, the dialog's title and banner change. Nothing else changes.
    ''' </summary>
    Public Sub New(Optional ByVal changeCredentials As Boolean = False)

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        If changeCredentials Then
            Text = My.Resources.Resource.ChangeCredentialsTitle
            BannerLabel.Text = My.Resources.Resource.ChangeCredentialsText
        End If

    End Sub

#Region "Properties"

    ''' <summary>
    ''' True only when the trimmed profile name equals the current domain, separator resource and
    ''' user name, compared case-insensitively, and the password Tag still holds the marker. So
    ''' "corp" with "jdoe" matches "CORP" with "JDOE".
    ''' </summary>
    Public Property UseCurrentUserContext() As Boolean
        Get
            Dim currentUser As String = Environment.UserDomainName & My.Resources.Resource.BackSlash & Environment.UserName
            Dim password As String = CStr(txtPassword.Tag)
            If String.Compare(currentUser, Me.UserName, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                If String.Compare(password, My.Resources.Resource.YourSecret, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Return True
                End If
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Text is set before Tag because setting Text raises TextChanged, which clears Tag. In
            ' the other order the marker would be wiped at once.
            If value Then
                Me.txtPassword.Text = My.Resources.Resource.YourDescription
                Me.txtPassword.Tag = My.Resources.Resource.YourSecret
            Else
                Me.txtPassword.Text = String.Empty
            End If
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return ProfileList.Text.Trim
        End Get
        Set(ByVal value As String)
            ProfileList.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Checks the sources in order: the current user's default credentials, then the saved
    ''' profile's stored credentials when the marker is set, then a NetworkCredential built from the
    ''' typed account and password.
    ''' </summary>
    Public ReadOnly Property Credentials() As System.Net.ICredentials
        Get
            If Me.UseCurrentUserContext Then
                Return System.Net.CredentialCache.DefaultCredentials
            End If
            Dim accountName As String = String.Empty
            Dim pwd As String = String.Empty
            Dim domain As String = String.Empty

            pwd = txtPassword.Text
            If String.Compare(CStr(txtPassword.Tag), My.Resources.Resource.YourSecret, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return AppEnvironmentHost.ProfileHelper.GetProfileCredentials(ProfileList.Text)
            Else
                ' The lookup splits the profile name into account and domain through its ByRef
                ' arguments.
                If AppEnvironmentHost.CredentialLookup.GetUserNameAndDomain(ProfileList.Text, accountName, domain) Then
                    Return New System.Net.NetworkCredential(accountName, pwd, domain)
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("LoginForm", My.Resources.Resource.ErrorCouldNotGetCredentials, My.Resources.Resource.ErrorCouldNotGetCredentials)
                    ' If the name cannot be split into account and domain, this logs and uses
                    ' the name as typed, without a domain, with the typed password.
                    Return New System.Net.NetworkCredential(Me.UserName, pwd)
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' The combobox item order must match the numeric values of SPAuthenticationMode, because the
    ''' index and the enum value are converted into each other directly.
    ''' </summary>
    Public Property Authentication() As SPAuthenticationMode
        Get
            Return CType(Me.AuthenticationCombobox.SelectedIndex, SPAuthenticationMode)
        End Get
        Set(ByVal value As SPAuthenticationMode)
            Me.AuthenticationCombobox.SelectedIndex = value
        End Set
    End Property
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Profiles are rebound after the manager dialog closes, so that profiles added or removed
    ''' there appear in the list.
    ''' </summary>
    Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Using oSec As New CredentialManagerForm
            oSec.ShowDialog(Me)
        End Using
        BindProfiles()
    End Sub

    ''' <summary>
    ''' The dialog closes with OK only when validation passes. Otherwise it stays open after showing
    ''' the message.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateCredentials() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub Credentials_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' A Static local in an instance method keeps its value per form instance. Because of it,
        ' the setup below runs only the first time the form is shown.
        Static tt As Boolean
        Me.Refresh()
        If tt = False Then
            BindProfiles()
            tt = True
            Dim currentUser As String = Environment.UserDomainName & My.Resources.Resource.BackSlash & Environment.UserName
            ' An empty name or the current Windows account selects current-user mode.
            If String.Compare(currentUser, Me.UserName, StringComparison.InvariantCultureIgnoreCase) = 0 Or String.IsNullOrEmpty(Me.UserName) Then
                Me.UseCurrentUserContext = True
            Else
                Me.UseCurrentUserContext = False
                ' For a known profile, the item is selected and the password is marked as stored.
                ' For an unknown name, the typed name is kept and focus moves to the password,
                ' which must be typed.
                If AppEnvironmentHost.ProfileHelper.DoesProfileExist(ProfileList.Text) Then
                    BindCombo(ProfileList, Me.UserName)
                    txtPassword.Text = My.Resources.Resource.YourDescription
                    txtPassword.Tag = My.Resources.Resource.YourSecret
                Else
                    ProfileList.Text = Me.UserName
                    Me.txtPassword.Focus()
                End If
            End If
        End If
    End Sub

    Private Function ValidateCredentials() As Boolean
        Dim enteredName As String = ProfileList.Text.Trim
        If String.IsNullOrEmpty(enteredName) Then
            MessageBox.Show(My.Resources.Resource.ErrManadatoryField, "Authentication", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        ' Rejects names that start or end with either separator, such as an account with an empty
        ' domain or user part.
        If enteredName.StartsWith(My.Resources.Resource.BackSlash) Or enteredName.EndsWith(My.Resources.Resource.BackSlash) Or _
           enteredName.StartsWith(My.Resources.Resource.ForwardSlash) Or enteredName.EndsWith(My.Resources.Resource.ForwardSlash) Then
            MessageBox.Show(My.Resources.Resource.UserNameFormat, My.Resources.Resource.CredentialsText, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Methods"

    Private Sub BindCombo(ByVal combo As ComboBox, ByVal selectedText As String)
        Try
            ' FindStringExact returns -1 when nothing matches. Assigning that value clears the
            ' selection and does not throw.
            Dim index As Integer = combo.FindStringExact(selectedText)
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Resource.ErrorSettingCombobox, My.Resources.Resource.ErrorSettingComboboxDESCRIPTION, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared before the saved profiles are added, so repeated calls do not duplicate
    ''' entries.
    ''' </summary>
    Private Sub BindProfiles()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(AppEnvironmentHost.ProfileHelper.GetProfiles(False))
    End Sub
#End Region
    ''' <summary>
    ''' Typing in the profile box blanks the password. The TextChanged handler then clears the
    ''' marker, so a typed password becomes required.
    ''' </summary>
    Private Sub ProfileList_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        txtPassword.Text = ""
    End Sub

    ''' <summary>
    ''' Choosing a listed profile switches to stored credentials. Text is set before Tag so that the
    ''' marker survives.
    ''' </summary>
    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        BindCombo(ProfileList, ProfileList.Text)
        txtPassword.Text = My.Resources.Resource.YourDescription
        txtPassword.Tag = My.Resources.Resource.YourSecret
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        txtPassword.Text = ""
    End Sub

    ''' <summary>
    ''' Any password edit drops the stored-credential marker, including edits made by code. That is
    ''' why callers set Tag after Text.
    ''' </summary>
    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        txtPassword.Tag = ""
    End Sub
End Class
End Namespace
