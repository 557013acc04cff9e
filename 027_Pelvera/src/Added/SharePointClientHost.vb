' Written from its callers (SharePointConnection SsoDashboardForm, SharePointLoginForm; ActivityExport LibraryBrowserForm,
' MetadataMappingForm): the other version's site connection, missing from the first commit. It is 032's
' HttpRequestManager under the name and the (hashed) member names these forms call.
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace SharePointClientHost

    ''' <summary>A connection to a SharePoint site: 032's HttpRequestManager.</summary>
    Public Class SharePointConnection2
        Inherits HttpRequestManager

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal parentWindow As Form)
            MyBase.New(credentials, requestParity, authenticationMode, provider, parentWindow)
        End Sub

        ''' <summary>Connect: the site's web (Nothing when the site can't be reached), the file URL back by reference.</summary>
        Public Function ConnectToWeb(ByVal url As String, Optional ByRef fileUrl As String = "", Optional ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater = Nothing) As SPWeb
            Return Connect(url, fileUrl, updater)
        End Function

        ''' <summary>Ends the federated (browser) sign-in session, so that the next connection signs in afresh
        ''' (HttpRequestManager.EndNonPersistentFederatedSession). Called before a connection and when the dashboard closes.</summary>
        Public Shared Sub FryoM()
            EndNonPersistentFederatedSession()
        End Sub
    End Class
End Namespace

Namespace ActivityExport

    ''' <summary>The client's identity strings (the connection's request parity); a missing string-table member
    ''' returns its own name as placeholder.</summary>
    Partial Public NotInheritable Class ClientIdentity
        Private Sub New()
        End Sub

        Public Shared Function bmv() As String
            Return NameOf(bmv)
        End Function
    End Class
End Namespace

Namespace NameRules

    Partial Public NotInheritable Class PathRules

        ''' <summary>The name the site-activity pipe address and the dashboard's connection file are formed with
        ''' (hidden: a placeholder, its own name).</summary>
        Public Shared Function sgjZ0Z() As String
            Return NameOf(sgjZ0Z)
        End Function

        ''' <summary>The program's data folder (016's Pelvera.DMS.TaskManager.CommonAppDataPath).</summary>
        Public Shared Function GetSettingsFolder() As String
            Return Pelvera.DMS.TaskManager.CommonAppDataPath
        End Function
    End Class
End Namespace

Namespace SharePointConnection

    Partial Public Class SsoDashboardForm
        ''' <summary>The web of the last connection (Nothing when it failed), released by UpdateGetConnectivityStatus.</summary>
        Private isLoginPageErrorWSSSite As SPWeb
    End Class
End Namespace
