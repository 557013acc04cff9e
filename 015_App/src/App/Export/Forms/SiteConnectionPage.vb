' A wizard page that collects a SharePoint source site URL, an authentication mode and
' credentials, connects to the site, and writes the choices back into the task's source-site
' settings. Load fills the controls from TaskSettings.SourceSite. Validate builds a
' NetworkCredential and starts processStatusUpdater, whose ProcessStopAction event runs
' CancelSharePointWebValidation to open the web context and record any failure in lastError.
' URLTextBox.Tag is the shared "validated" marker: a non-empty Tag means the current URL and
' credentials have already connected, and the URL, password, profile and authentication handlers
' reset it. Save copies the validated URL, provider, mode and credentials into the settings,
' stores profiles and favorites, and hands the web context to the navigator.
Imports System.ServiceModel
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports WizardCore
Imports Logging
Imports AppEnvironment
Imports SettingsStorage
Imports ActivityReports
Imports SearchResultsUI
Imports SiteAccess
Imports SiteModel

Namespace App.Export.Forms
Public Class SiteConnectionPage
    Inherits WizardPageBase
    Implements IWizardPage

    ''' <summary>
    ''' Keeps the given settings until Load replaces them with the navigator's TaskSettings.
    ''' </summary>
    Sub New(ByVal taskId As String, ByVal taskSettings As TaskSettings)
        MyBase.New(taskId)

        Me.currentTaskSettings = taskSettings

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' LoadFavoritesSettings replaces this on each Load; AddCurrentURLToFavorites and
    ''' SaveFavoritesSettings work on that loaded instance.
    ''' </summary>
    Private favorites As FavoriteSettings = New FavoriteSettings()
    ''' <summary>
    ''' Holds either Remoting or SharePointOnline. Load sets it from the settings, and Validate and
    ''' CancelSharePointWebValidation set it again from the authentication combo, where index 3
    ''' means SharePointOnline.
    ''' </summary>
    Private selectedProvider As StsProvider = StsProvider.Remoting
    ''' <summary>
    ''' Declared WithEvents so that its ProcessStopAction event can run the connection code.
    ''' </summary>
    Private WithEvents processStatusUpdater As New StatusUpdater(True)
    ''' <summary>
    ''' True when the task already had a URL at Load. In that case the URL box is read-only, and
    ''' Validate accepts the stored URL without opening a connection.
    ''' </summary>
    Private hasSourceUrl As Boolean = False

    Private currentTaskSettings As TaskSettings
    Private siteClient As CredentialResolver

    Public ReadOnly Overloads Property SupportsCancel As Boolean
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Overloads Property SupportsFinish As Boolean
        Get
            ' Finish is offered only when the navigator has no next view.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    Public ReadOnly Overloads Property SupportsBack As Boolean
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Overloads Property SupportsNext As Boolean
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property
    Private currentUserName As String
    Private currentDomainName As String
    Private passwordValue As String
    Private siteUrl As String
    ''' <summary>
    ''' Filled by CancelSharePointWebValidation and read by Validate. An empty value means the last
    ''' connection attempt succeeded.
    ''' </summary>
    Private lastError As String = String.Empty
    Private pendingMessage As String = String.Empty
    ''' <summary>
    ''' Built in Validate. CancelSharePointWebValidation uses it to connect, and Save reads its
    ''' Password when the password box shows the mask.
    ''' </summary>
    Private credential As System.Net.NetworkCredential
    ''' <summary>
    ''' CancelSharePointWebValidation disposes this and rebuilds it on every connection attempt.
    ''' Save passes the same instance to the navigator, so a later attempt on this page also
    ''' disposes the navigator's copy.
    ''' </summary>
    Private webContext As SiteWebContext
    ''' <summary>
    ''' Set only by CheckRemoteChannel and reset on Load. Save stores it as UseIEWebAuth for
    ''' SharePointOnline.
    ''' </summary>
    Private channelActive As Boolean

    Public ReadOnly Overloads Property ValidateOnBack As Boolean
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property UserName As String
        Get
            Return Me.currentUserName
        End Get
    End Property
    Public ReadOnly Property DomainName As String
        Get
            Return Me.currentDomainName
        End Get
    End Property
    Public ReadOnly Property Password As String
        Get
            Return Me.passwordValue
        End Get
    End Property
    Public ReadOnly Property Web As SiteWebContext
        Get
            Return Me.webContext
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            ' If Navigator is not an ExportNavigator, the cast throws and the error is logged, but
            ' the Finally block still runs the base Load.
            currentTaskSettings = DirectCast(Navigator, ExportNavigator).TaskSettings
            selectedProvider = currentTaskSettings.SourceSite.Provider
            channelActive = False
            If String.IsNullOrEmpty(currentTaskSettings.SourceSite.URL) Then
                hasSourceUrl = False
            Else
                hasSourceUrl = True
            End If
            URLTextBox.Text = currentTaskSettings.SourceSite.URL
            ' A URL that came with the task cannot be edited here.
            URLTextBox.ReadOnly = (URLTextBox.Text <> "")
            LoadFavoritesSettings()
            ' History and suggestions are loaded only for an editable URL. LoadURLHistory may put
            ' the default favorite into the box and, through its Finally block, swaps the text box
            ' for the URL combo.
            If (URLTextBox.ReadOnly) Then
                URLTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                LoadURLHistory()
                URLTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend

            End If
            ' Setting Text above fires URLTextBox_TextChanged, which sets Tag to Nothing. So the
            ' "not validated" marker is set afterwards.
            URLTextBox.Tag = ""
            URLTextBox.Focus()
            PopulateProfiles()
            ' SharePointOnline forces combo index 3 whatever mode is stored. The combo indexes map
            ' as 0 Anonymous, 1 Kerberos, 2 NTLM and 3 ForIntranet, and Validate, Save and
            ' CancelSharePointWebValidation use the same mapping.
            If selectedProvider = StsProvider.SharePointOnline Then
                AuthenticationModeCombo.SelectedIndex = 3
                ProfileList.Text = Environment.UserDomainName + "\" + Environment.UserName
            Else
                Select Case currentTaskSettings.SourceSite.AuthenticationMode
                    Case SPAuthenticationMode.Anonymous
                        AuthenticationModeCombo.SelectedIndex = 0
                    Case SPAuthenticationMode.Kerberos
                        AuthenticationModeCombo.SelectedIndex = 1
                    Case SPAuthenticationMode.NTLM
                        AuthenticationModeCombo.SelectedIndex = 2
                    Case SPAuthenticationMode.ForIntranet
                        AuthenticationModeCombo.SelectedIndex = 3
                End Select

                ' The "********" mask means "use the current user's or the stored profile's
                ' password" instead of typed text, and Validate and Save test for that exact
                ' string. Tag is set after Text because the password TextChanged handler clears
                ' Tag.
                If currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                    ProfileList.Text = Environment.UserDomainName + "\" + Environment.UserName
                    PasswordTextBox.Text = "********"
                    PasswordTextBox.Tag = "Real Password"
                ElseIf CredentialHelper.IsUserExists(currentTaskSettings.SourceSite.DomainUserName) Then
                    SelectProfile(ProfileList, currentTaskSettings.SourceSite.DomainUserName)
                    PasswordTextBox.Text = "********"
                    PasswordTextBox.Tag = "Real Password"
                Else
                    ProfileList.Text = currentTaskSettings.SourceSite.DomainUserName
                    PasswordTextBox.Focus()
                End If
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SharePointView", "LoadingSourceSiteSettings", ex.Message)
        Finally
            ' Runs even after an error, so the base page always loads and the page is always
            ' marked dirty.
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        If Trim(URLTextBox.Text) = "" Then
            ShowWarning(URLTextBox, "Enter the URL of a SharePoint site.", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Default credentials are the starting value and are kept for index 3. The other modes
        ' replace them below.
        Me.credential = DirectCast(System.Net.CredentialCache.DefaultCredentials, System.Net.NetworkCredential)
        Me.currentUserName = ""
        If AuthenticationModeCombo.SelectedIndex = 3 Then
            Me.selectedProvider = StsProvider.SharePointOnline
            Me.credential = DirectCast(System.Net.CredentialCache.DefaultCredentials, System.Net.NetworkCredential)
            Me.currentUserName = ""
        Else
            Me.selectedProvider = StsProvider.Remoting
            Me.currentUserName = ProfileList.Text.Trim()
            Me.currentTaskSettings.SourceSite.Provider = StsProvider.Remoting
            If [String].IsNullOrEmpty(currentUserName) Then
                ShowWarning(ProfileList, "Select a profile from the list or enter the user name.", "Example:" + vbCrLf + vbCrLf + _
                                           "User name - domain\user name or user@example.com", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' Rejects names that begin or end with a separator. For example, "corp\" and
            ' "@example.com" fail, while "corp\alice" passes.
            If (currentUserName.Trim().StartsWith("\")) Or (currentUserName.Trim().EndsWith("\")) Or _
                (currentUserName.Trim().StartsWith("@")) Or (currentUserName.Trim().EndsWith("@")) Then
                ShowWarning(ProfileList, "Enter the user name in the correct format.", "Example:" + vbCrLf + vbCrLf + _
                                           "User name - domain\user name or user@example.com", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Return False
            End If

            ' The credential comes from one of three sources. The current Windows account with the
            ' mask uses DefaultNetworkCredentials. Any other name with the mask uses the stored
            ' profile's credentials. A typed password builds a new credential from the user and
            ' domain fields that GetUserDomain is given, and the next line reads those fields.
            If [String].Equals(ProfileList.Text, Environment.UserDomainName + "\" + Environment.UserName, _
                               StringComparison.InvariantCultureIgnoreCase) _
               AndAlso String.Compare("********", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Me.credential = System.Net.CredentialCache.DefaultNetworkCredentials
            ElseIf String.Compare("********", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Me.credential = DirectCast(CredentialHelper.GetUserProfileCredentials(currentUserName), System.Net.NetworkCredential)
            Else
                passwordValue = PasswordTextBox.Text
                AppPaths.GetUserDomain(ProfileList.Text, currentUserName, currentDomainName)
                Me.credential = New System.Net.NetworkCredential(currentUserName, passwordValue, currentDomainName)
            End If
        End If
        ' The URL and credentials have not been edited since the last successful check, so no new
        ' connection is needed. The credential above has still been rebuilt.
        If (URLTextBox.Tag <> "") Then
            Return True
        End If

        siteUrl = URLTextBox.Text.Trim()

        siteUrl = siteUrl.Replace("\", "/")

        If Not hasSourceUrl Then
            ' The connection itself runs in CancelSharePointWebValidation through the
            ' ProcessStopAction event. A pre-filled URL skips it.
            Me.processStatusUpdater.StartProcess(Me, "", Nothing)
        End If
        Me.Refresh()
        ' On success, Tag becomes the stored URL, or the URL reported by the new web context, so
        ' the validated address can differ from the typed text. On failure, Tag stays empty, the
        ' error is shown and logged, and the method returns False.
        If lastError = String.Empty Then
            If (hasSourceUrl) Then
                URLTextBox.Tag = currentTaskSettings.SourceSite.URL
            ElseIf webContext IsNot Nothing Then
                URLTextBox.Tag = webContext.GetURL()
            Else
                URLTextBox.Tag = ""
            End If
        Else
            URLTextBox.Tag = ""
            ShowWarning(URLTextBox, lastError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            LogManager.Instance().WriteToLog("URLValidation", "Error", URLTextBox.Text, lastError)
        End If

        Cursor.Current = Cursors.Default
        If (URLTextBox.Tag <> "") Then
            ShowImportSettingsPage()
        End If

        Return (URLTextBox.Tag <> "")
    End Function

    Public Overrides Sub Save()
        Try
            ' Saves the validated URL from Tag, not the raw text in the box.
            currentTaskSettings.SourceSite.URL = CStr(URLTextBox.Tag)
            currentTaskSettings.SourceSite.Provider = selectedProvider
            ' SharePointOnline records the current Windows account name but never saves
            ' credentials. UseIEWebAuth reflects whether CheckRemoteChannel found an active remote
            ' session.
            If AuthenticationModeCombo.SelectedIndex = 3 Then
                currentTaskSettings.SourceSite.Provider = StsProvider.SharePointOnline
                currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                currentTaskSettings.SourceSite.DomainUserName = Environment.UserDomainName + _
                                                          "\" + Environment.UserName
                currentTaskSettings.SourceSite.SaveCredentials = False
                currentTaskSettings.SourceSite.UseIEWebAuth = channelActive
                currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.ForIntranet
            Else
                currentTaskSettings.SourceSite.Provider = StsProvider.Remoting
                currentTaskSettings.SourceSite.UseIEWebAuth = False
                currentTaskSettings.SourceSite.Password = PasswordTextBox.Text

                ' Index 3 has been handled above, so only indexes 0 to 2 are mapped here.
                Select Case AuthenticationModeCombo.SelectedIndex
                    Case 0
                        currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Anonymous

                    Case 1
                        currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Kerberos
                    Case 2
                        currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.NTLM
                End Select
                ' The current user with the mask is saved as "use logged-on user", with no stored
                ' credentials.
                If [String].Equals(ProfileList.Text, _
                                   Environment.UserDomainName + "\" + Environment.UserName, _
                                   StringComparison.InvariantCultureIgnoreCase) AndAlso _
                   String.Compare("********", PasswordTextBox.Text, _
                                  StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                    currentTaskSettings.SourceSite.DomainUserName = Environment.UserDomainName + "\" + Environment.UserName
                    currentTaskSettings.SourceSite.SaveCredentials = False
                Else
                    currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                    currentTaskSettings.SourceSite.DomainUserName = ProfileList.Text
                    Dim profileName As String
                    Dim profilePassword As String
                    profileName = ProfileList.Text
                    profilePassword = PasswordTextBox.Text
                    ' With the mask, the real password comes from the credential that Validate
                    ' built. The profile is then updated if it exists or added if it does not, and
                    ' the list is reloaded.
                    If [String].Compare("********", PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = _
                        0 Then
                        profilePassword = Me.credential.Password
                    Else
                        profilePassword = PasswordTextBox.Text
                    End If
                    If CredentialHelper.IsUserExists(profileName) Then
                        CredentialHelper.UpdateProfile(profileName, profilePassword)
                    Else
                        CredentialHelper.AddProfile(profileName, profilePassword)
                    End If
                    currentTaskSettings.SourceSite.SaveCredentials = True
                    PopulateProfiles()
                End If
            End If
            ' Favorites are changed and written to disk only when the check box is ticked.
            If Me.AddToFavoritesCheckBox.Checked Then
                AddCurrentURLToFavorites()
                SaveFavoritesSettings()
            End If
            ' Passes the connected web context to the navigator for the following pages.
            DirectCast(Navigator, ExportNavigator).Web = webContext
        Catch ex As Exception
            LogManager.Instance().WriteToLog("URLValidation", "SavingSourceSiteSettings", ex.Message)
        Finally
            ' Runs even if saving failed, so the navigator is always marked dirty and the base
            ' Save always runs.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Any password edit voids the last validation. It also clears the "Real Password" marker that
    ''' Load and the profile handler set.
    ''' </summary>
    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasswordTextBox.TextChanged
        ShowImportSettingsPage()
        URLTextBox.Tag = Nothing
        PasswordTextBox.Tag = ""
        Me.IsDirty = True
    End Sub

    Private Sub URLTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles URLTextBox.TextChanged
        ShowImportSettingsPage()
        URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Typing a profile name clears the password, so a masked stored password is not paired with a
    ''' different name.
    ''' </summary>
    Private Sub cmbProfile_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ProfileList.KeyPress
        ShowImportSettingsPage()
        PasswordTextBox.Text = ""
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' When the text names a stored profile, that profile is selected and its password is masked.
    ''' Setting Text fires the password handler, which clears Tag, so the "Real Password" marker is
    ''' set after it.
    ''' </summary>
    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedIndexChanged
        If CredentialHelper.IsUserExists(ProfileList.Text) Then
            SelectProfile(ProfileList, ProfileList.Text)
            PasswordTextBox.Text = "********"
            PasswordTextBox.Tag = "Real Password"
        End If
        URLTextBox.Tag = Nothing
        ShowImportSettingsPage()
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' A committed selection clears the password and forces a new validation.
    ''' </summary>
    Private Sub cmbProfile_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ProfileList.SelectionChangeCommitted
        URLTextBox.Tag = Nothing
        Me.IsDirty = True
        PasswordTextBox.Text = ""
        ShowImportSettingsPage()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the stored profiles, discarding any previous items.
    ''' </summary>
    Private Sub PopulateProfiles()
        ProfileList.Items.Clear()
        ProfileList.Items.AddRange(DirectCast(CredentialHelper.GetProfiles(False), Object()))
    End Sub

    ''' <summary>
    ''' FindStringExact returns -1 when the name is not found, so an unknown name leaves nothing
    ''' selected. The guard covers only an empty list.
    ''' </summary>
    Private Sub SelectProfile(ByVal targetList As ComboBox, ByVal profileName As String)
        Try
            Dim selectedProfileIndex As Integer = targetList.FindStringExact(profileName)
            If targetList.Items.Count > 0 Then
                targetList.SelectedIndex = selectedProfileIndex
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SharePointView", "Select Profile", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The status updater's stop action is where the connection to the site is actually made.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStopAction(ByVal sender As Object, _
                                                       ByVal e As ProgressEventArgs) Handles _
        processStatusUpdater.ProcessStopAction
        CancelSharePointWebValidation()
    End Sub

    ' Note : Private Sub CancelSharePointWebValidation has the code logic to Validate the SharePoint Web object
    Private Sub CancelSharePointWebValidation()
        ' Clears the previous error and web context first, so a failed attempt leaves lastError
        ' set and webContext Nothing. The chosen mode is also written into the task settings
        ' before Save runs.
        processStatusUpdater.SetMarqueeProgress(True)
        Try
            lastError = String.Empty
            pendingMessage = String.Empty
            processStatusUpdater.ResetProgress(True)
            processStatusUpdater.SetMessage("Validating SharePoint web")
            If webContext IsNot Nothing Then

                webContext.Dispose()
                webContext = Nothing
            End If
            selectedProvider = StsProvider.Remoting
            Select Case AuthenticationModeCombo.SelectedIndex
                Case 0
                    currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Anonymous
                Case 1
                    currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.Kerberos
                Case 2
                    currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.NTLM
                ' Index 3 switches the provider to SharePointOnline, and SessionState is cleared
                ' before connecting.
                Case 3
                    currentTaskSettings.SourceSite.AuthenticationMode = SPAuthenticationMode.ForIntranet
                    selectedProvider = StsProvider.SharePointOnline
            End Select
            If selectedProvider = StsProvider.SharePointOnline Then
                SessionState.Clear()
            End If

            ' The resolver combines the credential built in Validate, the application timeout, the
            ' mode, the provider and the owning form. Its web context becomes the page's
            ' webContext.
            siteClient = New CredentialResolver(credential,
                    ActivityReports.AppContext.GetTimeout(),
                    currentTaskSettings.SourceSite.AuthenticationMode, selectedProvider, Me.FindForm())

            Me.webContext = siteClient.CreateSharePointWeb(Me.siteUrl, "", _
                                                                               Me.processStatusUpdater)
        Catch soapEx As SiteServiceException
            If soapEx.InnerException IsNot Nothing Then
                If TypeOf soapEx.InnerException Is System.Web.Services.Protocols.SoapException AndAlso _
                    DirectCast(soapEx.InnerException, System.Web.Services.Protocols.SoapException).Detail IsNot Nothing Then
                    lastError = DirectCast(soapEx.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText
                Else
                    lastError = soapEx.InnerException.Message
                End If
            Else
                lastError = soapEx.Message
            End If
        Catch ex As Exception
            lastError = ex.Message
        Finally
            processStatusUpdater.SetMarqueeProgress(False)
        End Try
    End Sub

    ''' <summary>
    ''' Remembers the typed profile name, reloads the list after the profile dialog closes (the
    ''' dialog may have changed the stored profiles), and then reselects that name if it still
    ''' exists.
    ''' </summary>
    Private Sub AddNewProfileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        ProfileManagerButton.Click
        ShowImportSettingsPage()
        Dim profileName As String
        Dim newProfileForm As New ConnectionDialog()
        newProfileForm.ShowDialog(Me)
        newProfileForm.Dispose()
        profileName = ProfileList.Text
        PopulateProfiles()
        ShowImportSettingsPage()
        SelectProfile(ProfileList, profileName)
        IsDirty = True
    End Sub

    Private Sub chkFavorites_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddToFavoritesCheckBox.CheckedChanged
        IsDirty = True
    End Sub

    Private Sub llbDownloadOnlineDocuments_LinkClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Opens the documentation section of the update URL through explorer.exe.
        Process.Start("explorer.exe", AppPaths.GetToolUpdateUrl() + "#ONLINEDOCUMENTATION")
    End Sub

    ''' <summary>
    ''' Any change to the profile text voids the last validation.
    ''' </summary>
    Private Sub cmbProfile_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.TextChanged
        URLTextBox.Tag = Nothing
        Me.IsDirty = True
    End Sub

    Private Sub LoadURLHistory()
        Try

            If favorites IsNot Nothing Then
                ' A default favorite is pre-filled into both the combo and the hidden text box.
                Dim defaultSharePointURL As String = favorites.DefaultSharePointFavorite
                If Not String.IsNullOrEmpty(defaultSharePointURL) Then
                    URLComboBox.Text = defaultSharePointURL
                    URLTextBox.Text = defaultSharePointURL
                End If
                ' Suggestions come from the saved favorites only when that option is on and the
                ' list has entries. Otherwise the system URL history is used.
                If favorites.UseFavoritesAsSuggestions Then
                    If favorites.SharePointUrl IsNot Nothing AndAlso favorites.SharePointUrl.Count > 0 Then
                        URLComboBox.Items.Clear()
                        URLComboBox.Items.AddRange(favorites.SharePointUrl.ToArray())
                        URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        URLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                    Else
                        URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                        URLComboBox.AutoCompleteSource = AutoCompleteSource.HistoryList
                    End If
                Else
                    URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    URLComboBox.AutoCompleteSource = AutoCompleteSource.HistoryList
                End If
            Else
                URLComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                URLComboBox.AutoCompleteSource = AutoCompleteSource.HistoryList
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SharePointView", "FavoriteURLLoading", ex.Message)
        Finally
            ' Runs even if loading failed, so the URL combo is shown in either case.
            ToggleFavoritesAndSelectionView()
        End Try
    End Sub
    Private Sub ToggleFavoritesAndSelectionView()

        Try
            ' The combo is always the visible control. Its handler copies its text into
            ' URLTextBox, which stays the value that Validate and Save read.
            Me.URLComboBox.Visible = True
            Me.URLTextBox.Visible = Not Me.URLComboBox.Visible
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SharePointView", "ToggleFavoriteView", ex.Message)
        End Try
    End Sub

    Private Sub LoadFavoritesSettings()

        Try
            ' Favorites.xml in the working directory is optional, and a missing or empty file
            ' gives default settings. If loading throws, favorites can stay Nothing, a case that
            ' LoadURLHistory checks for.
            favorites = Nothing
            If System.IO.File.Exists(AppPaths.GetWorkingDirectory() + "Favorites.xml") Then
                favorites = SettingsFileStore(Of FavoriteSettings).LoadFromXml(AppPaths.GetWorkingDirectory() & "Favorites.xml")
            End If
            If (favorites Is Nothing) Then
                favorites = New FavoriteSettings()
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SharePointView", "FavoriteSettingsLoading", ex.Message)
        End Try
    End Sub

    Private Sub AddCurrentURLToFavorites()

        Dim currentUrl As String = String.Empty
        Try
            ' Uses the typed URL, not the validated Tag. The URL is added only if it is not
            ' already listed and FavoriteValidator accepts it.
            currentUrl = URLTextBox.Text.Trim()
            If Me.AddToFavoritesCheckBox.Checked AndAlso
               Not favorites.SharePointUrl.Contains(currentUrl) AndAlso
               FavoriteValidator.IsValidURL(currentUrl) Then
                ' Once the list holds FavoritesMaxLimit entries, new URLs are not added and only a
                ' log line is written.
                If favorites.SharePointUrl.Count < favorites.FavoritesMaxLimit Then
                    favorites.SharePointUrl.Add(currentUrl)
                Else
                    LogManager.Instance().WriteToLog("SharePointView", "AddCurrentURLtoFavorites", "You are using the unlicensed version of SP List X. This version allows you to save maximum of 5 entries in Favorite SharePoint URLs.")
                End If
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SharePointView", "AddCurrentURLtoFavorites", ex.Message)
        End Try
    End Sub
    Private Sub SaveFavoritesSettings()

        Try
            ' Writes the whole favorites object back to the file. A failure is only logged.
            SettingsFileStore(Of FavoriteSettings).SaveToXml(favorites, AppPaths.GetWorkingDirectory() + "Favorites.xml")
        Catch ex As Exception
            LogManager.Instance().WriteToLog("SaveFavoritesSettings", "Cannot save favorite settings", ex.Message)
        End Try
    End Sub

    Private Sub cmbURL_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles URLComboBox.TextChanged, URLComboBox.SelectedIndexChanged
        ' Copying the text fires URLTextBox_TextChanged, so picking or typing a URL in the combo
        ' also voids the last validation.
        URLTextBox.Text = URLComboBox.Text
    End Sub

    Private Sub MarkDirty(sender As Object, e As EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Runs only for SharePointOnline with a connected web context. It asks a local named-pipe
    ''' service whether a remote session is active for the site URL.
    ''' </summary>
    Private Sub CheckRemoteChannel()
        channelActive = False
        If selectedProvider = StsProvider.SharePointOnline AndAlso webContext IsNot Nothing Then
            Dim address As String
            Dim remoteService As IRemoteService
            Try
                address = String.Format("net.pipe://localhost/{0}", AppPaths.GetPipeName())
                ' The factory is disposed by the Using block. Any pipe or service failure leaves
                ' channelActive False and is logged.
                Using factory As New ChannelFactory(Of IRemoteService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(address))
                    remoteService = factory.CreateChannel()
                    If remoteService.IsActive(webContext.GetURL()) Then
                        channelActive = True
                        LogManager.Instance().WriteToLog("SharePointView", "RemoteChannel", New Object() {webContext.GetURL(), "Remote session is active"})
                    End If
                End Using
            Catch ex As Exception
                channelActive = False
                LogManager.Instance().WriteToLog("SharePointView", "RemoteChannel", ex.Message)
            End Try
        End If
    End Sub

    Private Sub cmbAuthentication_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AuthenticationModeCombo.SelectedIndexChanged
        ' SharePointOnline uses the current Windows account, so the stored-profile controls are
        ' disabled for index 3.
        If AuthenticationModeCombo.SelectedIndex = 3 Then
            StoredProfilePanel.Enabled = False
        Else
            StoredProfilePanel.Enabled = True
        End If
        IsDirty = True
        URLTextBox.Tag = Nothing

    End Sub
End Class
End Namespace
