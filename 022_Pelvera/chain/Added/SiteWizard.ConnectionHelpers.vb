' Written (declared in no file): the connection helpers that the other version's site pages (SiteWizard/
' SiteConnectionView, ItemUpdateView) and CredentialDialogs/SharePointLoginForm call. RequestEncryptor.EncryptPayload is the
' request parity that the built dialogs hand a new connection (SharePointLibraryLists.RequestParityProvider); the
' services checks ask the site's helper service as the built metadata options dialog does (023 SPFeatureVerifier).
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace BdcRecordLookup

    Public NotInheritable Class RequestEncryptor

        Private Sub New()
        End Sub

        Public Shared Function EncryptPayload() As String
            Return Pelvera.Dockit.AllList.UIManagement.SharePointLibraryLists.RequestParityProvider.GetRequestParity()
        End Function

    End Class

End Namespace

Namespace Services2

    Public NotInheritable Class ServiceChecker

        Private Sub New()
        End Sub

        Public Shared Function CheckServices(ByVal url As String, ByVal connection As HttpRequestManager) As Boolean
            Return Pelvera.Dockit.AllList.Updating.ProcessManagement.SPFeatureVerifier.VerifyDockitServicesExistence(url, connection, connection.ServerVersion)
        End Function

    End Class

End Namespace

Public NotInheritable Class SPWSHelper

    Private Sub New()
    End Sub

    Public Shared Function CheckForDocKITServices(ByVal url As String, ByVal connection As HttpRequestManager) As Boolean
        Return Services2.ServiceChecker.CheckServices(url, connection)
    End Function

End Class
