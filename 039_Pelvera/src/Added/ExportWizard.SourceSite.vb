' What the publish wizard's site pages (ExportWizard SourceSitePage, DestinationSitePage) call and no file holds, written
' from those pages: the address history the site box completes from (032's URL history reader, UrlValidator), the
' signed-in Windows account the user box starts with, the profile store and account settings under these pages' names
' (016's ProfileManagerBase through AppHost.CredentialStore/AccountSettingsStore), the connection (NodeFilter.GetSite =
' 032's HttpRequestManager.Connect) and the opened site's values read from 032's SPWeb, and the companion services
' check (018's SPFeatureVerifier, as the template wizard's ServiceChecks).
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace AppHost

    ''' <summary>
    ''' The site addresses the user opened before (the URL history). The reader of that history is the WinINet cache
    ''' walk (035's IEHistory.GetHistory; 032's UrlValidator.vb holds its repeat, UrlCacheHelper, out of the build), a
    ''' Windows DLL that doesn't load here: the history holds no address, so the site box offers no completion.
    ''' </summary>
    Public NotInheritable Class SiteHistory

        Private Sub New()
        End Sub

        Public Shared Function GetSiteUrls() As List(Of String)
            Return New List(Of String)()
        End Function

    End Class

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>Splits a typed account (domain\user or user@domain) into its user and domain.</summary>
        Public Shared Function GetCredentials(ByVal accountName As String, ByRef userName As String, ByRef domain As String) As Boolean
            Return TryGetUserNameAndDomain(accountName, userName, domain)
        End Function

        ''' <summary>The folder the help topics are opened from.</summary>
        Public Shared Function GetHelpBaseUrl() As String
            Return GetProgramFolder()
        End Function

        ''' <summary>The name of the companion service's pipe host.</summary>
        Public Shared Function GetServiceHostName() As String
            Return GetXPlicaServiceName()
        End Function

    End Class

End Namespace

Namespace ExportWizard

    ''' <summary>The signed-in Windows account (domain\user) the site pages show first.</summary>
    Public NotInheritable Class SessionContext

        Private Shared ReadOnly currentSession As New SessionContext()

        Public Shared ReadOnly Property Current() As SessionContext
            Get
                Return currentSession
            End Get
        End Property

        Public ReadOnly Property User() As SessionUser
            Get
                Return New SessionUser(Environment.UserDomainName & "\" & Environment.UserName)
            End Get
        End Property

    End Class

    Public NotInheritable Class SessionUser

        Private ReadOnly accountName As String

        Public Sub New(ByVal name As String)
            accountName = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return accountName
            End Get
        End Property

    End Class

End Namespace

Namespace CollectionModel

    Partial Public Class NodeFilter

        ''' <summary>Connects to the site (its SPWeb); the page's reporter shows the run, the request has no updater.</summary>
        Public Function GetSite(ByVal url As String, ByVal fileUrl As String, ByVal reporter As WizardViews.ProgressReporter) As SPWeb
            Return Connect(url, fileUrl)
        End Function

    End Class

End Namespace

Namespace ServiceProbing

    Public NotInheritable Class SiteServiceProbe

        Private Sub New()
        End Sub

        ''' <summary>Whether the source site has the companion services (the site's url as both url and site url).</summary>
        Public Shared Function SourceWebHasXPlica(ByVal url As String, ByVal name As String, ByVal requestManager As HttpRequestManager, ByVal version As SPVersion, ByRef hostName As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(url, url, requestManager, version, hostName)
        End Function

    End Class

End Namespace

''' <summary>The opened site's values under the site pages' names (in the global namespace: every page sees them).</summary>
Partial Public Module SiteConnectionValues

    <Extension()>
    Public Function Configuration(ByVal web As SPWeb) As SPVersion
        Return web.Version
    End Function

    <Extension()>
    Public Function GetVersion(ByVal web As SPWeb) As SPVersion
        Return web.Version
    End Function

    <Extension()>
    Public Function GetUrl(ByVal web As SPWeb) As String
        Return web.Url
    End Function

    <Extension()>
    Public Function GetCredentials(ByVal web As SPWeb) As ICredentials
        Return web.RequestManager.GetCredentials()
    End Function

    ''' <summary>The site's name: its title.</summary>
    <Extension()>
    Public Function Name(ByVal web As SPWeb) As String
        Return web.Title
    End Function

    <Extension()>
    Public Function GetVersionFamily(ByVal version As SPVersion) As SPVersionFamily
        Return version.Family
    End Function

End Module
