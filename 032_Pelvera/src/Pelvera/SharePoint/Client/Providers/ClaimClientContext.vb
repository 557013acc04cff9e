' Plain stand-in for the browser sign-in of federated (claims) sites. The program opens a browser
' window, lets the user sign in at the identity provider and keeps the cookies it issues; no
' identity provider can be reached here, so no sign-in takes place and no cookies are returned.
Imports System.Net

Namespace Pelvera.SharePoint.Client.Providers

    Public NotInheritable Class ClaimClientContext

        Private Sub New()
        End Sub

        ''' <summary>Cookie header text of the last sign-in; empty while none took place.</summary>
        Public Shared ReadOnly Property CookieString() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Shared Function GetAuthenticatedCookies(ByVal url As String) As CookieCollection
            Return Nothing
        End Function

        Public Shared Function GetAuthenticatedCookies(ByVal targetUrl As String, ByVal url As String, ByVal parentWindow As Form, ByVal persistent As Boolean) As CookieCollection
            Return Nothing
        End Function

    End Class

    Public NotInheritable Class CookieReader

        Private Sub New()
        End Sub

        ''' <summary>Ends the browser session of a sign-in; with none open there is nothing to end.</summary>
        Public Shared Function EndBrowserSession() As Boolean
            Return True
        End Function

    End Class

End Namespace
