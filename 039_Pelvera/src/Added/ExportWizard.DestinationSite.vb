' What the publish wizard's destination site page (ExportWizard DestinationSitePage) calls under other names than its
' source page, written from it: the same profile store, account settings, URL history, signed-in account, connection
' and companion services check (see ExportWizard.SourceSite.vb).
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace AppHost

    ''' <summary>The site addresses the user opened before (SiteHistory).</summary>
    Public NotInheritable Class UrlHistory

        Private Sub New()
        End Sub

        Public Shared Function GetSiteUrls() As List(Of String)
            Return SiteHistory.GetSiteUrls()
        End Function

    End Class

    Partial Public NotInheritable Class AccountSettingsStore

        Public Shared Function SplitUserName(ByVal accountName As String, ByRef userName As String, ByRef domain As String) As Boolean
            Return TryGetUserNameAndDomain(accountName, userName, domain)
        End Function

        Public Shared Function GetInstallFolder() As String
            Return GetProgramFolder()
        End Function

        Public Shared Function GetServiceName() As String
            Return GetXPlicaServiceName()
        End Function

    End Class

End Namespace

Namespace ExportWizard

    ''' <summary>The signed-in Windows account (SessionContext).</summary>
    Public NotInheritable Class SessionInfo

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Current() As SessionContext
            Get
                Return SessionContext.Current
            End Get
        End Property

    End Class

End Namespace

Namespace ServiceChecks

    Public NotInheritable Class XPlicaServiceChecker

        Private Sub New()
        End Sub

        ''' <summary>Whether the destination site has the companion services (the site's url as both url and site url).</summary>
        Public Shared Function HasXPlicaServices(ByVal url As String, ByVal credentials As ICredentials, ByVal requestManager As HttpRequestManager, ByVal version As SPVersion, ByRef hostName As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(url, url, requestManager, version, hostName)
        End Function

    End Class

End Namespace

''' <summary>The opened site's values and the connection, as the destination page calls them.</summary>
Partial Public Module SiteConnectionValues

    <Extension()>
    Public Function GetFamily(ByVal version As SPVersion) As SPVersionFamily
        Return version.Family
    End Function

    ''' <summary>Connects to the site (its SPWeb); the page's reporter shows the run, the request has no updater.</summary>
    <Extension()>
    Public Function OpenSite(ByVal request As CollectionModel.NodeFilter, ByVal url As String, ByRef errorMessage As String, ByVal reporter As WizardViews.ProgressReporter) As SPWeb
        Return request.Connect(url)
    End Function

End Module
