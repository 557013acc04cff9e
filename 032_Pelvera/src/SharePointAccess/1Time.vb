Imports System.Net
Imports System.Web
Imports System.Web.Services.Protocols

Namespace SharePointAccess
''' <summary>
''' Represents an intermediary class to allow the SharePoint client connection object to communicate with 
''' the respective SharePoint client server if the web application is configured to use
''' Windows only authentication or Forms or Claim based authentication.
''' </summary>
Public Class ClientSession
    Inherits Microsoft.SharePoint.Client.ClientContext

#Region "Fields"

    Private m_webApp As SessionFactory = Nothing

#End Region

    ''' <summary>
    ''' Initializes a new instance of the ClientSession class.
    ''' </summary>
    ''' <param name="siteUri">Absolute URI to the server relative URL</param>
    ''' <param name="webApp">An instance of the SessionFactory class</param>
    Friend Sub New(siteUri As Uri, webApp As SessionFactory)
        MyBase.New(siteUri)
        If webApp Is Nothing Then
            Throw New ArgumentException(Resources.eid())
        End If

        m_webApp = webApp

        ' Routing executor creation through the factory makes every request from this session use
        ' its executor and authentication.
        MyBase.WebRequestExecutorFactory = webApp

        If m_webApp.AuthMode = Microsoft.SharePoint.Client.Application.AuthenticationMode.FormsAuthentication Then
            If Not m_webApp.Credentials Is Nothing Then
                ' Forms mode requires the credentials to be a NetworkCredential; any other
                ' ICredentials type makes this cast throw InvalidCastException.
                Dim cr As NetworkCredential = CType(m_webApp.Credentials, NetworkCredential)
                MyBase.FormsAuthenticationLoginInfo = New Microsoft.SharePoint.Client.FormsAuthenticationLoginInfo(cr.UserName, cr.Password)
            Else
                ' With no credentials in forms mode the problem is only logged, and the session is
                ' still created without forms login info.
                Dim cl As Pelvera.Windows.Application.Common.Logging.IDebugLogger = Pelvera.Windows.Application.Common.Logging.DebugLogger
                cl.WriteToLog(Resources.eie(), Resources.cvy(), Resources.eif())
            End If
        Else
            ' Every mode other than forms passes the credentials through unchanged, including when
            ' they are Nothing.
            MyBase.Credentials = m_webApp.Credentials
        End If

        'By default request timeout is set to 3 minutes. 
        'As SharePoint operations may take longer time, set it to maximum. This can be changed as required.
        MyBase.RequestTimeout = 30 * 60 * 1000

    End Sub

    ''' <summary>
    ''' Gets an instance of the SessionFactory class
    ''' </summary>
    Public ReadOnly Property Factory() As SessionFactory
        Get
            Return Me.m_webApp
        End Get
    End Property

    ''' <summary>
    ''' Releases the unmanaged resources used by the ClientContext class and 
    ''' optionally releases the managed resources.
    ''' </summary>
    ''' <param name="disposing">
    ''' true to release both managed and unmanaged resources; false to release only unmanaged resources.
    ''' </param>
    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Configures authentication for the request before raising the ExecutingWebRequest event.
    ''' </summary>
    ''' <param name="args">
    ''' The event data.
    ''' </param>
    ''' <remarks>Called before the request is submitted to the server.</remarks>
    Protected Overrides Sub OnExecutingWebRequest(args As Microsoft.SharePoint.Client.WebRequestEventArgs)
        ' Authentication is applied before the base call so that handlers of ExecutingWebRequest
        ' see the request already configured.
        m_webApp.Authenticate(CType(args.WebRequestExecutor.WebRequest, HttpWebRequest))
        MyBase.OnExecutingWebRequest(args)
    End Sub

    Friend Function Reconnect() As ClientSession
        ' Returns a new session from the same factory; this session is left open, so the caller
        ' should release it separately.
        Return m_webApp.CreateSession()
    End Function

End Class
''' <summary>
''' Represents an intermediary class to specify the authentication credentials for the SharePoint server.
''' </summary>
Public Class SessionFactory
    Inherits Microsoft.SharePoint.Client.WebRequestExecutorFactory

