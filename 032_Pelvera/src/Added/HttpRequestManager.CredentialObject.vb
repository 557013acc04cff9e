' The list updater's navigators (022's Wizards/Navigators) read a connection's credential as CredentialObject:
' the same meaning as HttpRequestManager.Credentials; DocKitTaskNavigation/UpdateTaskNavigator reads it as GetCredential.
Imports System.Net

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class HttpRequestManager
        Public ReadOnly Property CredentialObject() As ICredentials
            Get
                Return Credentials
            End Get
        End Property

        Public ReadOnly Property GetCredential() As ICredentials
            Get
                Return Credentials
            End Get
        End Property

        ' SiteWizard/ItemUpdateView (another version) sets the client object model switch and connects the web so.
        Public Sub SetUseCsomApi(ByVal useCsom As Boolean)
            UseCsomApi = useCsom
        End Sub

        Public Function ConnectSharePointSite(ByVal url As String, ByRef fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SPWeb
            Return Connect(url, fileUrl, updater)
        End Function
    End Class
End Namespace
