' What the source site page (MetadataExportPages/SourceSitePage) names and no file holds. Its texts
' (ResourceStrings) are missing string-table members returning their own names, but for the values the sibling
' pages write as literals for the same work: the domain, path and user-principal separators, the password box's
' marker and tag (SingleSignOnCredentialsPage), the pipe address of the remote session service and the favorites
' file (SiteConnectionPage), the help program (the sibling links'). Its connector SharePointServer is the site
' connector (CredentialResolver) under the page's constructor; updateAuthBasicFormView is the sibling page's
' StateChanged at the same places (the page's buttons are read again).
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace MetadataExportPages

    Partial Public Class SourceSitePage

        Private Sub updateAuthBasicFormView()
            NotifyStateChanged()
        End Sub

        ' The designer's banner texts (ViewTitle, ViewDescription).
        Private Sub SetViewTitle(ByVal title As String)
            ViewTitle = title
        End Sub

        Private Sub SetViewDescription(ByVal description As String)
            ViewDescription = description
        End Sub

    End Class

    Friend NotInheritable Class ResourceStrings
        Private Sub New()
        End Sub
        Public Shared Function DomainSeparator() As String
            Return "\"
        End Function
        Public Shared Function PathSeparator() As String
            Return "/"
        End Function
        Public Shared Function UserPrincipalSeparator() As String
            Return "@"
        End Function
        Public Shared Function InvariantPassword() As String
            Return "***********"
        End Function
        Public Shared Function InvariantPasswordTag() As String
            Return "Changed"
        End Function
        Public Shared Function PipeAddressFormat() As String
            Return "net.pipe://localhost/{0}"
        End Function
        Public Shared Function FavoritesFileName() As String
            Return "Favorites.xml"
        End Function
        Public Shared Function HelpApplication() As String
            Return "explorer.exe"
        End Function
        Public Shared Function HelpFileName() As String
            Return AppEnvironment.AppPaths.HelpUrl()
        End Function
        Public Shared Function AddToFavoritesName() As String
            Return NameOf(AddToFavoritesName)
        End Function
        Public Shared Function AddToFavoritesText() As String
            Return NameOf(AddToFavoritesText)
        End Function
        Public Shared Function ButtonImageKey() As String
            Return NameOf(ButtonImageKey)
        End Function
        Public Shared Function ButtonImageListStream() As String
            Return NameOf(ButtonImageListStream)
        End Function
        Public Shared Function CredentialsLabelName() As String
            Return NameOf(CredentialsLabelName)
        End Function
        Public Shared Function CredentialsLabelText() As String
            Return NameOf(CredentialsLabelText)
        End Function
        Public Shared Function ExampleLabelName() As String
            Return NameOf(ExampleLabelName)
        End Function
        Public Shared Function ExampleLabelText() As String
            Return NameOf(ExampleLabelText)
        End Function
        Public Shared Function FavoriteSettingsLogMessage() As String
            Return NameOf(FavoriteSettingsLogMessage)
        End Function
        Public Shared Function FavoritesFileLogMessage() As String
            Return NameOf(FavoritesFileLogMessage)
        End Function
        Public Shared Function FavoritesLimitReachedMessage() As String
            Return NameOf(FavoritesLimitReachedMessage)
        End Function
        Public Shared Function FavoritesSuggestionLogMessage() As String
            Return NameOf(FavoritesSuggestionLogMessage)
        End Function
        Public Shared Function FetchingSiteWebMessage() As String
            Return NameOf(FetchingSiteWebMessage)
        End Function
        Public Shared Function IsOnlineName() As String
            Return NameOf(IsOnlineName)
        End Function
        Public Shared Function IsOnlineText() As String
            Return NameOf(IsOnlineText)
        End Function
        Public Shared Function LabelFontName() As String
            Return NameOf(LabelFontName)
        End Function
        Public Shared Function LoadLogMessage() As String
            Return NameOf(LoadLogMessage)
        End Function
        Public Shared Function MessageCaption() As String
            Return NameOf(MessageCaption)
        End Function
        Public Shared Function MicrosoftOnlineStatusLogMessage() As String
            Return NameOf(MicrosoftOnlineStatusLogMessage)
        End Function
        Public Shared Function MicrosoftOnlineStatusText() As String
            Return NameOf(MicrosoftOnlineStatusText)
        End Function
        Public Shared Function PasswordLabelName() As String
            Return NameOf(PasswordLabelName)
        End Function
        Public Shared Function PasswordLabelText() As String
            Return NameOf(PasswordLabelText)
        End Function
        Public Shared Function PasswordTextBoxName() As String
            Return NameOf(PasswordTextBoxName)
        End Function
        Public Shared Function ProfileLabelName() As String
            Return NameOf(ProfileLabelName)
        End Function
        Public Shared Function ProfileLabelText() As String
            Return NameOf(ProfileLabelText)
        End Function
        Public Shared Function ProfileListName() As String
            Return NameOf(ProfileListName)
        End Function
        Public Shared Function ProfileManagerButtonName() As String
            Return NameOf(ProfileManagerButtonName)
        End Function
        Public Shared Function ProfileManagerButtonText() As String
            Return NameOf(ProfileManagerButtonText)
        End Function
        Public Shared Function ProfileManagerButtonToolTip() As String
            Return NameOf(ProfileManagerButtonToolTip)
        End Function
        Public Shared Function SaveAuthenticationLogMessage() As String
            Return NameOf(SaveAuthenticationLogMessage)
        End Function
        Public Shared Function SaveFavoritesLogMessage() As String
            Return NameOf(SaveFavoritesLogMessage)
        End Function
        Public Shared Function SaveFavoritesLogSource() As String
            Return NameOf(SaveFavoritesLogSource)
        End Function
        Public Shared Function SelectProfileLogMessage() As String
            Return NameOf(SelectProfileLogMessage)
        End Function
        Public Shared Function SetComboBoxVisibilityLogMessage() As String
            Return NameOf(SetComboBoxVisibilityLogMessage)
        End Function
        Public Shared Function SingleSignOnDescriptionName() As String
            Return NameOf(SingleSignOnDescriptionName)
        End Function
        Public Shared Function SingleSignOnDescriptionText() As String
            Return NameOf(SingleSignOnDescriptionText)
        End Function
        Public Shared Function StoredProfileDescriptionName() As String
            Return NameOf(StoredProfileDescriptionName)
        End Function
        Public Shared Function StoredProfileDescriptionText() As String
            Return NameOf(StoredProfileDescriptionText)
        End Function
        Public Shared Function StoredProfilePanelName() As String
            Return NameOf(StoredProfilePanelName)
        End Function
        Public Shared Function URLComboBoxName() As String
            Return NameOf(URLComboBoxName)
        End Function
        Public Shared Function URLLabelName() As String
            Return NameOf(URLLabelName)
        End Function
        Public Shared Function URLLabelText() As String
            Return NameOf(URLLabelText)
        End Function
        Public Shared Function URLPanelName() As String
            Return NameOf(URLPanelName)
        End Function
        Public Shared Function URLTextBoxName() As String
            Return NameOf(URLTextBoxName)
        End Function
        Public Shared Function UrlIsEmptyMessage() As String
            Return NameOf(UrlIsEmptyMessage)
        End Function
        Public Shared Function UseStoredProfileOptionName() As String
            Return NameOf(UseStoredProfileOptionName)
        End Function
        Public Shared Function UseStoredProfileOptionText() As String
            Return NameOf(UseStoredProfileOptionText)
        End Function
        Public Shared Function UserNameIsEmptyMessage() As String
            Return NameOf(UserNameIsEmptyMessage)
        End Function
        Public Shared Function UserNameIsInvalidMessage() As String
            Return NameOf(UserNameIsInvalidMessage)
        End Function
        Public Shared Function ValidateUrlLogSource() As String
            Return NameOf(ValidateUrlLogSource)
        End Function
        Public Shared Function ValuePanelName() As String
            Return NameOf(ValuePanelName)
        End Function
        Public Shared Function ViewDescriptionKey() As String
            Return NameOf(ViewDescriptionKey)
        End Function
        Public Shared Function ViewName() As String
            Return NameOf(ViewName)
        End Function
        Public Shared Function ViewTitle() As String
            Return NameOf(ViewTitle)
        End Function
        Public Shared Function WebValidationLogMessage() As String
            Return NameOf(WebValidationLogMessage)
        End Function
    End Class

    ''' <summary>The page's site connector: CredentialResolver with the page's credential, provider and owner.</summary>
    Public Class SharePointServer
        Inherits CredentialResolver

        ''' <summary>The profile store entry the connection is made under (the page passes the store's default account).</summary>
        Public ReadOnly Property ProfileName As String

        Public Sub New(ByVal credential As ICredentials, ByVal profileName As String, ByVal provider As StsProvider, ByVal owner As Form)
            MyBase.New(credential, ActivityReports.AppContext.GetTimeout(), SPAuthenticationMode.Default, provider, owner)
            Me.ProfileName = profileName
        End Sub

        Public Function GetWeb(ByVal url As String, ByVal requestParity As String) As SharePointWeb
            Return CreateSharePointWeb(url, requestParity, Nothing)
        End Function

    End Class

    Friend NotInheritable Class ApplicationSettings
        Private Sub New()
        End Sub
        ''' <summary>The profile store's default account (the signed-in Windows account).</summary>
        Public Shared Function DomainUserNameProfileStore() As String
            Return AppEnvironment.CredentialHelper.GetDefaultProfileName()
        End Function
    End Class

    ''' <summary>The favorites file store under the page's names (SettingsStorage.SettingsFileStore).</summary>
    Friend NotInheritable Class SettingsFile(Of T As Class)
        Private Sub New()
        End Sub
        Public Shared Function LoadFromXml(ByVal filePath As String) As T
            Return SettingsStorage.SettingsFileStore(Of T).LoadFromXml(filePath)
        End Function
        Public Shared Sub SaveAsXml(ByVal settings As T, ByVal filePath As String)
            SettingsStorage.SettingsFileStore(Of T).SaveToXml(settings, filePath)
        End Sub
    End Class

End Namespace

Namespace SharePointSearch

    ''' <summary>The favorites' address check (SiteAccess.FavoriteValidator).</summary>
    Public NotInheritable Class Auth
        Private Sub New()
        End Sub
        Public Shared Function TargetWebURLValidation(ByVal url As String) As Boolean
            Return SiteAccess.FavoriteValidator.IsValidURL(url)
        End Function
    End Class

    ''' <summary>The online sign-in session: a new one forgets the cached sign-ins (SiteAccess.SessionState).</summary>
    Public NotInheritable Class OnlineSession
        Private Sub New()
        End Sub
        Public Shared Sub Initialize()
            SiteAccess.SessionState.Clear()
        End Sub
    End Class

End Namespace
