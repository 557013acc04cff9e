' The request manager's credentials under the names that part 039's task wizard navigators read.
Imports System.Net

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class HttpRequestManager

        Public ReadOnly Property Credential() As ICredentials
            Get
                Return Credentials
            End Get
        End Property

        Public ReadOnly Property ICredentials() As ICredentials
            Get
                Return Credentials
            End Get
        End Property

    End Class
End Namespace
