' The site request manager under the name the migrator UI's site screens create it by (CollectionModel.NodeFilter),
' declared nowhere in the first commit: part 032's HttpRequestManager (the same constructor), with the members the site
' dashboard (MetadataViewer.SiteConnectorForm) calls – PrepareContextWrapper connects to the site (Connect), ClearCache
' ends the non-persistent federated session (the sign-in cookies kept for the site).
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace CollectionModel

    Partial Public Class NodeFilter
        Inherits HttpRequestManager

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal parentWindow As Form)
            MyBase.New(credentials, requestParity, authenticationMode, provider, parentWindow)
        End Sub

        Public Shared Sub ClearCache()
            EndNonPersistentFederatedSession()
        End Sub

        Public Function PrepareContextWrapper(ByVal url As String, ByVal fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SPWeb
            Return Connect(url, fileUrl, updater)
        End Function

    End Class

End Namespace

' The connected site's address under the name the site dashboard reads it by.
Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Public Module SiteSessionExtensions

        ''' <summary>The address of the connected site.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetSiteUrl(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As String
            Return web.Url
        End Function

    End Module

End Namespace

' The request name (the product's request parity) that the site screens hand the request manager.
Namespace ActivityLogExport

    Public NotInheritable Class RemotingRequestBuilder

        Private Sub New()
        End Sub

        Public Shared Function BuildRequestName() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

    End Class

End Namespace
