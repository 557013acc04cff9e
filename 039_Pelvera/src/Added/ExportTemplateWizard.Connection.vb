' What the export template wizard's site pages (ExportTemplateWizard\SourceSitePage, DestinationSitePage) call and no
' file holds, written from those pages:
' - ActivityLogReports.CopyNavigator: the navigator as the pages hand it the connected webs and the companion services
'   flags (the wizard that implements it is in no file);
' - IActiveCheckService: the SSO companion's site activity service (ActivityLogExport.ISiteActivityService, over the
'   named pipe of ServiceEndpoints.ActiveCheckServiceUrl – the address DestinationSitePage spells out);
' - RequestContextFactory: the request parity the connection is opened with (RequestParityProvider);
' - ServiceChecks.XPlicaServicesChecker / ServiceDiscovery.XPlicaServiceLocator: whether the site has the companion
'   services, as part 018's SPFeatureVerifier checks it;
' - Contracts.CredentialStore / CredentialHelper: the stored profiles
'   (part 016's ProfileManagerBase), the user/domain split, the service instance (pipe) name and the program folder;
' - Logging.LogService.GetInstance: the active error log writer (LogService.Instance).
Imports System.Net
Imports System.ServiceModel
Imports Pelvera.DMS
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityLogReports

    Public Interface CopyNavigator
        Property SourceWeb() As SPWeb
        Property DestinationWeb() As SPWeb
        Property HasXPlicaServices() As Boolean
        Property HasSourceXPlicaServices() As Boolean
    End Interface

    <ServiceContract()>
    Public Interface IActiveCheckService
        Inherits ActivityLogExport.ISiteActivityService
    End Interface

    Public NotInheritable Class RequestContextFactory

        Private Sub New()
        End Sub

        Public Shared Function GetContext() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

        Public Shared Function GetPortNumber() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

    End Class

End Namespace

Namespace ServiceChecks

    Public NotInheritable Class XPlicaServicesChecker

        Private Sub New()
        End Sub

        Public Shared Function CheckStatus(ByVal url As String, ByVal requestManager As HttpRequestManager, ByVal version As SPVersion, ByRef hostName As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(url, url, requestManager, version, hostName)
        End Function

    End Class

End Namespace

Namespace ServiceDiscovery

    Public NotInheritable Class XPlicaServiceLocator

        Private Sub New()
        End Sub

        Public Shared Function IsInstalled(ByVal url As String, ByVal requestManager As HttpRequestManager, ByVal version As SPVersion, ByRef hostName As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(url, url, requestManager, version, hostName)
        End Function

    End Class

End Namespace

Namespace ExportTemplateWizard

    Friend NotInheritable Class ServiceEndpoints
        Public Const ActiveCheckServiceUrl As String = "net.pipe://localhost/XPlicaWindowsServices/{0}.svc"
    End Class

End Namespace

Namespace Contracts

    Public NotInheritable Class CredentialStore

        Private Sub New()
        End Sub

        Public Shared Function Exists(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function Add(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        Public Shared Function Update(ByVal profileName As String, ByVal password As String) As Boolean
            Return AppHost.CredentialStore.UpdateCredentialInternal(profileName, password)
        End Function

        Public Shared Function GetCredentials(ByVal profileName As String) As ICredentials
            Return ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

        Public Shared Function GetNames(ByVal sortAsListed As Boolean) As String()
            Return ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        Public Shared Function Contains(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function GetCredential(ByVal profileName As String) As ICredentials
            Return ProfileManagerBase.GetNetworkCredential(profileName)
        End Function

        Public Shared Function GetUserNames(ByVal sortAsListed As Boolean) As String()
            Return ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

    End Class

    Public NotInheritable Class CredentialHelper

        Private Sub New()
        End Sub

        Public Shared Function SplitUserName(ByVal fullName As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return ProfileManagerBase.SplitUserAndDomain(fullName, userName, domainName)
        End Function

        ''' <summary>The instance name of the site activity service's pipe.</summary>
        Public Shared Function GetServiceInstanceName() As String
            Return AppHost.AccountSettingsStore.GetXPlicaServiceName()
        End Function

        Public Shared Function GetPipeName() As String
            Return AppHost.AccountSettingsStore.GetXPlicaServiceName()
        End Function

        Public Shared Function GetInstallPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function GetHelpPrefix() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace Logging

    Partial Public NotInheritable Class LogService

        Public Shared Function GetInstance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Instance
        End Function

    End Class

End Namespace
