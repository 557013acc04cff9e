' What the other version's destination page (App/Filters/WebProfilePage: the destination site's URL, its sign-in and
' credential profile, checked by connecting; MainTaskPage's second page) calls and no file holds, joined to 010's task
' model as its built twin TaskSettingsPage reads the site:
' - ImportModel.UserDefinitionTaskSettings (the task, ContentSource) WebProperties = 010's SiteDetails (Site):
'   ConnectingURL/RelativeURL = URL, StsProvider = Provider, AuthenticationMode = Authentication,
'   UseDefaultNetworkCredential = UseCurrentlyLoggedOnUser, UserName = DomainUserName, ImportCredentialsRequired =
'   SaveCredentials (the twin saves the credentials exactly when it does not use the logged-on user);
'   ClaimsBasedAuthenticationCreated has no column in 010 (kept with the task object while it is open);
' - ImportModel.ImportTaskWizard = the navigator holding the task (ITaskSettingsOwner inherits it); the page's Wizard =
'   the navigator that added it (INavigatorPage);
' - SiteServices.SiteDataResult = the connected destination web (the web SelectItemsDialog, ImportForm's twin, keeps as
'   Pelvera.Dockit.Web), RelativeURL = its URL; SharePointConnection2.GetTargetWebURLDescription = Connect (a site that
'   can't be reached: SiteServices.VerificationException); ActivityExport.IImportView = the holder of that web (the
'   navigator MainTaskPage, ImportForm);
' - ProfileHelper ProfileExist/SetPassword/CreateProfile/GetCredential/Profiles (016's profile store),
'   CredentialLookup.ParseUserName/PipeName, ClientIdentity.GetNegotiateAuthenticationProxy (placeholder), the page's
'   error marks SetHalo/ClearHalo and UserNameChanged, My.Resources.Resource strings (placeholders, their own names).
' (The site model, the navigator's and the web's contracts: Added/App.Filters.WebProfilePage.Site.vb.)
Namespace App.Filters

    Partial Class WebProfilePage
        Implements AppEnvironmentHost.INavigatorPage

        Public Property Wizard As AppEnvironmentHost.IWizardPageNavigator Implements AppEnvironmentHost.INavigatorPage.TaskItem

        ''' <summary>Marks the control with the page's error icon, the message as its tip.</summary>
        Private Sub SetHalo(ByVal target As Control, ByVal message As String)
            FormViewError.SetIconAlignment(target, ErrorIconAlignment.MiddleRight)
            FormViewError.SetError(target, message)
        End Sub

        Private Sub ClearHalo(ByVal target As Control)
            FormViewError.SetError(target, "")
        End Sub

        ''' <summary>The account changed: the name and domain read from it are read again at the next check.</summary>
        Private Sub UserNameChanged()
            m_userName = String.Empty
            m_domainName = String.Empty
        End Sub
    End Class

End Namespace
