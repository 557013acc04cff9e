' The list updater's navigators (022's Wizards/Navigators) read a connection's credential as CredentialObject:
' the same meaning as HttpRequestManager.Credentials.
Imports System.Net

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class HttpRequestManager
        Public ReadOnly Property CredentialObject() As ICredentials
            Get
                Return Credentials
            End Get
        End Property
    End Class
End Namespace
