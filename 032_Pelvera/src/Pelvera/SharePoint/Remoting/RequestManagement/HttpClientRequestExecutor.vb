' Wraps one HttpWebRequest as the client runtime's request executor. The constructor builds a POST
' request that uses the context's timeout. A caller may write a body through GetRequestStream, and
' Execute then sends the request and keeps the HttpWebResponse. The context's credentials are
' applied by whichever of GetRequestStream or Execute runs first, and a flag stops them being
' applied twice. The response members throw InvalidOperationException until Execute has stored a
' response, and Dispose closes that response when there is one.
Imports System.IO
Imports System.Net
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting.RequestManagement
	Friend Class HttpClientRequestExecutor
		Inherits WebRequestExecutor

#Region "Private Members"

		Private m_clientRuntimeContext As ClientRuntimeContext
		''' <summary>
		''' Shared by GetRequestStream and Execute, so SetupRequestCredential runs once per request
		''' whichever path is taken.
		''' </summary>
		Private m_credentialSetupDone As Boolean
		Private m_request As HttpWebRequest
		Private m_response As HttpWebResponse

#End Region

#Region "Constructors"

		Public Sub New(context As ClientRuntimeContext, requestUrl As String)
			If context Is Nothing Then
				Throw New ArgumentNullException("context")
			End If
			' An empty URL is refused as well as Nothing, and both are reported as
			' ArgumentNullException.
			If [String].IsNullOrEmpty(requestUrl) Then
				Throw New ArgumentNullException("requestUrl")
			End If

			m_clientRuntimeContext = context
			m_request = CType(HttpWebRequest.Create(requestUrl), HttpWebRequest)

			' The context's RequestTimeout is copied in milliseconds, so HttpClientContext's
			' 1,800,000 gives each request thirty minutes.
			m_request.Timeout = context.RequestTimeout
			' This is only the default, and RequestMethod can change it before GetRequestStream or
			' Execute runs.
			m_request.Method = "POST"
		End Sub

#End Region

#Region "Methods"

		Public Overrides Sub Dispose()
			If m_response IsNot Nothing Then
				m_response.Close()
			End If
		End Sub

		Public Overrides Sub Execute()
			' When the caller never asked for the request stream, credentials are set up here and,
			' for verbs that carry a body, an empty body is ended before the response is requested.
			If Not m_credentialSetupDone Then
				ClientRuntimeContext.SetupRequestCredential(m_clientRuntimeContext, m_request)
				m_credentialSetupDone = True
				' The verb match ignores case, so "get" also skips the body, because
				' HttpWebRequest rejects a request stream for GET and HEAD.
				If Not [String].Equals(m_request.Method, "GET", StringComparison.OrdinalIgnoreCase) AndAlso
				   Not [String].Equals(m_request.Method, "HEAD", StringComparison.OrdinalIgnoreCase) Then
					m_request.GetRequestStream().Close()
				End If
			End If
			' GetResponse throws WebException for error statuses, which leaves m_response as
			' Nothing so the response members keep throwing.
			m_response = CType(m_request.GetResponse(), HttpWebResponse)
		End Sub

		Public Overrides Function GetRequestStream() As Stream
			' Credentials go on before the stream is opened, because the headers are fixed once
			' the body starts being written.
			If Not m_credentialSetupDone Then
				ClientRuntimeContext.SetupRequestCredential(m_clientRuntimeContext, m_request)
				m_credentialSetupDone = True
			End If
			Return m_request.GetRequestStream()
		End Function

		Public Overrides Function GetResponseStream() As Stream
			' Reading the response before Execute has stored one is treated as a call-order error.
			If m_response Is Nothing Then
				Throw New InvalidOperationException()
			End If

			Return m_response.GetResponseStream()
		End Function

#End Region

#Region "Properties"

		Public Overrides Property RequestContentType() As String
			Get
				Return m_request.ContentType
			End Get
			Set(value As String)
				m_request.ContentType = value
			End Set
		End Property

		Public Overrides ReadOnly Property RequestHeaders() As WebHeaderCollection
			Get
				Return m_request.Headers
			End Get
		End Property

		Public Overrides Property RequestKeepAlive() As Boolean
			Get
				Return m_request.KeepAlive
			End Get
			Set(value As Boolean)
				m_request.KeepAlive = value
			End Set
		End Property

		Public Overrides Property RequestMethod() As String
			Get
				Return m_request.Method
			End Get
			Set(value As String)
				m_request.Method = value
			End Set
		End Property

		Public Overrides ReadOnly Property ResponseContentType() As String
			Get
				If m_response Is Nothing Then
					Throw New InvalidOperationException()
				End If

				Return m_response.ContentType
			End Get
		End Property

		Public Overrides ReadOnly Property ResponseHeaders() As WebHeaderCollection
			Get
				If m_response Is Nothing Then
					Throw New InvalidOperationException()
				End If

				Return m_response.Headers
			End Get
		End Property

		Public Overrides ReadOnly Property StatusCode() As HttpStatusCode
			Get
				If m_response Is Nothing Then
					Throw New InvalidOperationException()
				End If

				Return m_response.StatusCode
			End Get
		End Property

		''' <summary>
		''' Exposes the live request so that HttpClientContext.OnExecutingWebRequest can attach
		''' credential configuration before it is sent.
		''' </summary>
		Public Overrides ReadOnly Property WebRequest() As HttpWebRequest
			Get
				Return m_request
			End Get
		End Property

#End Region

	End Class
End Namespace
