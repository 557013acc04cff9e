' Connects an SPWeb's request manager to the client object model. It takes the authentication mode
' and credentials from that manager, creates HttpClientContext instances aimed at the web's URL,
' and supplies a new HttpClientRequestExecutor for every request those contexts send. Credential
' configuration for single HttpWebRequest objects or SOAP proxies is handed on to the same request
' manager.
#Region "Imports"

Imports System
Imports System.Net
Imports System.Web
Imports Microsoft.SharePoint.Client

#End Region

Namespace Pelvera.SharePoint.Remoting.RequestManagement
	Public Class HttpClientRequestExecutorFactory
		Inherits WebRequestExecutorFactory

#Region "Private Members"
		Private m_SPWeb As SPWeb = Nothing
		''' <summary>
		''' The Anonymous default is replaced in the constructor, which reads the mode once, so
		''' later changes to the request manager's mode are not picked up.
		''' </summary>
		Private m_authenticatedMode As Microsoft.SharePoint.Client.Application.AuthenticationMode = Microsoft.SharePoint.Client.Application.AuthenticationMode.Anonymous
#End Region

#Region "Constructors"
		Friend Sub New(SPWeb As SPWeb)
			m_SPWeb = SPWeb
			m_authenticatedMode = m_SPWeb.RequestManager.AuthenticationMode
		End Sub
#End Region

#Region "Properties"
		''' <summary>
		''' Unlike the mode, credentials are read from the request manager on every access.
		''' </summary>
		Public ReadOnly Property Credentials() As ICredentials
			Get
				Return m_SPWeb.RequestManager.Credentials
			End Get
		End Property

		Public ReadOnly Property AuthenticatedMode() As Microsoft.SharePoint.Client.Application.AuthenticationMode
			Get
				Return m_authenticatedMode
			End Get
		End Property
#End Region

#Region "Methods"
		Public Sub AssociateCredentialConfiguration(httpWebRequest As HttpWebRequest)
			m_SPWeb.RequestManager.AssociateCredentialConfiguration(httpWebRequest)
		End Sub

		Public Sub AssociateCredentialConfiguration(clientProtocol As System.Web.Services.Protocols.SoapHttpClientProtocol)
			' The proxy's current Url is passed along, so it should be set before this call.
			m_SPWeb.RequestManager.AssociateCredentialConfiguration(clientProtocol, clientProtocol.Url)
		End Sub

		Public Overrides Function CreateWebRequestExecutor(context As ClientRuntimeContext, requestUrl As String) As WebRequestExecutor
			' Each request gets its own executor and so its own HttpWebRequest.
			Return New HttpClientRequestExecutor(context, requestUrl)
		End Function

		Public Function CreateContext() As HttpClientContext
			If m_SPWeb IsNot Nothing Then
				Return New HttpClientContext(New Uri(m_SPWeb.Url), Me)
			Else
				Throw New NullReferenceException("Kindly initialize SPWeb object before calling this function")
			End If
		End Function

		''' <summary>
		''' Returns True only when a context was passed in and disposed, and False for Nothing.
		''' </summary>
		Public Function DiscardContext(context As HttpClientContext) As Boolean
			If context IsNot Nothing Then
				context.Dispose()
				context = Nothing
				Return True
			End If
			Return False
		End Function

#End Region

	End Class
End Namespace
