' What the other-version OneDrive site page (App/Scheduling/CredentialsWizardView: a user's OneDrive site, or the admin
' center with all or selected users' sites; the Wizard/Navigators wizards name the same page OneDriveURLSelectionPage)
' calls and no file holds:
' - TaskSettings2.GetSourceSettings = the task's site (App2.SiteAccount over 010's SiteDetails): the admin center URL =
'   AdminCenterURL, its selected users' sites (GetAcuUrlList) = the site's OneDrive users (SiteDetails.Users), the
'   current user = UseCurrentlyLoggedOnUser, the stored profile = SaveCredentials, the site health check's answer =
'   IsValidWebApplication; the connected web's GetUrl = SPWeb.Url;
' - its connection's proxy argument (MappingWizard.ProxyProvider.GetProxy) = the request parity 032's
'   HttpRequestManager takes there (CompanyInfo.EditionType); Contracts.SiteHistory.LoadSites = the URL completion list
'   its sibling CredentialsView loads (WebApplicationFinder); MappingWizard.ISiteHealthService = the site activity
'   contract (IsActive); App2.TaskWizardNavigator = the holder of the task's settings;
' - AccountValidator's default profile (the signed-in Windows account, stored or not).
Imports System.Runtime.CompilerServices

Namespace App.Scheduling

    Friend Module SiteWebExtensions
        <Extension()>
        Public Function GetUrl(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As String
            Return web.Url
        End Function
    End Module

End Namespace

Namespace MappingWizard

    Public NotInheritable Class ProxyProvider
        Private Sub New()
        End Sub

        Public Shared Function GetProxy() As String
            Return App.Scheduling.CompanyInfo.EditionType
        End Function
    End Class

    <System.ServiceModel.ServiceContract()>
    Public Interface ISiteHealthService
        Inherits ActivityExport.ISiteActivityService
    End Interface

End Namespace

Namespace App2

    Public Interface TaskWizardNavigator
        Inherits ITaskSettingsHost
    End Interface

    Partial Public Class TaskSettings2

        Public Function GetSourceSettings() As SiteAccount
            Return New SiteAccount(Me)
        End Function

    End Class

    Partial Public Class SiteAccount

        Public Function GetAcuUrl() As String
            Return _site.AdminCenterURL
        End Function

        Public Sub SetAcuUrl(ByVal value As String)
            _site.AdminCenterURL = value
        End Sub

        Public Function GetAcuUrlList() As AcuUrlList
            Return New AcuUrlList(_site.Users)
        End Function

        Public Function IsCurrentUser() As Boolean
            Return _site.UseCurrentlyLoggedOnUser
        End Function

        Public Sub SetCurrentUser(ByVal value As Boolean)
            _site.UseCurrentlyLoggedOnUser = value
        End Sub

        Public Sub SetUseStoredProfile(ByVal value As Boolean)
            _site.SaveCredentials = value
        End Sub

        Public Sub SetHealthServiceActive(ByVal value As Boolean)
            _task.IsValidWebApplication = value
        End Sub

    End Class

    ''' <summary>The selected users' OneDrive sites of the task's admin center (010's OneDriveUsers).</summary>
    Public Class AcuUrlList
        Private ReadOnly _users As Pelvera.Dockit.Importing.Model.OneDriveUsers

        Public Sub New(ByVal users As Pelvera.Dockit.Importing.Model.OneDriveUsers)
            _users = users
        End Sub

        Public Function GetUrls() As List(Of String)
            Return _users
        End Function

        Public Sub ClearAcuUrls()
            _users.Clear()
        End Sub

        Public Sub Add(ByVal url As String)
            _users.Add(url)
        End Sub
    End Class

End Namespace

Namespace Contracts

    Public NotInheritable Class SiteHistory
        Private Sub New()
        End Sub

        Public Shared Function LoadSites(ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As List(Of String)
            Return App.Scheduling.WebApplicationFinder.GetWebApplications(updater)
        End Function
    End Class

    Partial Public NotInheritable Class AccountValidator

        ''' <summary>The default profile: the signed-in Windows account.</summary>
        Public Shared Function GetDefaultProfileName() As String
            Return GetCurrentUserName()
        End Function

        Public Shared Function IsDefaultProfileStored() As Boolean
            Return IsDefaultDomainUserPresentInCredentialManager()
        End Function

    End Class

End Namespace
