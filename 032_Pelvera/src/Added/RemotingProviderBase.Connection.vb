' What Pelvera\SharePoint\Remoting\RemotingProviderBase.vb reads and no file holds, written from its GetWebRequest:
' the proxy's connection values (connectionInfo) and Utilities.Settings.GetNetworkCredential.
Imports System.Net
Imports System.Security.Cryptography.X509Certificates

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class RemotingProviderBase

        ''' <summary>The credentials and certificates every request of this proxy is sent with.</summary>
        Protected Friend connectionInfo As New RemotingConnectionInfo()

    End Class

    ''' <summary>The connection values a RemotingProviderBase proxy applies to each request it builds.</summary>
    Public Class RemotingConnectionInfo
        Public Credentials As ICredentials
        ''' <summary>True when Credentials hold their password only as a SecureString.</summary>
        Public IsCredentialSecured As Boolean
        Public ClientCertificates As X509CertificateCollection
        ''' <summary>Set by a certificate callback that failed; the next request rethrows ExceptionFromCallback.</summary>
        Public ExceptionRaisedFromCallBack As Boolean
        Public ExceptionFromCallback As Exception
    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.Utilities

    Public NotInheritable Class Settings

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A network credential whose password is readable by the request: a secured password (SecureString) is
        ''' read out; other credentials are returned as they are.
        ''' </summary>
        Public Shared Function GetNetworkCredential(ByVal credentials As ICredentials) As ICredentials
            Dim secured As NetworkCredential = TryCast(credentials, NetworkCredential)
            If secured Is Nothing OrElse secured.SecurePassword Is Nothing Then
                Return credentials
            End If
            Dim plain As String = New NetworkCredential(String.Empty, secured.SecurePassword).Password
            Return New NetworkCredential(secured.UserName, plain, secured.Domain)
        End Function

    End Class

End Namespace
