' The connection that part 039's export template wizard site pages open: credentials, request parity, sign-in
' provider and the page's window for a sign-in prompt, with the default authentication mode (the provider still
' decides, as in the full constructor).
Imports System.Net
Imports System.Windows.Forms

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class HttpRequestManager
        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal provider As StsProvider, ByVal parentWindow As Form)
            Me.New(credentials, requestParity, SPAuthenticationMode.Default, provider, parentWindow)
        End Sub
    End Class
End Namespace
