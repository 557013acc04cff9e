' What the other-version site page (App/Scheduling/CredentialsView: the SharePoint URL, its authentication and the account,
' checked by connecting) calls and no file holds; the Wizard/Navigators wizards name the same page URLSelectionPage:
' - the page's task, web and connection (mTaskSettings, mWeb, objTaskManagement); the connection (IRequestManager,
'   ListingNamespace.IRequestManager) is 032's HttpRequestManager with the request parity 010's runner uses
'   (CompanyInfo.EditionType), its web 032's SPWeb (project alias ImportResult; GetWebSharePointObjectModel = Connect);
' - TaskSettings2.RequestSettings = the task's site (App2.SiteAccount over 010's SiteDetails: URL, Authentication,
'   Provider, UseCurrentlyLoggedOnUser, DomainUserName, SaveCredentials);
' - the navigator it takes the task from and hands the web to (TaskWizardNavigator, project alias of
'   App2.TaskWizardNavigator: the holder of the task's settings; MappingWizard.ILocalizable.Web);
' - AccountValidator's profile members over 016's profile store; HelpDialog (ActivityDialogs) = the web SSO dialog
'   (Prepare starts its companion program, as WebSsoDashboardDialog.LaunchAssistant); IWebAppStatusService = the site activity contract the
'   dashboard talks to (project alias); WebApplicationFinder: the web applications of the SharePoint farm on this machine
'   (none: no farm here); the log names LogSources/LogEvents/ProfileLog and the page's resource texts (placeholders:
'   their own names).
Namespace App.Scheduling

    Partial Class CredentialsView
        Private mTaskSettings As App2.TaskSettings2
        Private mWeb As ImportResult
        Private objTaskManagement As IRequestManager
    End Class

    Public NotInheritable Class CompanyInfo
        Private Sub New()
        End Sub

        ''' <summary>The request parity a site connection is opened with.</summary>
        Public Shared ReadOnly Property EditionType As String
            Get
                Return Pelvera.Dockit.Importing.ProcessManagement.TaskRunner.RequestParity
            End Get
        End Property
    End Class

    Public NotInheritable Class WebApplicationFinder
        Private Sub New()
        End Sub

        ''' <summary>The web applications of the SharePoint farm installed on this machine: there is none here.</summary>
        Public Shared Function GetWebApplications(ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As List(Of String)
            Return New List(Of String)()
        End Function
    End Class

    Friend NotInheritable Class LogSources
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property CredentialsView As String
            Get
                Return NameOf(CredentialsView)
            End Get
        End Property

        Public Shared ReadOnly Property WebAppFcn As String
            Get
                Return NameOf(WebAppFcn)
            End Get
        End Property
    End Class

    Friend NotInheritable Class LogEvents
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property LoadView As String
            Get
                Return NameOf(LoadView)
            End Get
        End Property

        Public Shared ReadOnly Property ValidateView As String
            Get
                Return NameOf(ValidateView)
            End Get
        End Property

        Public Shared ReadOnly Property SaveView As String
            Get
                Return NameOf(SaveView)
            End Get
        End Property

        Public Shared ReadOnly Property CheckWebApplication As String
            Get
                Return NameOf(CheckWebApplication)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultUserNotInCredentialManager As String
            Get
                Return NameOf(DefaultUserNotInCredentialManager)
            End Get
        End Property
    End Class

    Friend NotInheritable Class ProfileLog
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Source As String
            Get
                Return NameOf(Source)
            End Get
        End Property

        Public Shared ReadOnly Property PreSelect As String
            Get
                Return NameOf(PreSelect)
            End Get
        End Property
    End Class

End Namespace

Namespace ActivityDialogs

    ''' <summary>The web SSO dialog (the schedule page's link; the site pages prepare its session before a web SSO site is
    ''' connected).</summary>
    Friend Class HelpDialog
        Inherits Pelvera.Dockit.UIManagement.Dialogs.WebSsoDashboardDialog

        Public Sub New(ByVal siteUrl As String)
            MyBase.New(siteUrl)
        End Sub

        ''' <summary>Starts the companion program that keeps the site sign-in.</summary>
        Public Shared Sub Prepare()
            LaunchAssistant()
        End Sub

        ''' <summary>The same under the OneDrive credentials page's name (before a Live ID site is connected).</summary>
        Public Shared Sub ResetLiveSession()
            Prepare()
        End Sub
    End Class

End Namespace

Namespace ListingNamespace

    ''' <summary>The site connection of the credential views: 032's HttpRequestManager (same constructor).</summary>
    Public Class IRequestManager
        Inherits Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

        Public Sub New(ByVal credentials As System.Net.ICredentials, ByVal requestParity As String, ByVal authenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode, ByVal provider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider, ByVal parentWindow As System.Windows.Forms.Form)
            MyBase.New(credentials, requestParity, authenticationMode, provider, parentWindow)
        End Sub

        ''' <summary>Connects to the web at the URL (Connect); the file part of the URL, if any, comes back in fileUrl.</summary>
        Public Function GetWebSharePointObjectModel(ByVal url As String, ByRef fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Pelvera.SharePoint.Remoting.SPWeb
            Return Connect(url, fileUrl, updater)
        End Function

        ''' <summary>The same connection under the OneDrive credentials page's name.</summary>
        Public Function Authenticate(ByVal url As String, ByVal fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Pelvera.SharePoint.Remoting.SPWeb
            Return Connect(url, fileUrl, updater)
        End Function

        ''' <summary>Whether the page asked to connect without the proxy (032's requests always take the system proxy).</summary>
        Public ReadOnly Property IsProxyIgnored As Boolean

        Public Sub IgnoreProxy(ByVal ignore As Boolean)
            _IsProxyIgnored = ignore
        End Sub
    End Class

End Namespace

Namespace MappingWizard

    ''' <summary>The navigator the site page hands the connected web to.</summary>
    Public Interface ILocalizable
        Property Web As Pelvera.SharePoint.Remoting.SPWeb
    End Interface

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        ''' <summary>Whether the web application of a web SSO site answered the status check.</summary>
        Public Property IsValidWebApplication As Boolean

        Public Function RequestSettings() As SiteAccount
            Return New SiteAccount(Me)
        End Function

    End Class

    Partial Public Class SiteAccount

        Public Function GetStsProvider() As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Return _site.Provider
        End Function

        Public Sub SetStsProvider(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider)
            _site.Provider = value
        End Sub

        Public Function GetAuthenticationMode() As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
            Return _site.Authentication
        End Function

        Public Sub SetAuthenticationMode(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)
            _site.Authentication = value
        End Sub

        Public Function GetSiteUrl() As String
            Return _site.URL
        End Function

        Public Sub SetSiteUrl(ByVal value As String)
            _site.URL = value
        End Sub

        Public Function UseDefaultCredential() As Boolean
            Return _site.UseCurrentlyLoggedOnUser
        End Function

        Public Sub SetUseDefaultCredential(ByVal value As Boolean)
            _site.UseCurrentlyLoggedOnUser = value
        End Sub

        Public Sub SetUseStoredCredential(ByVal value As Boolean)
            _site.SaveCredentials = value
        End Sub

        Public Sub SetValidWebApplication(ByVal value As Boolean)
            _task.IsValidWebApplication = value
        End Sub

    End Class

End Namespace

Namespace Contracts

    Partial Public NotInheritable Class AccountValidator

        Public Shared Function IsProfilePresent(ByVal profileName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function GetUserProfileList(ByVal sortAsListed As Boolean) As String()
            Return Pelvera.DMS.ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        Public Shared Function GetCredential(ByVal profileName As String) As System.Net.ICredentials
            Return Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

        Public Shared Function AddProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.AddProfile(profileName, password)
        End Function

        Public Shared Function UpdateProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.UpdateProfile(profileName, password)
        End Function

        ''' <summary>The signed-in Windows account (DOMAIN\user).</summary>
        Public Shared Function GetCurrentUserName() As String
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

        ''' <summary>Whether the signed-in account is stored as a profile.</summary>
        Public Shared Function IsDefaultDomainUserPresentInCredentialManager() As Boolean
            Return Pelvera.DMS.ProfileManagerBase.IsProfileExists(GetCurrentUserName())
        End Function

    End Class

End Namespace
