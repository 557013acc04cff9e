' The source site page's (MetadataExportPages.SourceSitePage) texts, which the first commit reads and does not hold:
' placeholders that return their own names.
Namespace MetadataExportPages

Friend NotInheritable Class ResourceStrings

    Private Sub New()
    End Sub

    Friend Shared Function AddToFavoritesName() As String
        Return NameOf(AddToFavoritesName)
    End Function
    Friend Shared Function AddToFavoritesText() As String
        Return NameOf(AddToFavoritesText)
    End Function
    Friend Shared Function ButtonImageKey() As String
        Return NameOf(ButtonImageKey)
    End Function
    Friend Shared Function ButtonImageListStream() As String
        Return NameOf(ButtonImageListStream)
    End Function
    Friend Shared Function CredentialsLabelName() As String
        Return NameOf(CredentialsLabelName)
    End Function
    Friend Shared Function CredentialsLabelText() As String
        Return NameOf(CredentialsLabelText)
    End Function
    Friend Shared Function DomainSeparator() As String
        Return NameOf(DomainSeparator)
    End Function
    Friend Shared Function ExampleLabelName() As String
        Return NameOf(ExampleLabelName)
    End Function
    Friend Shared Function ExampleLabelText() As String
        Return NameOf(ExampleLabelText)
    End Function
    Friend Shared Function FavoriteSettingsLogMessage() As String
        Return NameOf(FavoriteSettingsLogMessage)
    End Function
    Friend Shared Function FavoritesFileLogMessage() As String
        Return NameOf(FavoritesFileLogMessage)
    End Function
    Friend Shared Function FavoritesFileName() As String
        Return NameOf(FavoritesFileName)
    End Function
    Friend Shared Function FavoritesLimitReachedMessage() As String
        Return NameOf(FavoritesLimitReachedMessage)
    End Function
    Friend Shared Function FavoritesSuggestionLogMessage() As String
        Return NameOf(FavoritesSuggestionLogMessage)
    End Function
    Friend Shared Function FetchingSiteWebMessage() As String
        Return NameOf(FetchingSiteWebMessage)
    End Function
    Friend Shared Function HelpApplication() As String
        Return NameOf(HelpApplication)
    End Function
    Friend Shared Function HelpFileName() As String
        Return NameOf(HelpFileName)
    End Function
    Friend Shared Function InvariantPassword() As String
        Return NameOf(InvariantPassword)
    End Function
    Friend Shared Function InvariantPasswordTag() As String
        Return NameOf(InvariantPasswordTag)
    End Function
    Friend Shared Function IsOnlineName() As String
        Return NameOf(IsOnlineName)
    End Function
    Friend Shared Function IsOnlineText() As String
        Return NameOf(IsOnlineText)
    End Function
    Friend Shared Function LabelFontName() As String
        Return NameOf(LabelFontName)
    End Function
    Friend Shared Function LoadLogMessage() As String
        Return NameOf(LoadLogMessage)
    End Function
    Friend Shared Function MessageCaption() As String
        Return NameOf(MessageCaption)
    End Function
    Friend Shared Function MicrosoftOnlineStatusLogMessage() As String
        Return NameOf(MicrosoftOnlineStatusLogMessage)
    End Function
    Friend Shared Function MicrosoftOnlineStatusText() As String
        Return NameOf(MicrosoftOnlineStatusText)
    End Function
    Friend Shared Function PasswordLabelName() As String
        Return NameOf(PasswordLabelName)
    End Function
    Friend Shared Function PasswordLabelText() As String
        Return NameOf(PasswordLabelText)
    End Function
    Friend Shared Function PasswordTextBoxName() As String
        Return NameOf(PasswordTextBoxName)
    End Function
    Friend Shared Function PathSeparator() As String
        Return NameOf(PathSeparator)
    End Function
    Friend Shared Function PipeAddressFormat() As String
        Return NameOf(PipeAddressFormat)
    End Function
    Friend Shared Function ProfileLabelName() As String
        Return NameOf(ProfileLabelName)
    End Function
    Friend Shared Function ProfileLabelText() As String
        Return NameOf(ProfileLabelText)
    End Function
    Friend Shared Function ProfileListName() As String
        Return NameOf(ProfileListName)
    End Function
    Friend Shared Function ProfileManagerButtonName() As String
        Return NameOf(ProfileManagerButtonName)
    End Function
    Friend Shared Function ProfileManagerButtonText() As String
        Return NameOf(ProfileManagerButtonText)
    End Function
    Friend Shared Function ProfileManagerButtonToolTip() As String
        Return NameOf(ProfileManagerButtonToolTip)
    End Function
    Friend Shared Function SaveAuthenticationLogMessage() As String
        Return NameOf(SaveAuthenticationLogMessage)
    End Function
    Friend Shared Function SaveFavoritesLogMessage() As String
        Return NameOf(SaveFavoritesLogMessage)
    End Function
    Friend Shared Function SaveFavoritesLogSource() As String
        Return NameOf(SaveFavoritesLogSource)
    End Function
    Friend Shared Function SelectProfileLogMessage() As String
        Return NameOf(SelectProfileLogMessage)
    End Function
    Friend Shared Function SetComboBoxVisibilityLogMessage() As String
        Return NameOf(SetComboBoxVisibilityLogMessage)
    End Function
    Friend Shared Function SingleSignOnDescriptionName() As String
        Return NameOf(SingleSignOnDescriptionName)
    End Function
    Friend Shared Function SingleSignOnDescriptionText() As String
        Return NameOf(SingleSignOnDescriptionText)
    End Function
    Friend Shared Function StoredProfileDescriptionName() As String
        Return NameOf(StoredProfileDescriptionName)
    End Function
    Friend Shared Function StoredProfileDescriptionText() As String
        Return NameOf(StoredProfileDescriptionText)
    End Function
    Friend Shared Function StoredProfilePanelName() As String
        Return NameOf(StoredProfilePanelName)
    End Function
    Friend Shared Function URLComboBoxName() As String
        Return NameOf(URLComboBoxName)
    End Function
    Friend Shared Function URLLabelName() As String
        Return NameOf(URLLabelName)
    End Function
    Friend Shared Function URLLabelText() As String
        Return NameOf(URLLabelText)
    End Function
    Friend Shared Function URLPanelName() As String
        Return NameOf(URLPanelName)
    End Function
    Friend Shared Function URLTextBoxName() As String
        Return NameOf(URLTextBoxName)
    End Function
    Friend Shared Function UrlIsEmptyMessage() As String
        Return NameOf(UrlIsEmptyMessage)
    End Function
    Friend Shared Function UseStoredProfileOptionName() As String
        Return NameOf(UseStoredProfileOptionName)
    End Function
    Friend Shared Function UseStoredProfileOptionText() As String
        Return NameOf(UseStoredProfileOptionText)
    End Function
    Friend Shared Function UserNameIsEmptyMessage() As String
        Return NameOf(UserNameIsEmptyMessage)
    End Function
    Friend Shared Function UserNameIsInvalidMessage() As String
        Return NameOf(UserNameIsInvalidMessage)
    End Function
    Friend Shared Function UserPrincipalSeparator() As String
        Return NameOf(UserPrincipalSeparator)
    End Function
    Friend Shared Function ValidateUrlLogSource() As String
        Return NameOf(ValidateUrlLogSource)
    End Function
    Friend Shared Function ValuePanelName() As String
        Return NameOf(ValuePanelName)
    End Function
    Friend Shared Function ViewDescriptionKey() As String
        Return NameOf(ViewDescriptionKey)
    End Function
    Friend Shared Function ViewName() As String
        Return NameOf(ViewName)
    End Function
    Friend Shared Function ViewTitle() As String
        Return NameOf(ViewTitle)
    End Function
    Friend Shared Function WebValidationLogMessage() As String
        Return NameOf(WebValidationLogMessage)
    End Function

End Class

End Namespace
