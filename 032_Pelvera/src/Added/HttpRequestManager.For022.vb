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
    End Class
End Namespace
