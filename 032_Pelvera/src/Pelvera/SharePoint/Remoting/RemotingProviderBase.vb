' Builds each outgoing SOAP web request for the clients that inherit this base. Before any request
' object is created, it rethrows the exception held in connectionInfo when
' ExceptionRaisedFromCallBack is set. It then turns on pre-authentication and copies the
' credentials and any client certificates from that same connection info.
#Region "Imports"

Imports System
Imports System.Web
Imports System.Web.Services.Protocols
Imports System.Net
Imports Pelvera.SharePoint.Remoting.Utilities

#End Region

Namespace Pelvera.SharePoint.Remoting
	Public Class RemotingProviderBase
		Inherits SoapHttpClientProtocol

#Region "Constants/Delegates/Events"

#End Region

#Region "Private Variables"

#End Region

#Region "Public Methods/Constructors"

		'constructor
		Public Sub New()
			Me.AllowAutoRedirect = True
		End Sub

#End Region

#Region "Protected Methods"

		'This function is added for customizing the request object before sending it to the server
		Protected Overrides Function GetWebRequest(uri As Uri) As WebRequest
			' Checked first, so a failure recorded by the callback aborts the call before any
			' request object exists.
			CheckCertificate()

			Dim health As WebRequest = MyBase.GetWebRequest(uri)
			CType(health, HttpWebRequest).PreAuthenticate = True

			'Setting Credentials Base on Window or Forms authentication
			If connectionInfo.IsCredentialSecured Then
				health.Credentials = Settings.GetNetworkCredential(connectionInfo.Credentials)
			Else
				health.Credentials = connectionInfo.Credentials
			End If


			'Setting client certificates
			If Not connectionInfo.ClientCertificates Is Nothing AndAlso connectionInfo.ClientCertificates.Count <> 0 Then
				' An empty or missing collection leaves the request's certificate list as the base
				' created it.
				CType(health, HttpWebRequest).ClientCertificates = connectionInfo.ClientCertificates
			End If

			Return health
		End Function

		Private Sub CheckCertificate()
			If connectionInfo.ExceptionRaisedFromCallBack Then
				Throw connectionInfo.ExceptionFromCallback
			End If
		End Sub


#End Region

	End Class
End Namespace
