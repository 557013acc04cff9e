' Implements a dialog that picks the account to run under: either the current user's context or a
' named profile with a password, optionally saved to a credential store. When the form is shown it
' loads the stored profile names and chooses a mode from the preset UserName. For a stored profile
' it puts a placeholder in the password box and records it in the box's Tag, so the real secret is
' fetched from the store instead of being shown. The Credentials property and the OK handler both
' rely on that placeholder marker. Edits made after the form is shown set a dirty flag that
' callers can read.
Option Strict On
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage
Imports System.ServiceModel
Imports Pelvera.Windows.Management.EncryptionTableProvider
Imports System.Security

Namespace CredentialDialogs
Public Class CredentialsForm
    ''' <summary>
    ''' Holds 0 until the user changes something after the form has been shown, then 1; nothing here
    ''' resets it to 0.
    ''' </summary>
    Public _dirtyState As Byte = 0
    ''' <summary>
    ''' Becomes True only at the end of the Shown handler, so the control changes made during setup
    ''' do not mark the form dirty.
    ''' </summary>
    Private _isShown As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public ReadOnly Property IsDirty() As Byte
        Get
            Return _dirtyState
        End Get
    End Property

    Public Property UseCurrentUserContext() As Boolean
        Get
            Return optCurrentUserContext.Checked

        End Get
        Set(ByVal value As Boolean)
            optCurrentUserContext.Checked = value
        End Set

    End Property

    Public Property UserName() As String
        Get
            Return profileListCombo.Text
        End Get
        Set(ByVal value As String)
            profileListCombo.Text = value
        End Set
    End Property


    Public Property StoreCurrentUserCredentials() As Boolean
        Get
            Return UseSpecifiedCredentialsForScheduleTask.Checked
        End Get
        Set(ByVal value As Boolean)
            UseSpecifiedCredentialsForScheduleTask.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Returns DefaultCredentials in current-user mode. If the password Tag still holds the
    ''' placeholder, it returns the stored credential for the selected profile. Otherwise it splits
    ''' the entered name into user and domain and pairs them with the typed password. If the name
    ''' cannot be split, it logs the error and falls back to DefaultCredentials.
    ''' </summary>
    Public ReadOnly Property Credentials() As ICredentials
        Get


            If UseCurrentUserContext = True Then
                Return CredentialCache.DefaultCredentials
            End If

            Dim UserDomain As String = String.Empty
            Dim Password As String
            Dim UserName As String = String.Empty


            Password = txtPassword.Text
            ' The Tag is tested rather than the Text, because the TextChanged handler clears the
            ' Tag as soon as the user types a real password.
            If String.Compare(CStr(txtPassword.Tag), PASSWORDPLACEHOLDER, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return CredentialHelpers.CredentialStore.GetCredentialForSpecifiedUser(profileListCombo.Text)
            End If

            If CredentialHelpers.AppPaths.GetEncodedUserName(profileListCombo.Text, UserName, UserDomain) = True Then
                Return New NetworkCredential(UserName, Password, UserDomain)
            End If
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SCHTSKSHPFMTLBL, SCHTASKCONFIGCREATIONEXCEPTION, UNABLETOGETCREDENTIALS)

            Return CredentialCache.DefaultCredentials
        End Get
    End Property


    ''' <summary>
    ''' The specified-user option enables the name and password panel and its help icon; the flag
    ''' changes only after setup is complete.
    ''' </summary>
    Private Sub optUseUserContext_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUseUserContext.CheckedChanged
        Dim Temp As Boolean
        Temp = optUseUserContext.Checked
        userCredentialPanel.Enabled = Temp
        UseSpecifiedCredentialsForScheduleTaskPictureBox.Visible = Temp
        If _isShown = True Then
            _dirtyState = 1
        End If
    End Sub

    Private Sub ProfileBrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileBrowseButton.Click
        Dim CustomProfileManager As ProfileManagerDialog
        CustomProfileManager = New ProfileManagerDialog

        CustomProfileManager.ShowDialog(Me)
        CustomProfileManager.Dispose()
        ' Reloads the list because profiles may have been added or removed in the manager dialog.
        LoadUserProfileReference()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click


        If CheckData() = True Then
            If Not UseCurrentUserContext Then
                Dim Password As String
                Dim DomainUserName As String

                DomainUserName = Me.UserName
                Password = txtPassword.Text

                ' A password box that still shows the placeholder is swapped for the stored
                ' password, so the placeholder text itself is never written to the store.
                If String.Compare(PASSWORDPLACEHOLDER, Password, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Password = DirectCast(Me.Credentials, NetworkCredential).Password
                End If

                If UseSpecifiedCredentialsForScheduleTask.Checked = True Then

                    ' An existing profile has its password updated; a new name is added, so each
                    ' name is stored only once.
                    If CredentialHelpers.CredentialStore.UserProfileExistsInToolCache(DomainUserName) Then
                        CredentialHelpers.CredentialStore.UpdateUsernamePassword(DomainUserName, Password)
                    Else
                        CredentialHelpers.CredentialStore.AddUserCredential(DomainUserName, Password)
                    End If

                End If
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Only the specified-user mode is checked. An empty name is rejected, as is a name that starts
    ''' or ends with "\" or "@". For example, "\bob" gives BracketIndex 0 and "corp\" has its last
    ''' "\" at LastIndex, so both fail, while "corp\bob" and "bob@corp" pass. An empty name gives
    ''' IndexOf of -1, so computing the indexes before the empty test does not throw.
    ''' </summary>
    Private Function CheckData() As Boolean
        If optUseUserContext.Checked Then
            Dim AtSymbolIndex As Integer
            Dim BracketIndex As Integer
            Dim UserName As String
            UserName = profileListCombo.Text.Trim()
            BracketIndex = UserName.IndexOf("\"c)
            AtSymbolIndex = UserName.IndexOf("@"c)
            Dim LastIndex As Integer = UserName.Length - 1

            If String.IsNullOrEmpty(UserName) Then
                MessageBox.Show(SPECIFYUSERCREDENTIAL, "Runas Credentials", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If BracketIndex = 0 OrElse UserName.LastIndexOf("\"c) = LastIndex OrElse AtSymbolIndex = 0 OrElse UserName.LastIndexOf("@"c) = LastIndex Then
                MessageBox.Show(UNABLETOGETTOKEN, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub RunAsUserCredentialsForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Me.Refresh()
        LoadUserProfileReference()
        Dim CurrentDomainAndUser As String = (System.Environment.UserDomainName & "\" & System.Environment.UserName)
        If String.Compare(CurrentDomainAndUser, UserName, StringComparison.InvariantCultureIgnoreCase) = 0 Or String.IsNullOrEmpty(UserName) Then
            UseCurrentUserContext = True
            UseSpecifiedCredentialsForScheduleTask.Checked = False
        Else

            optUseUserContext.Checked = True

            If CredentialHelpers.CredentialStore.UserProfileExistsInToolCache(profileListCombo.Text) Then
                SetComboBoxItem(profileListCombo, UserName)
                ' Text must be set before Tag: setting Text raises TextChanged, which clears the
                ' Tag, so the reverse order would lose the placeholder marker.
                txtPassword.Text = PASSWORDPLACEHOLDER
                txtPassword.Tag = PASSWORDPLACEHOLDER
            Else
                profileListCombo.Text = UserName
                ' An unknown profile leaves the name as typed and moves focus to the empty
                ' password box.
                txtPassword.Focus()
            End If

        End If

        _isShown = True
    End Sub

    Private Sub SetComboBoxItem(ByVal Control As ComboBox, ByVal ItemToSelect As String)
        Try
            ' FindStringExact returns -1 when there is no match, so an unknown name clears the
            ' selection instead of choosing an item. The call is skipped when the list is empty,
            ' and any exception is logged rather than raised.
            Dim index As Integer = Control.FindStringExact(ItemToSelect)
            If Control.Items.Count > 0 Then Control.SelectedIndex = index
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ERRORWHILESETTINGPROPERTY, CANNOTSETCOMBOBOXVALUEFORRUNASUSER, ex.Message)
        End Try

    End Sub

    Private Sub LoadUserProfileReference()
        profileListCombo.Items.Clear()
        profileListCombo.Items.AddRange(CredentialHelpers.CredentialStore.GetAllStoredUserProfileName(False))
    End Sub

    Private Sub profileListCombo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles profileListCombo.KeyPress
        ' Editing the name makes any shown password invalid. Clearing it also clears the
        ' placeholder Tag through TextChanged.
        txtPassword.Text = ""
        If _isShown = True Then
            _dirtyState = 1
        End If
    End Sub

    Private Sub profileListCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles profileListCombo.SelectedIndexChanged

        Dim Name As String = profileListCombo.Text.Trim
        ' Choosing a cached profile shows the placeholder instead of asking for a password again.
        If CredentialHelpers.CredentialStore.UserProfileExistsInToolCache(Name) Then
            SetComboBoxItem(profileListCombo, Name)
            txtPassword.Text = PASSWORDPLACEHOLDER
            txtPassword.Tag = PASSWORDPLACEHOLDER
        End If
        If _isShown = True Then
            _dirtyState = 1
        End If
    End Sub

    Private Sub profileListCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles profileListCombo.SelectionChangeCommitted
        txtPassword.Text = ""
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        ' Any text change, including the placeholder being written, drops the marker; only code
        ' that sets the Tag afterwards restores it.
        txtPassword.Tag = ""
        If _isShown = True Then
            _dirtyState = 1
        End If
    End Sub

    Private Sub UseSpecifiedCredentialsForScheduleTaskPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseSpecifiedCredentialsForScheduleTaskPictureBox.Click
        ' Opens the help page whose address is built from the application's startup folder, using
        ' the system's default handler.
        System.Diagnostics.Process.Start(HTTPHELP + Application.StartupPath + USERDEFINEDCREDENTIALDOCLINK)
    End Sub
End Class
End Namespace