#Region "Fields"

    Private m_webApp As SiteContext = Nothing
    Private m_authMode As Microsoft.SharePoint.Client.Application.AuthenticationMode = Microsoft.SharePoint.Client.Application.AuthenticationMode.[Default]

#End Region

    ''' <summary>
    ''' Initializes an instance of the SessionFactory class.
    ''' </summary>
    Friend Sub New(webApp As SiteContext)
        m_webApp = webApp
        ' The authentication mode is read once here, while Credentials is re-read on every access,
        ' so a later mode change on the site context is not seen by this factory.
        m_authMode = m_webApp.SiteConnection.dLYNCZ
    End Sub

    ''' <summary>
    ''' Gets the credentials object used for the authentication.
    ''' </summary>
    Public ReadOnly Property Credentials() As Net.ICredentials
        Get
            Return m_webApp.SiteConnection.Kvmqi
        End Get
    End Property

    ''' <summary>
    ''' Gets the authentication mode used.
    ''' </summary>
    Public ReadOnly Property AuthMode() As Microsoft.SharePoint.Client.Application.AuthenticationMode
        Get
            Return Me.m_authMode
        End Get
    End Property

    ''' <summary>
    ''' Configures authentication for the HttpWebRequest instance.
    ''' </summary>
    ''' <param name="request">
    ''' An HttpWebRequest instance.
    ''' </param>
    Public Sub Authenticate(request As System.Net.HttpWebRequest)
        Me.m_webApp.SiteConnection.AssociateCredentialConfiguration(request)
    End Sub

    ''' <summary>
    ''' Configures authentication for the SOAP client protocol instance.
    ''' </summary>
    ''' <param name="request">
    ''' A SoapHttpClientProtocol instance.
    ''' </param>
    Public Sub Authenticate(request As SoapHttpClientProtocol)
        Me.m_webApp.SiteConnection.AssociateCredentialConfiguration(request)
    End Sub

    ''' <summary>
    ''' Creates a new instance of the WebRequestExecutor class 
    ''' </summary>
    ''' <param name="context">
    ''' The runtime context.
    ''' </param>
    ''' <param name="requestUrl">
    ''' The request URL.
    ''' </param>
    ''' <returns>
    ''' A new WebRequestExecutor instance.
    ''' </returns>
    Public Overrides Function CreateWebRequestExecutor(context As Microsoft.SharePoint.Client.ClientRuntimeContext, requestUrl As String) As Microsoft.SharePoint.Client.WebRequestExecutor
        Return New xjiuOZ(context, requestUrl)
    End Function

    ''' <summary>
    ''' Returns a new instance of the ClientSession class for the site.
    ''' </summary>
    '''<returns>
    ''' An instance of the ClientSession class.
    '''</returns>
    Public Function CreateSession() As ClientSession
        If Not Me.m_webApp Is Nothing Then
            ' Each call builds a new session; the caller owns it and should dispose it, for
            ' example through ReleaseSession.
            Return New ClientSession(New Uri(Me.m_webApp.gja), Me)
        End If
        Throw New NullReferenceException(Resources.eia())
    End Function

    ''' <summary>
    ''' Disposes the given client session.
    ''' </summary>
    ''' <returns>Returns true if disposed.</returns>
    Public Function ReleaseSession(cs As ClientSession) As Boolean
        If Not cs Is Nothing Then
            ' Returns True even if the session was already disposed; only Nothing gives False.
            CType(cs, Microsoft.SharePoint.Client.ClientRuntimeContext).Dispose()
            ' cs is passed ByVal, so this clears only the local copy; the caller's variable still
            ' refers to the disposed session.
            cs = Nothing
            Return True
        End If
        Return False
    End Function

End Class
End Namespace
