' Sign-in to a SharePoint site through the client object model (missing from the first commit), written
' from SiteActivityService's calls: ClientOMProxy connects with the given credentials and hands back an
' ObjectModelProxy over the signed-in site.
Imports System.Net
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.Web.SsoAssistant

    Public Class ClientOMProxy

        Private ReadOnly _credentials As ICredentials

        ''' <param name="key">Sign-in key of the web single sign-on assistant.</param>
        Public Sub New(ByVal credentials As ICredentials, ByVal key As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal cookies As CookieContainer)
            _credentials = credentials
        End Sub

        ''' <summary>The signed-in site, or Nothing with the reason in message.</summary>
        Public Function GetSharePointObjectModelProxy(ByVal siteUrl As String, ByRef message As String, ByVal loginUrl As String) As ObjectModelProxy
            Dim context As New ClientContext(siteUrl)
            Try
                context.Credentials = _credentials
                context.Load(context.Web)
                context.ExecuteQuery()
                Return New ObjectModelProxy(context)
            Catch ex As Exception
                message = ex.Message
                context.Dispose()
                Return Nothing
            End Try
        End Function

        ''' <summary>True when the site still answers for the signed-in session.</summary>
        Public Function IsLoggedIn(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean
            Dim message As String = Nothing
            Using proxy As ObjectModelProxy = GetSharePointObjectModelProxy(siteUrl, message, loginUrl)
                Return proxy IsNot Nothing
            End Using
        End Function

    End Class

    Public Class ObjectModelProxy
        Implements IDisposable

        Private ReadOnly _context As ClientContext

        Public Sub New(ByVal context As ClientContext)
            _context = context
        End Sub

        Public Function GetContextUrl() As String
            Return _context.Url
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _context.Dispose()
        End Sub

    End Class

End Namespace
