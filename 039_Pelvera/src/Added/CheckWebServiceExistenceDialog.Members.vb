' What the XPlica web-service check (Pelvera.XPlica.UIManagement.Dialogs.CheckWebServiceExistenceDialog) calls and no
' file holds, written from its calls:
'  - the progress reporter's worker event under the name the dialog handles (PrepareToCheckStatus) and its run
'    (UpdateProgressBar = Run);
'  - the site's web application (NodeFilter.ValidateWebApplication: the connected site, as 022's metadata options dialog
'    opens it, with its host name and address) and the services check on it, which is 018's
'    SPFeatureVerifier.VerifyXPlicaServicesExistence (the XPlica services that the site's server answers for) under the
'    name ServiceDiscovery.ProfileCommonManager.CheckXPlicaServices; its host name is where the migrator agent listens.
Imports Pelvera.SharePoint.Remoting

Namespace WizardViews

    Partial Public Class ProgressReporter
        Public Event PrepareToCheckStatus(ByVal sender As Object, ByVal e As StatusEventArgs)

        Public Sub UpdateProgressBar(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Private Sub OnPrepareToCheckStatus(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent PrepareToCheckStatus(sender, New StatusEventArgs(e.Key, e.Argument))
        End Sub
    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.SharePointManagement

    ''' <summary>
    ''' The web application of a site: the connected site, with the web application's address (HostName: scheme, host
    ''' and port, where the services check looks) and its server's IP address.
    ''' </summary>
    Public Class WebInformation

        Public Sub New(ByVal web As SPWeb)
            Me.Web = web
            Dim address As New Uri(web.Url)
            HostName = address.GetLeftPart(UriPartial.Authority)
            Dim addresses As System.Net.IPAddress() = System.Net.Dns.GetHostAddresses(address.Host)
            IP = If(addresses.Length > 0, addresses(0).ToString(), String.Empty)
        End Sub

        Public ReadOnly Property Web() As SPWeb
        Public ReadOnly Property HostName() As String
        Public ReadOnly Property IP() As String
        ''' <summary>Whether the application runs on more than one server (a farm of one server here).</summary>
        Public ReadOnly Property IsCluster() As Boolean
    End Class

End Namespace

Namespace CollectionModel

    Partial Public Class NodeFilter

        ''' <summary>Connects to the site and gives its web application; Nothing when it can't be reached.</summary>
        Public Function ValidateWebApplication(ByVal url As String, ByVal fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Pelvera.SharePoint.Remoting.SharePointManagement.WebInformation
            Dim web As SPWeb = Connect(url, fileUrl, updater)
            Return If(web Is Nothing, Nothing, New Pelvera.SharePoint.Remoting.SharePointManagement.WebInformation(web))
        End Function

    End Class

End Namespace

Namespace ServiceDiscovery

    ''' <summary>The XPlica services check of a web application (the dialog's services row).</summary>
    Public NotInheritable Class ProfileCommonManager

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when the XPlica services answer at the web application (018's SPFeatureVerifier, with the version the
        ''' request manager connected to); agentHost is then the server whose migrator agent the dialog probes next.
        ''' </summary>
        Public Shared Function CheckXPlicaServices(ByVal webApplicationUrl As String, ByVal ip As String, ByVal requestManager As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager, ByVal isCluster As Boolean, ByRef agentHost As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(webApplicationUrl, webApplicationUrl, requestManager, requestManager.ServerVersion, agentHost)
        End Function

    End Class

End Namespace

Namespace AppHost

    Public NotInheritable Class ProfileCommonManager

        Private Sub New()
        End Sub

        ''' <summary>The site addresses the user opened before, which complete a typed host name (the URL history).</summary>
        Public Shared Function GetProfiles() As List(Of String)
            Return SiteHistory.GetSiteUrls()
        End Function

    End Class

End Namespace

Namespace MessageResourcesNamespace

    Partial Friend NotInheritable Class MessageResources

        ''' <summary>The message boxes' caption (a string-table text no file holds: a placeholder, its own name).</summary>
        Public Shared ReadOnly Property Caption() As String
            Get
                Return NameOf(Caption)
            End Get
        End Property

    End Class

End Namespace
