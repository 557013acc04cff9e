' Extends WebClient so that each HTTP request it creates shares one cookie container, letting
' cookies set by earlier responses go out with later requests, and waits without a time limit.
Imports System.Net
Imports System.IO

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Public Class CookedWebClient
        Inherits System.Net.WebClient

        ''' <summary>
        ''' Starts non-null; replacing it through Cookies affects only requests created afterwards.
        ''' </summary>
        Private _cookies As CookieContainer = New CookieContainer()

        Public Sub New()
            MyBase.New()
        End Sub

        Private _reqstream As Stream

        Public Property RequestManager As HttpRequestManager

        Public ReadOnly Property RequestStream() As Stream
            Get
                Return Me._reqstream
            End Get
        End Property

        Public Property Cookies() As CookieContainer
            Get
                Return Me._cookies
            End Get
            Set(ByVal value As CookieContainer)
                Me._cookies = value
            End Set
        End Property

        Protected Overrides Function GetWebRequest(ByVal address As System.Uri) As WebRequest
            Dim request As WebRequest = MyBase.GetWebRequest(address)
            ' The exact type comparison means a subclass of HttpWebRequest gets neither the
            ' cookies nor the timeout.
            If request.GetType() = GetType(HttpWebRequest) Then
                CType(request, HttpWebRequest).CookieContainer = Cookies
                ' -1 equals Timeout.Infinite, so the request waits indefinitely.
                CType(request, HttpWebRequest).Timeout = -1
            End If
            Return request
        End Function

    End Class

End Namespace
