' A wizard page that chooses how a metadata export reaches its source site: SharePoint Online, the
' currently logged-on Windows account, or an account kept in the profile store. Load fills the
' account combo from the profile store and restores the choice recorded in the shared
' TaskSettings. Validate turns the entered values into a NetworkCredential held in _Credentials.
' Save writes the choice back to the TaskSettings and stores the password in the profile store. A
' fixed mask string left in the password box means a stored or current-user password applies
' instead of typed text, and in that case Save reads the password that Validate resolved.
Imports System.Net
Imports Pelvera.SPListX.Exporting.Model
Imports System.Security.Permissions
Imports Pelvera.Windows.Management
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace MetadataExportPages
Public Class SingleSignOnCredentialsPage
    Inherits WizardPageBase
    Implements INavigableView

    ''' <summary>
    ''' Task settings supplied by the caller; Load reads its SourceSite and Save writes to it.
    ''' </summary>
    Private selectedSourceSite As TaskSettings
    ''' <summary>
    ''' Provider picked on this page. Validate sets it from the online check box, and Save copies it
    ''' to the source site before the online branch writes its own value.
    ''' </summary>
    Private _selectedStsProvider As StsProvider = StsProvider.SharePoint

    Public Sub New(ByVal currentViewName As String, ByVal sourceSite As TaskSettings)
        MyBase.New(currentViewName)
        Me.selectedSourceSite = sourceSite
        Me.InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements INavigableView.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view.
            Return Not Me.Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements INavigableView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements INavigableView.SupportsFinish
        Get
            ' Finish is offered only on the last view, so it and SupportsNext are never both true.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements INavigableView.SupportsNext
        Get
            Return (Not Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements INavigableView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Set only by Validate, and only when a stored profile is chosen.
    ''' </summary>
    Private _UserName As String
    Public ReadOnly Property UserName() As String
        Get
            Return Me._UserName
        End Get
    End Property

    Dim _DomainName As String
    Public ReadOnly Property DomainName() As String
        Get
            Return Me._DomainName
        End Get
    End Property


    Dim _Password As String
    Public ReadOnly Property Password() As String
        Get
            Return Me._Password
        End Get
    End Property

    ''' <summary>
    ''' Filled by Validate. Save uses its password when the mask is still in the password box.
    ''' </summary>
    Dim _Credentials As NetworkCredential

    ''' <summary>
    ''' Load has three cases, checked in order. For an online provider it ticks the check box and
    ''' shows the current Windows account. For current-user mode it shows that account with a masked
    ''' password. Otherwise it selects the saved account if the profile store knows it, or shows the
    ''' name and focuses the empty password box. Errors are logged, and the base Load still runs in
    ''' Finally.
    ''' </summary>
    Public Overrides Sub Load()
        Try

            ' The list is filled first so that GetProfileList can find the saved account among its
            ' items.
            Me.LoadProfileList()
            Me._selectedStsProvider = selectedSourceSite.SourceSite.Provider

            If _selectedStsProvider = StsProvider.SharePointOnline Then
                IsOnlineCheckBox.Checked = True
                ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
            ElseIf selectedSourceSite.SourceSite.UseCurrentlyLoggedOnUser = True Then
                ProfileList.Text = Environment.UserDomainName & "\" & Environment.UserName
                ' Setting Text raises PasswordTextBox_TextChanged, which clears Tag. Tag therefore
                ' has to be set after Text, or the "Changed" mark would be lost.
                PasswordTextBox.Text = "***********"
                PasswordTextBox.Tag = "Changed"
                UseStoredProfileOption.Checked = True
            Else
                UseStoredProfileOption.Checked = True
                If ProfileStore.CredentialExists(selectedSourceSite.SourceSite.DomainUserName) Then
                    GetProfileList(ProfileList, selectedSourceSite.SourceSite.DomainUserName)
                    PasswordTextBox.Text = "***********"
                    PasswordTextBox.Tag = "Changed"
                Else
                    ProfileList.Text = selectedSourceSite.SourceSite.DomainUserName
                    PasswordTextBox.Focus()
                End If
            End If

        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(Pelvera.SPListX.SPListXSettings.TraceCategory, "Load : ", ex.Message)
        Finally
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Save starts from the provider chosen in Validate. The online case records the current
    ''' Windows account and turns off both current-user mode and saved credentials. In the
    ''' stored-profile case, the current account with the mask switches to current-user mode and no
    ''' password is stored. Any other name has its password written to the profile store: an
    ''' existing entry is updated, otherwise a new one is added. The list is then reloaded.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            Me.selectedSourceSite.SourceSite.Provider = _selectedStsProvider
            If IsOnlineCheckBox.Checked = True Then
                Me.selectedSourceSite.SourceSite.Provider = StsProvider.SharePointOnline
                Me.selectedSourceSite.SourceSite.UseCurrentlyLoggedOnUser = False
                Me.selectedSourceSite.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                Me.selectedSourceSite.SourceSite.SaveCredentials = False
                ' Exit Sub inside Try still runs Finally, so MyBase.Save is called on this path as
                ' well.
                Exit Sub
            ElseIf Me.UseStoredProfileOption.Checked = True Then
                If String.Equals(Me.ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("***********", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Me.selectedSourceSite.SourceSite.UseCurrentlyLoggedOnUser = True
                    Me.selectedSourceSite.SourceSite.DomainUserName = Environment.UserDomainName & "\" & Environment.UserName
                    Me.selectedSourceSite.SourceSite.SaveCredentials = False
                Else
                    Me.selectedSourceSite.SourceSite.UseCurrentlyLoggedOnUser = False
                    Me.selectedSourceSite.SourceSite.DomainUserName = Me.ProfileList.Text
                    Me.selectedSourceSite.SourceSite.DomainUserNameToPerformTrialSearch = Me.ProfileList.Text

                    Dim CurrentUser As String = Me.ProfileList.Text
                    Dim CurrentPassword As String

                    CurrentPassword = Me.PasswordTextBox.Text

                    ' The mask means no new password was typed, so the one Validate loaded from
                    ' the profile store is reused.
                    If String.Compare("***********", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        CurrentPassword = _Credentials.Password
                    Else
                        CurrentPassword = Me.PasswordTextBox.Text
                    End If

                    ' Updating an existing entry keeps the store from holding the same account
                    ' name twice.
                    If ProfileStore.CredentialExists(CurrentUser) Then

                        ProfileStore.AddCredentialPassword(CurrentUser, CurrentPassword)
                    Else

                        ProfileStore.AddCredential(CurrentUser, CurrentPassword)
                    End If

                    Me.selectedSourceSite.SourceSite.SaveCredentials = True
                    ' Reloading makes a newly added account appear in the combo.
                    Me.LoadProfileList()
                End If
            End If
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(Pelvera.SPListX.SPListXSettings.TraceCategory, "Save : ", ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' When the online box is ticked, Validate skips all checks and returns True. In stored-profile
    ''' mode it rejects an empty name, or a name that starts or ends with "\" or "@". The current
    ''' account with the mask resolves to the default network credentials. The mask alone loads the
    ''' stored entry, and a typed password builds a new credential. Any exception is shown and
    ''' logged, and Validate returns False.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            If Me.IsOnlineCheckBox.Checked Then
                _selectedStsProvider = StsProvider.SharePointOnline
            Else
                _selectedStsProvider = StsProvider.SharePoint
                If Me.UseStoredProfileOption.Checked Then
                    Me._UserName = Me.ProfileList.Text.Trim
                    Me.selectedSourceSite.SourceSite.Provider = IIf(Me.IsOnlineCheckBox.Checked, StsProvider.SharePointOnline, StsProvider.SharePoint)
                    If String.IsNullOrEmpty(Me._UserName) Then
                        Me.ShowMessage(Me.ProfileList, "User name cannot be empty.", MessageDisplay, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    ElseIf Me._UserName.Trim.StartsWith("\") Or Me._UserName.Trim.EndsWith("\") Or Me._UserName.Trim.StartsWith("@") Or Me._UserName.Trim.EndsWith("@") Then
                        Me.ShowMessage(Me.ProfileList, "Username must be in any of these formats DOMAIN\Username, UsernameDOMAIN.com, or just Username if sufficient.", MessageDisplay, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    Else
                        If String.Equals(Me.ProfileList.Text, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Compare("***********", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            _Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
                        Else
                            If String.Compare("***********", Me.PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                                _Credentials = ProfileStore.GetCredential(Me._UserName)
                            Else
                                _Password = Me.PasswordTextBox.Text
                                ' The untrimmed combo text and both fields are passed to
                                ' AccountHelper before the credential is built from _UserName,
                                ' _Password and _DomainName.
                                AccountHelper.ProvideValuesForUserCredentials(Me.ProfileList.Text, Me._UserName, Me._DomainName)
                                _Credentials = New System.Net.NetworkCredential(Me._UserName, _Password, Me._DomainName)
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(Pelvera.SPListX.SPListXSettings.TraceCategory, "Validate : ", ex.Message)
            Me.ShowMessage(Me.ProfileList, ex.Message, MessageDisplay, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The combo is cleared first so repeated calls do not duplicate entries.
    ''' </summary>
    Private Sub LoadProfileList()
        Me.ProfileList.Items.Clear()
        Me.ProfileList.Items.AddRange(ProfileStore.GetCredentialUserNames(False))
    End Sub

    ''' <summary>
    ''' Selects the item whose text matches Value exactly. Errors are logged and not rethrown.
    ''' </summary>
    Private Sub GetProfileList(ByVal ListBox As ComboBox, ByVal Value As String)
        Try
            Dim ItemIndex As Integer = ListBox.FindStringExact(Value)
            If ListBox.Items.Count > 0 Then
                ListBox.SelectedIndex = ItemIndex
            End If
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(Pelvera.SPListX.SPListXSettings.TraceCategory, "GetProfileList : ", ex.Message)
        End Try
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' The handler runs on both enable and check changes, and the panel is usable only while the
    ''' stored-profile option is checked.
    ''' </summary>
    Private Sub UseStoredProfileOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseStoredProfileOption.EnabledChanged, UseStoredProfileOption.CheckedChanged
        Me.StateChanged()
        Me.StoredProfilePanel.Enabled = UseStoredProfileOption.Checked
        IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        Me.StateChanged()
        ' An empty Tag marks the password as typed by the user. That is why code which shows the
        ' mask sets Tag only after setting Text.
        PasswordTextBox.Tag = ""
        IsDirty = True
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        Me.StateChanged()
        ' Typing in the account box clears the password, so a mask shown for one account is never
        ' kept for a different name.
        Me.PasswordTextBox.Text = ""
        IsDirty = True
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        ' Picking an account that has a stored credential shows the mask, so Validate loads the
        ' stored password for it.
        If ProfileStore.CredentialExists(ProfileList.Text) Then
            Me.GetProfileList(ProfileList, ProfileList.Text)
            PasswordTextBox.Text = "***********"
            PasswordTextBox.Tag = "Changed"
        End If
        Me.StateChanged()
        IsDirty = True
    End Sub

    Private Sub ProfileList_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedValueChanged
        IsDirty = True
        Me.StateChanged()
    End Sub

    Private Sub ProfileList_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        IsDirty = True
        ' A committed selection clears the password box.
        PasswordTextBox.Text = ""
        Me.StateChanged()
    End Sub

    Private Sub ProfileList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.TextChanged
        IsDirty = True
        Me.StateChanged()
    End Sub


    Private Sub ProfileHelpLink_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Starts the program named by GetHelpLinkFileName, passing the help file path joined with
        ' HelpLink as its argument.
        System.Diagnostics.Process.Start(Me.GetHelpLinkFileName(), AccountHelper.GetHelpFilePath() & HelpLink)
    End Sub

    Private Sub ProfileManagerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        ' The profile manager can add or remove profiles. The current text is captured after the
        ' dialog closes and before LoadProfileList clears the items, then selected again.
        Using profileManager As New SharePointSearch.ProfileManagerForm
            profileManager.ShowDialog(Me)
        End Using
        Dim currentSelectedProfile As String = ProfileList.Text

        Me.LoadProfileList()
        Me.StateChanged()
        Me.GetProfileList(ProfileList, currentSelectedProfile)
        IsDirty = True

    End Sub

    Private Sub IsOnlineCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsOnlineCheckBox.CheckedChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Clicking this label checks the stored-profile option.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        UseStoredProfileOption.Checked = True
    End Sub

    ''' <summary>
    ''' Clicking the description label ticks the online check box.
    ''' </summary>
    Private Sub SingleSignOnDescriptionLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SingleSignOnDescriptionLabel.Click
        IsOnlineCheckBox.Checked = True
    End Sub


#End Region

End Class
End Namespace
