' A ClientContext that is built only through HttpClientRequestExecutorFactory. It sends every
' request through the factory's executors and picks a forms login or plain credentials according
' to the factory's authentication mode. Before each request goes out, it lets the factory attach
' its credential configuration to the HttpWebRequest.
#Region "Imports"

Imports System
Imports System.Net
Imports System.Web
Imports Microsoft.SharePoint.Client

#End Region

Namespace Pelvera.SharePoint.Remoting.RequestManagement
	Public Class HttpClientContext
		Inherits ClientContext

#Region "Private Members"

		Private m_clientRequestExecutorFactory As HttpClientRequestExecutorFactory = Nothing

#End Region

#Region "Constructors"

		Friend Sub New(siteUrl As Uri, factory As HttpClientRequestExecutorFactory)
			MyBase.New(siteUrl)
			If factory Is Nothing Then
				Throw New ArgumentException(MESSAGE_ARGUMENT_VALUE_MISSING)
			End If
			m_clientRequestExecutorFactory = factory
			Me.WebRequestExecutorFactory = factory

			If m_clientRequestExecutorFactory.AuthenticatedMode = Microsoft.SharePoint.Client.Application.AuthenticationMode.FBA Then
				If m_clientRequestExecutorFactory.Credentials IsNot Nothing Then
					Dim networkCredentials As NetworkCredential
					' In FBA mode the credentials must be a NetworkCredential, otherwise CType
					' throws InvalidCastException.
					networkCredentials = CType(m_clientRequestExecutorFactory.Credentials, NetworkCredential)

					Me.FormsAuthenticationLoginInfo = New FormsAuthenticationLoginInfo(networkCredentials.UserName, networkCredentials.Password)
				Else
					' Without credentials this only logs, and the context is still built with no
					' login information.
					Logger.WriteToLog(MESSAGE_FBA_CREDENTIALS_NULL, MessageType.ERROR_MESSAGES, PORTAL_TITLE)
				End If
			Else
				Me.Credentials = m_clientRequestExecutorFactory.Credentials
			End If
			' 30 × 60 × 1000 = 1,800,000 milliseconds, and the executor copies this to each
			' HttpWebRequest.Timeout.
			Me.RequestTimeout = 30 * 60 * 1000
		End Sub

#End Region

#Region "Properties"

		Public ReadOnly Property RequestManager() As HttpClientRequestExecutorFactory
			Get
				Return m_clientRequestExecutorFactory
			End Get
		End Property

#End Region

#Region "Methods"

		Protected Overrides Sub Dispose(disposing As Boolean)
			MyBase.Dispose(disposing)
		End Sub

		Protected Overrides Overloads Sub OnExecutingWebRequest(ByVal args As WebRequestEventArgs)
			' This runs before every request is sent, so the factory's configuration applies to
			' each executor's request.
			m_clientRequestExecutorFactory.AssociateCredentialConfiguration(CType(args.WebRequestExecutor.WebRequest, HttpWebRequest))
			MyBase.OnExecutingWebRequest(args)
		End Sub

		''' <summary>
		''' Builds a new context from the same factory, so it gets the same authentication setup as
		''' this one.
		''' </summary>
		Friend Function CreateAnonymousContext() As HttpClientContext
			Return m_clientRequestExecutorFactory.CreateContext()
		End Function

#End Region

	End Class
End Namespace
