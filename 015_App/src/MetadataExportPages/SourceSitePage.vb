' Drives a wizard page that collects the source site URL and the credentials used to reach it,
' checks them by opening the site, and writes the choices back into the task settings. Load fills
' the controls from the navigator's task settings, the stored profiles and the favorites file.
' Validate turns the control state into a provider and a credential, then runs fetchSiteWeb on the
' status updater unless the URL came from the settings. The validated URL is cached in
' URLTextBox.Tag, and every handler that changes the URL, profile or password clears it so the
' next Validate opens the site again. Save relies on the provider and credential that Validate
' left in the fields, stores the profile password and favorites, and hands the opened web to the
' navigator.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SPListX.Exporting.Model

Imports Io = System.IO
Imports System.ServiceModel

Namespace MetadataExportPages
Public Class SourceSitePage
    Implements INavigationView
    ''' <summary>
    ''' Load replaces this with the navigator's task settings, so the constructor argument only
    ''' serves until Load runs.
    ''' </summary>
    Dim currentTaskSettings As TaskSettings
    Dim favorites As FavoriteSettings = New FavoriteSettings()
    ''' <summary>
    ''' Provider used for the connection; Load reads it from the settings and Validate resets it
    ''' from the online check box before each fetch.
    ''' </summary>
    Dim provider As StsProvider = StsProvider.Claims

    ''' <summary>
    ''' Web opened by the last successful fetch; fetchSiteWeb disposes the previous one before
    ''' opening another, and Save passes it to the navigator.
    ''' </summary>
    Dim siteWeb As SharePointWeb
    Dim siteUrl As String
    ''' <summary>
    ''' Credential built by Validate and used by fetchSiteWeb; Save also reads its password when the
    ''' password box still shows the placeholder.
    ''' </summary>
    Dim myCreds As System.Net.NetworkCredential
    Dim webName As String
    Dim loginName As String

    Dim spServer As SharePointServer
    ''' <summary>
    ''' Set by loadClaimStatus when the status service reports the site active, and saved as the
    ''' portal-load flag only for online sites.
    ''' </summary>
    Dim isMSOnline As Boolean

    ''' <summary>
    ''' Filled by fetchSiteWeb on failure and read by Validate after the fetch; empty means the site
    ''' opened.
    ''' </summary>
    Dim errorMessage As String = String.Empty
    Dim userError As String = String.Empty

    Public ReadOnly Property SupportsCancel As Boolean Implements INavigationView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish As Boolean Implements INavigationView.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator has no next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack As Boolean Implements INavigationView.SupportsBack
        Get
            Return Not Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean Implements INavigationView.SupportsNext
        Get
            Return Not Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack As Boolean Implements INavigationView.ValidateOnBack
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Runs the fetch through its DoWork event, which calls fetchSiteWeb.
    ''' </summary>
    Dim WithEvents processStatusUpdater As StatusUpdater = New StatusUpdater(False)


    ''' <summary>
    ''' Returns the login name Validate set; it stays empty when the online check box is ticked or
    ''' the stored profile option is not checked.
    ''' </summary>
    ReadOnly Property UserName As String
        Get
            Return loginName
        End Get
    End Property

    ''' <summary>
    ''' webName is passed to AccountHelper.SetFormatedUserInfo together with loginName when a typed
    ''' password is used; nothing else in this page assigns it.
    ''' </summary>
    ReadOnly Property DomainName As String
        Get
            Return webName
        End Get
    End Property

    Dim passwordStr As String
    ReadOnly Property Password As String
        Get
            Return passwordStr
        End Get
    End Property

    ReadOnly Property Web As SharePointWeb
        Get
            Return siteWeb
        End Get
    End Property

    Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)

        Me.currentTaskSettings = settings
        InitializeComponent()
    End Sub

    Public Overrides Sub Load()
        Try
            ' The navigator is cast to IExportTaskContext, so this page needs a navigator
            ' implementing that interface; the settings it holds replace the ones given to the
            ' constructor.
            currentTaskSettings = CType(Navigator, IExportTaskContext).TaskSettings
            provider = currentTaskSettings.SourceSite.Provider
            isMSOnline = False

            ' isUrlStored later decides whether Validate opens the site or accepts the saved URL
            ' as it is.
            If String.IsNullOrEmpty(currentTaskSettings.SourceSite.URL) Then
                isUrlStored = False
            Else
                isUrlStored = True
            End If
            URLTextBox.Text = currentTaskSettings.SourceSite.URL
            ' A saved URL locks the box, so it cannot be edited and no autocomplete suggestions
            ' are loaded for it.
            URLTextBox.ReadOnly = URLTextBox.Text <> ""

            loadFavorites()
            If URLTextBox.ReadOnly Then
                URLTextBox.AutoCompleteMode = AutoCompleteMode.None
            Else
                updateAutoComplete_URL()
                URLTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If

            ' An empty Tag marks the URL as not yet validated.
            URLTextBox.Tag = ""
            URLTextBox.Focus()

            ' Profiles must be in the list before selectProfile can find one by its exact text.
            loadProfiles()

            If provider = StsProvider.Microsoft_Online Then
                IsOnlineCheckBox.Checked = True
                ProfileList.Text = System.Environment.UserDomainName + ResourceStrings.DomainSeparator() + System.Environment.UserName
            Else
                IsOnlineCheckBox.Checked = False
                ' A current-user session shows the Windows domain and user name with the
                ' placeholder password, which Validate later maps to the default network
                ' credential.
                If currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser Then
                    ProfileList.Text = System.Environment.UserDomainName + ResourceStrings.DomainSeparator() + System.Environment.UserName
                    PasswordTextBox.Text = ResourceStrings.InvariantPassword()
                    PasswordTextBox.Tag = ResourceStrings.InvariantPasswordTag()
                    UseStoredProfileOption.Checked = True
                Else
                    UseStoredProfileOption.Checked = True
                    ' A known profile is selected and given the placeholder so its stored password
                    ' is used; an unknown name is shown as plain text and focus moves to the
                    ' password box for typing.
                    If ProfileStore.Exists(currentTaskSettings.SourceSite.DomainUserName) Then
                        selectProfile(ProfileList, currentTaskSettings.SourceSite.DomainUserName)
                        PasswordTextBox.Text = ResourceStrings.InvariantPassword()
                        PasswordTextBox.Tag = ResourceStrings.InvariantPasswordTag()
                    Else
                        ProfileList.Text = currentTaskSettings.SourceSite.DomainUserName
                        PasswordTextBox.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Load failures are only logged; the Finally still completes the base load and marks
            ' the page dirty.
            AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.LoadLogMessage(), ex.Message)
        Finally
            MyBase.Load()
            MyBase.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds the provider and credential from the controls, then confirms the URL by opening the
    ''' site unless Tag already holds a validated URL; returns True only when Tag ends up non-empty.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(URLTextBox.Text) = "" Then
            ShowMessage(URLTextBox, ResourceStrings.UrlIsEmptyMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Default credentials remain in place for the online provider and whenever the stored
        ' profile option is not checked.
        myCreds = System.Net.CredentialCache.DefaultCredentials
        loginName = ""
        If IsOnlineCheckBox.Checked Then
            provider = StsProvider.Microsoft_Online
            myCreds = System.Net.CredentialCache.DefaultCredentials()
            loginName = ""
        Else
            provider = StsProvider.Claims
            If UseStoredProfileOption.Checked Then
                loginName = ProfileList.Text.Trim()

                currentTaskSettings.SourceSite.Provider = StsProvider.Claims

                If String.IsNullOrEmpty(loginName) Then
                    ShowMessage(ProfileList, ResourceStrings.UserNameIsEmptyMessage(), ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                ElseIf loginName.Trim().StartsWith(ResourceStrings.DomainSeparator()) Or loginName.Trim().EndsWith(ResourceStrings.DomainSeparator()) Or loginName.Trim().StartsWith(ResourceStrings.UserPrincipalSeparator()) Or loginName.Trim().EndsWith(ResourceStrings.UserPrincipalSeparator()) Then
                    ShowMessage(ProfileList, ResourceStrings.UserNameIsInvalidMessage(), ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' Three credential sources: the current Windows user with the placeholder gets the
                ' default network credential, any other profile with the placeholder gets its
                ' stored credential, and a typed password builds a new credential from the profile
                ' text.
                If String.Equals(ProfileList.Text, String.Concat(System.Environment.UserDomainName, ResourceStrings.DomainSeparator(), System.Environment.UserName), StringComparison.InvariantCultureIgnoreCase) _
                    AndAlso String.Compare(ResourceStrings.InvariantPassword(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    myCreds = System.Net.CredentialCache.DefaultNetworkCredentials
                ElseIf String.Compare(ResourceStrings.InvariantPassword(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    myCreds = CType(ProfileStore.GetCredential(loginName), System.Net.NetworkCredential)
                Else
                    passwordStr = PasswordTextBox.Text
                    AccountHelper.SetFormatedUserInfo(ProfileList.Text, loginName, webName)
                    myCreds = New System.Net.NetworkCredential(loginName, passwordStr, webName)
                End If
            End If
        End If

        ' A non-empty Tag means this URL and credential pair already passed; the change handlers
        ' clear it, so a repeat Validate without edits skips the network call.
        If URLTextBox.Tag <> "" Then
            Return True
        End If

        siteUrl = URLTextBox.Text.Trim()
        ' Each domain separator in the typed URL is replaced by the path separator before the
        ' fetch.
        siteUrl = siteUrl.Replace(ResourceStrings.DomainSeparator(), ResourceStrings.PathSeparator())

        ' A URL loaded from the settings is not fetched again; fetchSiteWeb runs only for a URL
        ' entered on this page, setting errorMessage and siteWeb.
        If Not isUrlStored Then
            processStatusUpdater.RunProcess(Me, "", Nothing)
        End If

        Refresh()
        ' On success Tag takes the saved URL or the address reported by the opened web, which Save
        ' then stores; on failure Tag is cleared and the error is shown and logged.
        If errorMessage = String.Empty Then
            If isUrlStored Then
                URLTextBox.Tag = currentTaskSettings.SourceSite.URL
            Else
                URLTextBox.Tag = siteWeb.GetUrl()
            End If
        Else
            URLTextBox.Tag = ""
            ShowMessage(URLTextBox, errorMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            AppServices.GetLogger().WriteToLog(ResourceStrings.ValidateUrlLogSource(), ResourceStrings.WebValidationLogMessage(), URLTextBox.Text, errorMessage)
        End If

        Cursor.Current = Cursors.Default
        If URLTextBox.Tag <> "" Then
            Me.updateAuthBasicFormView()
        End If
        Return URLTextBox.Tag <> ""
    End Function

    ''' <summary>
    ''' Writes the page's choices into the source site settings; it reads provider and myCreds as
    ''' Validate left them, so it depends on Validate having run first.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            ' Tag holds the validated URL, not the raw text box content.
            currentTaskSettings.SourceSite.URL = URLTextBox.Tag
            currentTaskSettings.SourceSite.Provider = provider
            If IsOnlineCheckBox.Checked Then
                currentTaskSettings.SourceSite.Provider = StsProvider.Microsoft_Online
                currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                currentTaskSettings.SourceSite.DomainUserName = String.Concat(System.Environment.UserDomainName, ResourceStrings.DomainSeparator(), System.Environment.UserName)
                currentTaskSettings.SourceSite.SaveCredentials = False
                currentTaskSettings.SourceSite.msOnPortelLoad = isMSOnline
            Else
                currentTaskSettings.SourceSite.Provider = StsProvider.Claims
                currentTaskSettings.SourceSite.msOnPortelLoad = False

                If UseStoredProfileOption.Checked Then
                    If String.Equals(ProfileList.Text, String.Concat(System.Environment.UserDomainName, ResourceStrings.DomainSeparator(), System.Environment.UserName), StringComparison.InvariantCultureIgnoreCase) _
                        AndAlso String.Compare(ResourceStrings.InvariantPassword(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                        currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = True
                        currentTaskSettings.SourceSite.DomainUserName = String.Concat(System.Environment.UserDomainName, ResourceStrings.DomainSeparator(), System.Environment.UserName)
                        currentTaskSettings.SourceSite.SaveCredentials = False
                    Else
                        currentTaskSettings.SourceSite.UseCurrentlyLoggedOnUser = False
                        currentTaskSettings.SourceSite.DomainUserName = ProfileList.Text

                        Dim profileName As String
                        Dim profilePassword As String

                        profileName = ProfileList.Text
                        profilePassword = PasswordTextBox.Text

                        ' The placeholder means the real password came from the store, so it is
                        ' taken from the credential Validate loaded; an existing profile shown
                        ' with the placeholder is therefore updated with its own stored password.
                        If String.Compare(ResourceStrings.InvariantPassword(), PasswordTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            profilePassword = myCreds.Password
                        Else
                            profilePassword = PasswordTextBox.Text
                        End If

                        ' A profile name typed with a new password is added to the store; an
                        ' existing one only has its password replaced.
                        If ProfileStore.Exists(profileName) Then
                            ProfileStore.UpdatePassword(profileName, profilePassword)
                        Else
                            ProfileStore.AddProfile(profileName, profilePassword)
                        End If

                        currentTaskSettings.SourceSite.SaveCredentials = True
                        loadProfiles()
                    End If
                End If
            End If

            ' The URL is first added to the in-memory favorites, then the whole list is written to
            ' the favorites file.
            If AddToFavoritesCheckBox.Checked Then
                loadFavoriteForEditing()
                saveFavorites()
            End If

            ' Hands the opened web to later pages through the navigator context.
            CType(Navigator, IExportTaskContext).Web = siteWeb
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(ResourceStrings.ValidateUrlLogSource(), ResourceStrings.SaveAuthenticationLogMessage(), ex.Message)
        Finally
            ' Dirty is set and the base save runs even when saving fails, after the failure has
            ' been logged.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try

    End Sub

    ''' <summary>
    ''' Toggling or enabling the stored profile option clears the validated URL; the profile panel
    ''' is usable only while the option is both checked and enabled.
    ''' </summary>
    Private Sub SiteUseCurrentlyLoggedOnUserChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseStoredProfileOption.CheckedChanged, UseStoredProfileOption.EnabledChanged
        updateAuthBasicFormView()

        StoredProfilePanel.Enabled = UseStoredProfileOption.Checked And UseStoredProfileOption.Enabled
        URLTextBox.Tag = Nothing
        MyBase.IsDirty = True
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        ' Any password change, including code setting the placeholder, clears both tags, so code
        ' that sets the placeholder assigns the password tag after the text.
        updateAuthBasicFormView()
        URLTextBox.Tag = Nothing
        PasswordTextBox.Tag = ""
        MyBase.IsDirty = True
    End Sub

    Private Sub URLTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles URLTextBox.TextChanged
        updateAuthBasicFormView()
        ' Nothing counts as not validated, because Visual Basic compares Nothing equal to an empty
        ' string in the Tag checks of Validate.
        URLTextBox.Tag = Nothing
        MyBase.IsDirty = True
    End Sub

    Private Sub ProfileList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProfileList.KeyPress
        ' Typing in the profile list empties the password box, so a typed name never keeps another
        ' profile's placeholder.
        updateAuthBasicFormView()
        PasswordTextBox.Text = String.Empty
        MyBase.IsDirty = True
    End Sub

    Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
        ' Only names found in the store get the placeholder password; other names keep whatever
        ' the password box holds.
        If ProfileStore.Exists(ProfileList.Text) Then
            selectProfile(ProfileList, ProfileList.Text)
            ' Text is set before Tag because the password TextChanged handler clears the tag.
            PasswordTextBox.Text = ResourceStrings.InvariantPassword()
            PasswordTextBox.Tag = ResourceStrings.InvariantPasswordTag()
        End If

        URLTextBox.Tag = Nothing
        updateAuthBasicFormView()
        MyBase.IsDirty = True
    End Sub

    Private Sub profileList_SelectionChangeCommited(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectionChangeCommitted
        ' A selection the user commits empties the password box and clears the validated URL.
        URLTextBox.Tag = Nothing
        MyBase.IsDirty = True
        PasswordTextBox.Text = String.Empty
        updateAuthBasicFormView()
    End Sub

    Private Sub loadProfiles()
        ProfileList.Items.Clear()
        ' Rebuilt from the store so that profiles added or removed elsewhere appear; the current
        ' selection is not restored here.
        ProfileList.Items.AddRange(ProfileStore.GetProfileArray(False))
    End Sub

    Private Sub selectProfile(ByVal comboBox As ComboBox, ByVal profileName As String)
        Try
            Dim index As Integer
            ' FindStringExact returns -1 for an unknown name, which clears the selection rather
            ' than picking another profile; the count check avoids setting an index on an empty
            ' list.
            index = comboBox.FindStringExact(profileName)
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.SelectProfileLogMessage(), ex.Message)
        End Try

    End Sub

    Private Sub processStatusUpdater_DoWork(ByVal sender As Object, ByVal e As StatusWorkEventArgs) Handles processStatusUpdater.DoWork
        fetchSiteWeb()
    End Sub

    Private isUrlStored As Boolean = False
    ''' <summary>
    ''' Runs inside the status updater with the page controls disabled, and re-enables them in
    ''' Finally whatever the outcome.
    ''' </summary>
    Private Sub fetchSiteWeb()
        processStatusUpdater.DisabledControls(True)

        Try
            ' Both messages are reset first so that Validate sees only this attempt's result.
            errorMessage = String.Empty
            userError = String.Empty

            processStatusUpdater.UpdateStatus(ResourceStrings.FetchingSiteWebMessage())

            If siteWeb IsNot Nothing Then
                siteWeb.Dispose()
                siteWeb = Nothing
            End If

            ' The online provider needs its session initialized before the server object is built.
            If provider = StsProvider.Microsoft_Online Then
                SharePointSearch.OnlineSession.Initialize()
            End If

            spServer = New SharePointServer(myCreds, ApplicationSettings.DomainUserNameProfileStore(), provider, Me.FindForm())

            ' The empty second argument is passed as it is; siteUrl is the trimmed text with
            ' separators already replaced by Validate.
            siteWeb = spServer.GetWeb(siteUrl, "")

            ' Runs only after the web opens, since loadClaimStatus queries the service with the
            ' web's URL.
            loadClaimStatus()
        Catch ex As SharePointException
            ' The most specific message is kept: a SOAP fault's detail text, otherwise the inner
            ' exception message, otherwise the outer message.
            If ex.InnerException IsNot Nothing Then
                If TypeOf (ex.InnerException) Is System.Web.Services.Protocols.SoapException Then
                    errorMessage = If(CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail Is Nothing, ex.InnerException.Message, CType(ex.InnerException, System.Web.Services.Protocols.SoapException).Detail.InnerText)
                Else
                    errorMessage = ex.InnerException.Message
                End If
            Else
                errorMessage = ex.Message
            End If
        Catch ex As Exception
            errorMessage = ex.Message
        Finally
            processStatusUpdater.DisabledControls(False)
        End Try
    End Sub

    Private Sub ProfileManagerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileManagerButton.Click
        updateAuthBasicFormView()

        Dim selectedProfile As String
        Using m As SharePointSearch.ProfileManagerForm = New SharePointSearch.ProfileManagerForm()
            m.ShowDialog(Me)
        End Using

        ' The profile text is read after the dialog closes, the list is reloaded and that name is
        ' selected again; if the dialog removed it, FindStringExact finds nothing and the
        ' selection is cleared.
        selectedProfile = ProfileList.Text

        loadProfiles()
        updateAuthBasicFormView()

        selectProfile(ProfileList, selectedProfile)

        MyBase.IsDirty = True
    End Sub

    Private Sub AddToFavoritesCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AddToFavoritesCheckBox.CheckedChanged
        MyBase.IsDirty = True
    End Sub

    Private Sub url_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        System.Diagnostics.Process.Start(ResourceStrings.HelpApplication(), String.Concat(AccountHelper.GetApplicationPath(), ResourceStrings.HelpFileName()))
    End Sub

    Private Sub ProfileList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.TextChanged
        URLTextBox.Tag = Nothing
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' Prefills the URL from the default favorite and, when favorites serve as suggestions and the
    ''' list is not empty, loads them into the combo box; in every other case the combo falls back
    ''' to history suggestions.
    ''' </summary>
    Private Sub updateAutoComplete_URL()
        Try
            Dim favorite As String
            If favorites IsNot Nothing Then
                favorite = favorites.DefaultSharePointFavorite
                If Not String.IsNullOrEmpty(favorite) Then
                    URLComboBox.Text = favorite
                    URLTextBox.Text = favorite
                End If

                If favorites.UseFavoritesAsSuggestions Then
                    If (Not favorites.SharePointUrl Is Nothing) AndAlso favorites.SharePointUrl.Count > 0 Then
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
            AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.FavoritesSuggestionLogMessage(), ex.Message)
        Finally
            ' Runs even after a failure, so exactly one of the combo box and the text box ends up
            ' visible.
            setComboBoxVisibility()
        End Try
    End Sub

    Private Sub setComboBoxVisibility()
        Try
            ' The combo box is shown only when its suggestions come from the favorites list.
            URLComboBox.Visible = URLComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
            URLTextBox.Visible = Not URLComboBox.Visible
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.SetComboBoxVisibilityLogMessage(), ex.Message)
        End Try
    End Sub

    Private Sub loadFavorites()
        Try
            ' Cleared first; a missing file or an empty load result gives a fresh
            ' FavoriteSettings, while an exception leaves favorites Nothing, a case
            ' updateAutoComplete_URL handles.
            favorites = Nothing

            If Io.File.Exists(String.Concat(AccountHelper.GetDataDirectoryPath(), ResourceStrings.FavoritesFileName())) Then
                favorites = SettingsFile(Of FavoriteSettings).LoadFromXml(String.Concat(AccountHelper.GetDataDirectoryPath(), ResourceStrings.FavoritesFileName()))
            End If

            If favorites Is Nothing Then
                favorites = New FavoriteSettings()
            End If
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.FavoritesFileLogMessage(), ex.Message)
        End Try

    End Sub

    Private Sub loadFavoriteForEditing()
        Dim url As String = String.Empty
        Try
            url = URLTextBox.Text.Trim()
            ' A URL is added only when the box is checked, the URL is not already listed and
            ' TargetWebURLValidation accepts it.
            If AddToFavoritesCheckBox.Checked AndAlso Not favorites.SharePointUrl.Contains(url) _
                AndAlso SharePointSearch.Auth.TargetWebURLValidation(url) Then
                ' The list is capped: with a limit of 10 and 10 saved URLs, the new URL is not
                ' added and the limit message is logged instead.
                If favorites.SharePointUrl.Count < favorites.FavoritesMaxLimit Then
                    favorites.SharePointUrl.Add(url)
                Else
                    AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.FavoriteSettingsLogMessage(), ResourceStrings.FavoritesLimitReachedMessage())
                End If
            End If
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.FavoriteSettingsLogMessage(), ex.Message)
        End Try
    End Sub

    Private Sub saveFavorites()
        Try
            SettingsFile(Of FavoriteSettings).SaveAsXml(favorites, String.Concat(AccountHelper.GetDataDirectoryPath(), ResourceStrings.FavoritesFileName()))
        Catch ex As Exception
            AppServices.GetLogger().WriteToLog(ResourceStrings.SaveFavoritesLogSource(), ResourceStrings.SaveFavoritesLogMessage(), ex.Message)
        End Try
    End Sub

    Private Sub SPListXUrlComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles URLComboBox.TextChanged, URLComboBox.SelectedIndexChanged
        ' Mirrors the combo box into the text box, since Validate and Save read only URLTextBox;
        ' this also raises URLTextBox_TextChanged and clears the validated URL.
        URLTextBox.Text = URLComboBox.Text
    End Sub

    Private Sub IsOnlineCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles IsOnlineCheckBox.CheckedChanged
        MyBase.IsDirty = True
    End Sub

    ''' <summary>
    ''' Asks a local status service over a named pipe whether the opened online site is active,
    ''' setting isMSOnline; any failure leaves it False and is logged.
    ''' </summary>
    Private Sub loadClaimStatus()
        isMSOnline = False

        If provider = StsProvider.Microsoft_Online AndAlso Not siteWeb Is Nothing Then
            Dim addr As String
            Dim proxy As ISharePointStatusService
            Try
                ' The address is built from the pipe address format and the application's pipe
                ' name.
                addr = String.Format(ResourceStrings.PipeAddressFormat(), AccountHelper.GetPipeName())
                Using channel As ChannelFactory(Of ISharePointStatusService) = New ChannelFactory(Of ISharePointStatusService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(addr))
                    proxy = channel.CreateChannel()

                    If proxy.IsActive(siteWeb.GetUrl()) Then
                        isMSOnline = True
                        AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.MicrosoftOnlineStatusLogMessage(), siteWeb.GetUrl(), ResourceStrings.MicrosoftOnlineStatusText())
                    End If
                End Using
            Catch ex As Exception
                isMSOnline = False
                AppServices.GetLogger().WriteToLog(ResourceStrings.ViewName(), ResourceStrings.MicrosoftOnlineStatusLogMessage(), ex.Message)
            End Try
        End If
    End Sub

    Private Sub JITPManageMessageLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SingleSignOnDescriptionLabel.Click
        ' Clicking the single sign-on description ticks the online check box, the same as clicking
        ' the box itself.
        IsOnlineCheckBox.Checked = True
    End Sub

    Private Sub StoredProfieCredentialDescriptionLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StoredProfieCredentialDescriptionLabel.Click
        ' Clicking the stored profile description selects the stored profile option.
        UseStoredProfileOption.Checked = True
    End Sub
End Class
End Namespace
