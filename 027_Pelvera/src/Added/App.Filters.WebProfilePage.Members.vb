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
' - SiteServices.SiteDataResult = the connected destination web as ImportForm names it (its hashed SiteDataResult over
'   Pelvera.Dockit.Web, which ActivityExport.IImportView's Web holds), RelativeURL = its URL;
'   SharePointConnection2.GetTargetWebURLDescription = Connect (a site that can't be reached:
'   SiteServices.VerificationException);
' - ProfileHelper ProfileExist/SetPassword/CreateProfile/GetCredential/Profiles (016's profile store),
'   CredentialLookup.ParseUserName/PipeName, ClientIdentity.GetNegotiateAuthenticationProxy (placeholder), the page's
'   error marks SetHalo/ClearHalo and UserNameChanged, My.Resources.Resource strings (placeholders, their own names).
' (The site model, the navigator's and the web's contracts: Added/App.Filters.WebProfilePage.Site.vb.)
Namespace SiteServices

    ''' <summary>The destination web a connection check reached: the web ImportForm and the navigators hold
    ''' (ActivityExport.IImportView's Web), with the URL the task keeps.</summary>
    Public Class SiteDataResult
        Inherits Global.RemoteSiteModel.SiteDataResult

        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb)
            MyBase.New(web)
        End Sub

        Public ReadOnly Property RelativeURL As String
            Get
                Return Url
            End Get
        End Property
    End Class

    ''' <summary>The site could not be reached or signed in to.</summary>
    Public Class VerificationException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

Namespace SharePointClientHost

    Partial Public Class SharePointConnection2
        ''' <summary>Connects to the site's web; a site that can't be reached throws VerificationException.</summary>
        Public Function GetTargetWebURLDescription(ByVal url As String, ByVal fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SiteServices.SiteDataResult
            Dim web As Pelvera.SharePoint.Remoting.SPWeb = Connect(url, fileUrl, updater)
            If web Is Nothing Then Throw New SiteServices.VerificationException(url)
            Return New SiteServices.SiteDataResult(web)
        End Function
    End Class

End Namespace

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
