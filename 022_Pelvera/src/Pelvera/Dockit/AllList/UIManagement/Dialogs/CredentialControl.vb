' A user control that collects the network credentials a task runs under, from a profile combo box
' and a password box. Load fills the combo with the current Windows domain and user name and puts
' e18Properties.EncryptedPassword into the password box. It then loads the saved profiles.
' Credential turns the combo text and password into an ICredentials. If the password box still
' holds the e18Properties value, the current account's default network credentials or a saved
' profile's credential are used. Otherwise a new NetworkCredential is built. Any password edit
' clears the password box's Tag and sets CredentialChanged.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Public Class CredentialControl
    Implements ICredentialControl

    Public Property UseCurrentUserContext As Boolean Implements ICredentialControl.UseCurrentUserContext
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Property UserName As String Implements ICredentialControl.UserName
        Get
            Return ProfileListCombo.Text
        End Get
        Set(value As String)
            ProfileListCombo.Text = value
        End Set
    End Property

    Public Property StoreCurrentUserCredential As Boolean Implements ICredentialControl.StoreCurrentUserCredential
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private _credentialChanged As Boolean = False
    Public Property CredentialChanged As Boolean Implements ICredentialControl.CredentialChanged
        Get
            Return _credentialChanged
        End Get
        Set(value As Boolean)
            _credentialChanged = value
        End Set
    End Property

    Public ReadOnly Property Credential As System.Net.ICredentials Implements ICredentialControl.Credential
        Get
            If (UseCurrentUserContext) Then
                Return System.Net.CredentialCache.DefaultCredentials
            Else
                Dim Domain As String = String.Empty
                Dim UserName As String = String.Empty
                Dim Password As String = txtPassword.Text
                ' The current-user match uses the same domain, separator and user string that Load
                ' writes into the combo, compared ignoring case. The password check only asks
                ' whether the box still holds e18Properties.EncryptedPassword, so the real
                ' password is never read for the current account.
                If (String.Equals(ProfileListCombo.Text, System.Environment.UserDomainName + InternalConstants.DomainUserSeparator + System.Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare(e18Properties.EncryptedPassword, txtPassword.Text, StringComparison.InvariantCultureIgnoreCase) = 0) Then
                    Return System.Net.CredentialCache.DefaultNetworkCredentials
                ElseIf (String.Compare(e18Properties.EncryptedPassword, txtPassword.Text, StringComparison.InvariantCultureIgnoreCase) = 0 And ProfileManagerBase.IsProfileExists(ProfileListCombo.Text)) Then
                    Return ProfileManagerBase.GetNetworkCredential(ProfileListCombo.Text)
                ElseIf (TaskManagerBase.GetUserAndDomainName(ProfileListCombo.Text, UserName, Domain)) Then
                    Return New System.Net.NetworkCredential(UserName, Password, Domain)
                Else
                    ' An account that cannot be parsed is logged and passed on as entered, with no
                    ' domain, together with the entered password.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(InternalConstants.InternalCategoryName_CredentialControl, InternalConstants.InternalEvent_CredentialControl_1.ToString(), InternalConstants.InternalEventMessage_CredentialControl_1)
                    Return New System.Net.NetworkCredential(ProfileListCombo.Text, Password)
                End If
            End If
        End Get
    End Property

    Private Sub ProfileBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim profileManagerDialog As New DialogManagement.ProfileManagerDialog()
        profileManagerDialog.ShowDialog(Me)
        LoadProfiles()
    End Sub

    ''' <summary>
    ''' Rejects a blank profile, one whose first backslash or at-sign is at position 0, and one
    ''' whose last backslash or at-sign is the final character. For example, "\jdoe" and "jdoe@"
    ''' fail, while "CORP\jdoe" and "jdoe@corp" pass. An empty profile shows the ID message; the
    ''' other failures show the general message.
    ''' </summary>
    Private Function Validation() As Boolean
        Dim profile As String = ProfileListCombo.Text.Trim()
        Dim isValid As Boolean
        Dim backSlash As Integer = profile.IndexOf("\"c)
        Dim at As Integer = profile.IndexOf("@"c)
        Dim index As Integer = profile.Length - 1
        If String.IsNullOrEmpty(profile) Then
            MessageBox.Show(Labels.InvalidNetworkCrenditionsID, Labels.PelveraErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            isValid = False
        ElseIf backSlash = 0 OrElse profile.LastIndexOf("\"c) = index OrElse at = 0 OrElse profile.LastIndexOf("@"c) = index Then
            MessageBox.Show(Labels.InvalidNetworkCrenditions, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            isValid = False
        Else
            isValid = True
        End If
        Return isValid
    End Function

    ''' <summary>
    ''' Tag is set after Text on purpose. Assigning Text raises txtPassword_TextChanged, which
    ''' clears Tag, so the reverse order would leave Tag empty.
    ''' </summary>
    Private Sub CredentialDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Refresh()
        ProfileListCombo.Text = System.Environment.UserDomainName + InternalConstants.DomainUserSeparator + System.Environment.UserName
        txtPassword.Text = e18Properties.EncryptedPassword
        txtPassword.Tag = e18Properties.RandomText
        LoadProfiles()
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when nothing matches, and setting SelectedIndex to -1 clears the
    ''' selection. Any exception from the lookup is logged rather than raised to the caller.
    ''' </summary>
    Private Sub FindAndSelectProfile(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim ind As Integer

            ind = sender.FindStringExact(find)

            If (sender.Items.Count > 0) Then
                sender.SelectedIndex = ind
            End If
        Catch exception As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(InternalConstants.InternalCategoryName_CredentialControl, InternalConstants.InternalEvent_CredentialControl_2.ToString(), exception.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces every item with the current saved profiles. Callers that need a selection must
    ''' reselect afterwards.
    ''' </summary>
    Private Sub LoadProfiles()
        ProfileListCombo.Items.Clear()
        ProfileListCombo.Items.AddRange(ProfileManagerBase.GetProfiles(False))
    End Sub

    Private Sub ProfileListCombo_KeyPress(ByVal sender As System.Object, ByVal e As KeyPressEventArgs)
        txtPassword.Text = ""
    End Sub

    Private Sub ProfileListCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FindAndSelectProfile(ProfileListCombo, ProfileListCombo.Text)
        txtPassword.Text = e18Properties.EncryptedPassword
        txtPassword.Tag = e18Properties.RandomText
    End Sub

    Private Sub ProfileListCombo_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtPassword.Text = ""
    End Sub

    ''' <summary>
    ''' This also fires for programmatic assignments, such as those made on load or on selection. It
    ''' clears the Tag set alongside the e18Properties password and marks the credential as changed.
    ''' </summary>
    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        txtPassword.Tag = ""
        _credentialChanged = True
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' When the remember-me option is hidden, the control is given the fixed size 370 by 301.
    ''' </summary>
    Public Sub New(ByVal isRememberMeOptionShown As Boolean)
        Me.New()
        If Not isRememberMeOptionShown Then
            Me.Size = New Point(370, 301)
        End If
    End Sub

    ''' <summary>
    ''' On OK the profile the dialog returns is selected; on cancel the typed profile is reselected.
    ''' Either way LoadProfiles runs first, because the dialog may have added or removed profiles
    ''' and reloading clears the items.
    ''' </summary>
    Private Sub ProfileBrowseButton_Click_1(sender As Object, e As System.EventArgs) Handles ProfileBrowseButton.Click
        Dim profileManagerDialog As New DialogManagement.ProfileManagerDialog()
        Dim profile As String
        If (profileManagerDialog.ShowDialog(Me) = DialogResult.OK) Then
            profile = profileManagerDialog.UserName
        Else
            profile = ProfileListCombo.Text
        End If
        LoadProfiles()
        FindAndSelectProfile(ProfileListCombo, profile)
    End Sub

    Private Sub ProfileListCombo_SelectedIndexChanged_1(sender As Object, e As System.EventArgs) Handles ProfileListCombo.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Any key press closes the drop-down list so typing goes straight into the combo text.
    ''' </summary>
    Private Sub ProfileListCombo_KeyDown(sender As Object, e As KeyEventArgs) Handles ProfileListCombo.KeyDown
        Me.ProfileListCombo.DroppedDown = False
    End Sub
End Class
End Namespace
