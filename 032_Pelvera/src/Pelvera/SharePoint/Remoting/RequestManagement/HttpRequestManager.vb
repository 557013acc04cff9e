' Manages one connection to a SharePoint site over HTTP. It probes the server with an OPTIONS
' request or the build-version file to learn the version family and the authentication scheme. It
' then gathers session cookies for Windows, forms or federated sign-in, and routes collect
' requests to SOAP, CSOM or REST sub-managers according to that family. The sub-managers are
' constructed with this instance. Connect, or AuthenticateAndLoadDetails, fills the version, mode
' and cookie jar that SendRequest, CreateWebRequest and AssociateCredentialConfiguration read
' afterwards. Cancel and suspend flags are reset at the start of each SendRequest, and form-digest
' expiry is tracked by a shared counter that a one-minute timer advances.
Imports System.Text
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports System.Web
Imports System.Xml
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.SharePoint.Client.Providers
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.Search.Data
Imports Pelvera.SharePoint.Remoting.Helpers
Imports System.ServiceModel
Imports System.Web.Services.Protocols
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting.Rest
Imports Pelvera.SharePoint.Remoting.Providers

Namespace Pelvera.SharePoint.Remoting.RequestManagement
''' <summary>
''' Holds the state of one SharePoint connection: credentials, detected mode and scheme, version
''' family, cookie jar and client context. It exposes that state to the SOAP, RPC, REST and CSOM
''' sub-managers it creates. Most members read or update this shared state rather than returning
''' fresh values.
''' </summary>
Public Class HttpRequestManager

#Region " Constants "

    ''' <summary>
    ''' Sent as the verb of the probe in AuthenticateAndLoadDetails. The probe's 401 or 403 reply
    ''' supplies the headers that LoadHeaderDetails reads.
    ''' </summary>
    Private Const HTTP_METHOD_GET_OPTIONS As String = "OPTIONS"
    Private Const FEDAUTH_COOKIE_NAME As String = "FedAuth"
    Private Const X_URL_HEADER As String = "X-Forms_Based_Auth_Return_Url"
    Private Const X_REQUIRED_HEADER As String = "X-FORMS_BASED_AUTH_REQUIRED"
    ''' <summary>
    ''' Header read only in the 401 branch of LoadHeaderDetails. The scheme names it lists feed
    ''' GetAuthenticationType.
    ''' </summary>
    Private Const AUTHENTICATE_HEADER As String = "WWW-Authenticate"
    Private Const X_BODY_REQUIRED_HEADER As String = "Server"
    ''' <summary>
    ''' Despite the constant name, this is a response header name. Its value is the dotted four-part
    ''' version that LoadHeaderDetails splits into an SPVersion.
    ''' </summary>
    Private Const VERSION_BODY_TAG As String = "MicrosoftSharePointTeamServices"
    Private Const SITE_URL_REQUIRED_MESSAGE As String = "The Site URL is required."
    Private Const CLAIMS_NOT_ENABLED_MESSAGE As String = "The requested site does not appear to have claims enabled or the Login URL has not been set."
    Private Const LOGIN_WINDOW_WIDTH As Integer = 925
    Private Const LOGIN_WINDOW_HEIGHT As Integer = 525

#End Region

#Region " Variables "

    Private _serverVersion As String = String.Empty
    Private _wwwAuthenticate As String = String.Empty
    ''' <summary>
    ''' Parsed server version. It stays Nothing until LoadHeaderDetails or GetServerVersion
    ''' succeeds, and AuthenticateAndLoadDetails and Connect treat Nothing as "version unknown".
    ''' </summary>
    Private _sharepointVersion As SPVersion = Nothing
    ''' <summary>
    ''' Set by the constructors for claims modes and then overwritten by LoadHeaderDetails (False on
    ''' a 401, True on a 403). After a probe it therefore reflects the server's reply rather than
    ''' the caller's request.
    ''' </summary>
    Private _doesSiteUsesClaims As Boolean = False
    ''' <summary>
    ''' Form digest from the last GetFormDigest call; empty until that method has run.
    ''' </summary>
    Private _xRequestDigest As String = String.Empty
    Private _timer As Timers.Timer
    ''' <summary>
    ''' Set only by the constructors, for Federated or CloudIdentity modes. Unlike
    ''' _doesSiteUsesClaims, no probe ever changes it.
    ''' </summary>
    Private _isClaims As Boolean = False
    ''' <summary>
    ''' Gate for the single retry in Connect after a 403 reply. Once cleared it stays False for the
    ''' life of this instance, so any later 403 is rethrown.
    ''' </summary>
    Private _debug As Boolean = True
#End Region

#Region " Properties "

    ''' <summary>
    ''' Public delegate fields that default to the two private lookups near the end of the class.
    ''' Callers may replace them to map RomServiceManagementType values to other endpoints or
    ''' display names.
    ''' </summary>
    Public GetServiceManagementAsmxRelativeUrl As GetServiceManagementAsmxUrlCallBack = AddressOf GetServiceManagementAsmxUrl
    Public GetServiceManagementDisplayName As GetServiceManagementDisplayNameCallBack = AddressOf GetServiceManagementName
    Public Delegate Function GetServiceManagementAsmxUrlCallBack(ByVal type As RomServiceManagementType) As String
    Public Delegate Function GetServiceManagementDisplayNameCallBack(ByVal type As RomServiceManagementType) As String
    ''' <summary>
    ''' Plain-text value that a decrypted request parity must equal exactly, case-sensitive, for
    ''' CheckRequestParity to accept it.
    ''' </summary>
    Private _parity As String = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest"
    ''' <summary>
    ''' These five values are passed unchanged to Cryptographer.AesDecrypt by CheckRequestParity as
    ''' key, salt, iteration count, password and key size. Changing any of them makes parity strings
    ''' built with the old values fail to decrypt to _parity.
    ''' </summary>
    Private Const PARITY_KEY As String = "<parity-key>"
    Private Const PARITY_SALT As String = "<parity-salt>"
    Private Const PARITY_ITERATIONS As Integer = 367
    Private Const PARITY_PASSWORD As String = "<parity-password>"
    Private Const PARITY_KEY_SIZE As Short = 256
    ''' <summary>
    ''' Only Definition is handled by GetServiceManagementAsmxUrl and GetServiceManagementName; any
    ''' other value yields Nothing there.
    ''' </summary>
    Public Enum RomServiceManagementType
        Definition = 0
    End Enum

    ''' <summary>
    ''' Keys for GetManagementUrl, which turns each value into a service path under the site URL.
    ''' GeoLocation instead yields an external absolute URL, and GetFolderByRelativeURL embeds the
    ''' shared ServerRelativeURL.
    ''' </summary>
    Friend Enum SPWebServiceManagementName
        Site = 1
        SiteData = 2
        Area = 3
        Web = 4
        List = 5
        View = 6
        Version = 7
        UserGroup = 8
        Admin = 9
        People = 10
        Permission = 11
        StandardSearch = 12
        EnterpriseSearch = 13
        Authentication = 14
        TaxonomyService = 15
        GeoLocation = 16
        GetFolderByRelativeURL = 17
        WebPart = 18
        Forms = 19
        Copy = 20
    End Enum

#End Region

#Region " Variables "

    ''' <summary>
    ''' The Friend constructor forces Federated and the two constructors taking a provider copy it.
    ''' The mode-only constructor switches to Federated only for SPAuthenticationMode.Federated and
    ''' otherwise keeps this Default.
    ''' </summary>
    Private _provider As StsProvider = StsProvider.Default
    ''' <summary>
    ''' Parent window handed to ClaimClientContext.GetAuthenticatedCookies when Connect or
    ''' RefreshContext needs an interactive federated sign-in. It is Nothing unless the
    ''' five-argument constructor received a window.
    ''' </summary>
    Private _sharedWindow As Form = Nothing
    Private _isSharedWindowCreated As Boolean = False
    ''' <summary>
    ''' A fresh event is created at the start of each Connect and disposed in that call's Finally.
    ''' </summary>
    Private _authentication As AutoResetEvent
    ''' <summary>
    ''' URL as passed to the latest Connect, before decoding. RefreshContext signs in again against
    ''' it and GetBaseURL derives the authority from it.
    ''' </summary>
    Private _initialURL As String = String.Empty
    Private _remoteManagerSoap As SoapRequestManager
    Private _remoteManagerRpc As RpcRequestManager
    Private _remoteManagerRest As RestRequestManager
    Private _remoteManagerCsom As CSOMRequestManager
    ''' <summary>
    ''' Scheme guessed from WWW-Authenticate. GetISAAuthenticatedCookie and CreateWebRequest choose
    ''' their credential-cache entry by it, and Unknown makes them fall back to the plain
    ''' credentials.
    ''' </summary>
    Private _authenticationType As WindowsAuthenticationType = WindowsAuthenticationType.Unknown
    ''' <summary>
    ''' None until a constructor or LoadHeaderDetails chooses Windows or Forms. LoadHeaderDetails
    ''' fills it only while it is still None, so a mode chosen at construction survives the probe.
    ''' </summary>
    Private _authenticationMode As AuthenticationMode = AuthenticationMode.None
#End Region

#Region " Variables "

    Private _targetUrlFederated As String = String.Empty
    Private _cookies As Net.Cookie
    ''' <summary>
    ''' Shared cookie jar handed to outgoing requests and SOAP proxies. Federated sign-in,
    ''' GetISAAuthenticatedCookie, HyperlinkGenerator or GetCookie replace it, and Nothing means no
    ''' cookie session has been set up.
    ''' </summary>
    Private _cookieContainer As CookieContainer = Nothing
    Private _loginUrl As String = String.Empty
    Private _lastUpdatedTime As Date = Date.Now
    Private _pendingItems As Boolean = True
    Private _cancelRequested As Boolean = False
    ''' <summary>
    ''' Created in Connect for forms sites with claims and then kept, so later Connect calls skip
    ''' creating another sign-in helper.
    ''' </summary>
    Private _hyperlinker As HyperlinkGenerator = Nothing
    Private _samlResponseXmlNamespace As String = String.Empty
    Private _encodedToken As String = String.Empty
    Private _tokenizerForm As Form

    Private _webBrowser1 As WebBrowser
    ''' <summary>
    ''' Despite its name, this holds the SharePoint version family. VersionFamily returns it and
    ''' SendRequest compares it by numeric enum order, so it stays SharePoint2003 (routing most
    ''' requests to SOAP) until a version has been read.
    ''' </summary>
    Private _sharepointAuthenticationType As SPVersionFamily = SPVersionFamily.SharePoint2003
    ''' <summary>
    ''' Decided at the end of Connect, and only for the 2013 family; other families keep this
    ''' on-premise default.
    ''' </summary>
    Private _sharePointType As SharePointType = SharePointType.SharePointOnPremise
    ''' <summary>
    ''' Cached CSOM context. CreateClientContext reuses it for the same URL, and RefreshContext
    ''' rebuilds it from its own Url.
    ''' </summary>
    Private _clientContext As Microsoft.SharePoint.Client.ClientContext = Nothing
#End Region

#Region " FederatedIdentityName "

    ''' <summary>
    ''' Cache for FederatedIdentityName. Once it is non-empty, the cookie is never parsed again.
    ''' </summary>
    Private _federatedIdentityName As String = String.Empty

    Public ReadOnly Property FederatedIdentityName() As String
        Get
            Try
                ' Parses only for the Federated provider and only while the cache is empty. Other
                ' providers always get the cached value, which stays empty.
                If _provider = StsProvider.Federated AndAlso String.IsNullOrEmpty(_federatedIdentityName) Then
                    Dim cookieString As String = ClaimClientContext.CookieString
                    ' The cookie string is split on ';', and the FedAuth entry's value (the text
                    ' after its first '=') replaces cookieString. If no FedAuth entry exists, the
                    ' whole string goes to the Base64 decode below, and that failure is only
                    ' logged.
                    Dim cookies As String() = cookieString.Split(";"c)

                    For Each cokie As String In cookies
                        If cokie.Trim().StartsWith("FedAuth=") Then
                            cookieString = cokie.Trim.Substring(cokie.Trim.IndexOf("=") + 1)
                            Exit For
                        End If
                    Next

                    ' The cookie value is Base64-decoded, and the text of its root SP element
                    ' becomes a comma-separated claim string. The decoder returns Nothing when the
                    ' root is not SP, which makes the Split below throw into the Catch.
                    Dim claimTokens As String = DecodeSAMLTokenInBinarySecretSecurityToken(System.Convert.FromBase64String(cookieString))
                    ' When the first field is a True/False flag, the identity sits one field
                    ' later. For "True,x,a|b|name" field 2 is "a|b|name", and for "x,a|b|name"
                    ' field 1 is. Either way the third '|' segment, "name", is kept.
                    If claimTokens.Split(","c)(0).Equals("True", StringComparison.InvariantCultureIgnoreCase) OrElse claimTokens.Split(","c)(0).Equals("False", StringComparison.InvariantCultureIgnoreCase) Then
                        _federatedIdentityName = claimTokens.Split(","c)(2)
                        _federatedIdentityName = _federatedIdentityName.Split("|"c)(2)
                    Else
                        _federatedIdentityName = claimTokens.Split(","c)(1)
                        _federatedIdentityName = _federatedIdentityName.Split("|"c)(2)
                    End If
                End If
            Catch ex As Exception
                ' Any parsing failure is logged, and the property returns whatever was cached,
                ' normally an empty string.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "FederatedIdentityName", ex.Message)
            End Try

            Return _federatedIdentityName
        End Get
    End Property

#End Region

#Region " New Methods "

    ''' <summary>
    ''' Creates an instance of HttpRequestManager class.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        ' This Friend constructor skips the parity check and uses the process's default network
        ' credentials. It always treats the provider as Federated and leaves the mode None until a
        ' probe sets it.
        _credentials = Net.CredentialCache.DefaultNetworkCredentials
        _provider = StsProvider.Federated
        _sharedWindow = Nothing
        ' Field initialisers run before this body, so _useCsomApi still holds its default True
        ' here and the log always records Enabled at construction.
        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Construction - Simple", "Client-side SharePoint Object Model - CSOM", If(_useCsomApi, "Enabled", "Disabled"))
        ' Each sub-manager is given this instance. They are created last, after the credentials
        ' and flags above are in place.
        _remoteManagerSoap = New SoapRequestManager(Me)
        _remoteManagerRpc = New RpcRequestManager(Me)
        _remoteManagerRest = New RestRequestManager(Me)
        _remoteManagerCsom = New CSOMRequestManager(Me)

    End Sub

    ''' <summary>
    ''' Creates an instance of HttpRequestManager class.
    ''' </summary>
    ''' <param name="credentials">Credentials to be used for authentication.</param>
    ''' <param name="requestParity">Parity used to create the instance of HttpRequestManager class.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal provider As StsProvider)

        ' CheckRequestParity either returns True or throws RemotingException. An invalid parity
        ' therefore aborts construction through the exception rather than skipping this block.
        If CheckRequestParity(requestParity) Then
            Me._credentials = credentials
            _provider = provider
            ' This overload receives no parent window, so the flag records that a window has to be
            ' created here.
            _isSharedWindowCreated = True
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Construction", "Client-side SharePoint Object Model - CSOM", If(_useCsomApi, "Enabled", "Disabled"))
            _remoteManagerSoap = New SoapRequestManager(Me)
            _remoteManagerRpc = New RpcRequestManager(Me)
            _remoteManagerRest = New RestRequestManager(Me)
            _remoteManagerCsom = New CSOMRequestManager(Me)
        End If

    End Sub

    ''' <summary>
    ''' Creates an instance of HttpRequestManager class.
    ''' </summary>
    ''' <param name="credentials">Credentials to be used for authentication.</param>
    ''' <param name="requestParity">Parity used to create the instance of HttpRequestManager class.</param>
    ''' <param name="authenticationMode">Authentication mode to be supported from authentication.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal parentWindow As Form)

        If CheckRequestParity(requestParity) Then
            Me._credentials = credentials
            _provider = provider
            ' A supplied window is kept for interactive sign-in, and only a missing one sets the
            ' flag that a window must be created.
            Me._sharedWindow = parentWindow
            Me._isSharedWindowCreated = If(parentWindow Is Nothing, True, False)
            ' A Federated provider overrides whatever mode was requested, so the claims flags
            ' below are always set for it.
            If _provider = StsProvider.Federated Then
                authenticationMode = SPAuthenticationMode.Federated
            End If

            ' Forms, Federated and CloudIdentity all use forms-style cookie authentication and
            ' send the forms-accepted header as "t"; only the last two also mark the connection as
            ' claims-based. Windows clears the header flag. Any other mode leaves
            ' _authenticationMode as None, for LoadHeaderDetails to decide.
            If authenticationMode = SPAuthenticationMode.Forms OrElse authenticationMode = SPAuthenticationMode.Federated OrElse authenticationMode = SPAuthenticationMode.CloudIdentity Then
                Me._isFormsAuthAcceptable = True
                Me._authenticationMode = AuthenticationMode.Forms
                Select Case authenticationMode
                    Case SPAuthenticationMode.CloudIdentity, SPAuthenticationMode.Federated
                        Me._isClaims = True
                        Me._doesSiteUsesClaims = True
                    Case Else
                End Select
            ElseIf authenticationMode = SPAuthenticationMode.Windows Then
                Me._isFormsAuthAcceptable = False
                Me._authenticationMode = AuthenticationMode.Windows
            End If

            _remoteManagerSoap = New SoapRequestManager(Me)
            _remoteManagerRpc = New RpcRequestManager(Me)
            _remoteManagerRest = New RestRequestManager(Me)
            _remoteManagerCsom = New CSOMRequestManager(Me)
        End If

    End Sub

    ''' <summary>
    ''' Creates an instance of HttpRequestManager class.
    ''' </summary>
    ''' <param name="credentials">Credentials to be used for authentication.</param>
    ''' <param name="requestParity">Parity used to create the instance of HttpRequestManager class.</param>
    ''' <param name="authenticationMode">Authentication mode to be supported from authentication.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode)

        If CheckRequestParity(requestParity) Then
            Me._credentials = credentials
            ' The reverse of the five-argument overload: here the mode drives the provider, and
            ' only Federated switches the provider away from Default.
            If authenticationMode = SPAuthenticationMode.Federated Then
                _provider = StsProvider.Federated
            End If
            If authenticationMode = SPAuthenticationMode.Forms OrElse authenticationMode = SPAuthenticationMode.Federated OrElse authenticationMode = SPAuthenticationMode.CloudIdentity Then
                Me._isFormsAuthAcceptable = True
                Me._authenticationMode = AuthenticationMode.Forms
                Select Case authenticationMode
                    Case SPAuthenticationMode.CloudIdentity, SPAuthenticationMode.Federated
                        Me._isClaims = True
                        Me._doesSiteUsesClaims = True
                    Case Else
                End Select
            ElseIf authenticationMode = SPAuthenticationMode.Windows Then
                Me._isFormsAuthAcceptable = False
                Me._authenticationMode = AuthenticationMode.Windows
            End If
            ' Same four sub-managers as in the other overloads, created after every flag is set.
            _remoteManagerSoap = New SoapRequestManager(Me)
            _remoteManagerRest = New RestRequestManager(Me)
            _remoteManagerCsom = New CSOMRequestManager(Me)
            _remoteManagerRpc = New RpcRequestManager(Me)
        End If

    End Sub

#End Region

#Region " Request methods "

    ''' <summary>
    ''' Routes one request to a sub-manager by its type and the detected version family. From
    ''' SharePoint2007 up, sub-webs and lists go to CSOM. List items go to CSOM for anything newer
    ''' than 2003, scopes go to REST above 2007, and most other types go to SOAP. A type without a
    ''' branch does nothing.
    ''' </summary>
    Public Sub SendRequest(ByVal requestType As RequestType, ByVal requestObject As IRequest, Optional ByVal usingResumedRequest As Boolean = False, Optional localCachingPath As String = "")
        ' Both flags are cleared so that a cancel or suspend left over from an earlier request
        ' cannot stop this one. CancelRequested and SuspendRequested expose them while the request
        ' runs.
        _cancelRequested = False
        _suspendRequested = False

        Try

            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "SendRequest", requestType.ToString())

            If requestType = RequestType.CollectSubArea Then
                Soap.CollectSubAreas(CType(requestObject, IAreaCollectRequest))
            ElseIf requestType = RequestType.CollectSubWeb Then
                ' Version checks compare SPVersionFamily by numeric order, so they assume that
                ' newer families have larger values.
                If VersionFamily >= SPVersionFamily.SharePoint2007 Then
                    CSOM.CollectSubWebs(CType(requestObject, IWebCollectRequest))
                Else
                    Soap.CollectSubWebs(CType(requestObject, IWebCollectRequest))
                End If
            ElseIf requestType = RequestType.CollectList Then
                If VersionFamily >= SPVersionFamily.SharePoint2007 Then
                    ' The three list request types differ only in these two arguments. CollectList
                    ' passes False with no path, CollectListAndCache passes True with
                    ' localCachingPath, and CollectListWithXmlResult passes True with no path.
                    CSOM.CollectLists(CType(requestObject, IListCollectRequest), False, "")
                Else
                    Soap.CollectLists(CType(requestObject, IListCollectRequest), False, "")
                End If
            ElseIf requestType = RequestType.CollectListAndCache Then
                If VersionFamily >= SPVersionFamily.SharePoint2007 Then
                    CSOM.CollectLists(CType(requestObject, IListCollectRequest), True, localCachingPath)
                Else
                    Soap.CollectLists(CType(requestObject, IListCollectRequest), True, localCachingPath)
                End If
            ElseIf requestType = RequestType.CollectListWithXmlResult Then
                If VersionFamily >= SPVersionFamily.SharePoint2007 Then
                    CSOM.CollectLists(CType(requestObject, IListCollectRequest), True, "")
                Else
                    Soap.CollectLists(CType(requestObject, IListCollectRequest), True, "")
                End If
            ElseIf requestType = RequestType.CollectListByExportCondition Then
                Soap.CollectListsBySearchQuery(CType(requestObject, IListCollectQueryRequest))
            ElseIf requestType = RequestType.CollectFolderContent Then
                ' The threshold for list items is "newer than 2003", whereas sub-webs and lists
                ' need 2007 or newer.
                If VersionFamily > SPVersionFamily.SharePoint2003 Then
                    CSOM.CollectListItems(CType(requestObject, IListItemCollectRequest), True, False, False)
                Else
                    ' usingResumedRequest reaches only SOAP calls: these item branches, members
                    ' and search results. The CSOM branches never receive it.
                    Soap.CollectListItems(CType(requestObject, IListItemCollectRequest), True, usingResumedRequest)
                End If
            ElseIf requestType = RequestType.CollectFilesOnly Then
                If VersionFamily > SPVersionFamily.SharePoint2003 Then
                    CSOM.CollectListItems(CType(requestObject, IListItemCollectRequest), False, False, False)
                Else
                    Soap.CollectListItems(CType(requestObject, IListItemCollectRequest), False, usingResumedRequest)
                End If
            ElseIf requestType = RequestType.CollectFileCSOM Then
                ' Both CSOM-only types skip the version check and use identical arguments.
                CSOM.CollectListItems(CType(requestObject, IListItemCollectRequest), False, False, False)
            ElseIf requestType = RequestType.CollectFolderCSOM Then
                CSOM.CollectListItems(CType(requestObject, IListItemCollectRequest), False, False, False)
            ElseIf requestType = RequestType.CollectListItemWithXmlResult Then
                If VersionFamily > SPVersionFamily.SharePoint2003 Then
                    CSOM.CollectListItems(CType(requestObject, IListItemCollectRequest), False, False, True)
                Else
                    Soap.CollectListItems(CType(requestObject, IListItemCollectRequest))
                End If
            ElseIf requestType = RequestType.CollectFileVersions Then
                ' File, list-item and folder versions always go through SOAP, whatever the family.
                Soap.CollectFileVerisions(CType(requestObject, IVersionCollectRequest))
            ElseIf requestType = RequestType.CollectListItemVersions Then
                Soap.CollectListItemVersions(CType(requestObject, IVersionCollectRequest))
            ElseIf requestType = RequestType.CollectFolderVersions Then
                Soap.CollectFolderVersions(CType(requestObject, IVersionCollectRequest))
            ElseIf requestType = RequestType.CollectView Then
                Soap.CollectViews(CType(requestObject, IViewCollectRequest), VersionFamily, False)
            ElseIf requestType = RequestType.CollectViewWithXmlResult Then
                Soap.CollectViews(CType(requestObject, IViewCollectRequest), VersionFamily, True)
            ElseIf requestType = RequestType.CollectField Then
                Soap.CollectFields(CType(requestObject, IFieldCollectRequest))
            ElseIf requestType = RequestType.CollectFieldWithXmlResult Then
                Soap.CollectFieldsWithRawResult(CType(requestObject, IFieldCollectRequest))
            ElseIf requestType = RequestType.CollectAttachments Then
                Soap.CollectAttachments(CType(requestObject, IAttachmentCollectRequest))
            ElseIf requestType = RequestType.CollectRoleDefinitions Then
                Soap.CollectRoleDefinitions(CType(requestObject, IRoleDefinitionCollectRequest))
            ElseIf requestType = RequestType.CollectMember Then
                Soap.CollectMembers(CType(requestObject, IMemberCollectRequest), usingResumedRequest)
            ElseIf requestType = RequestType.CollectPrincipal Then
                Soap.CollectPrincipals(CType(requestObject, IPrincipalCollectRequest))
            ElseIf requestType = RequestType.CollectScope Then
                ' Same family value that VersionFamily returns, read from the field directly. 2007
                ' and older use the SOAP scopes service, while newer families query REST result
                ' sources.
                If _sharepointAuthenticationType <= SPVersionFamily.SharePoint2007 Then
                    Soap.CollectScopes(CType(requestObject, IScopeCollectRequest))
                Else
                    Rest.QueryResultSources(CType(requestObject, IScopeCollectRequest))
                End If
            ElseIf requestType = RequestType.CollectManagedProperty Then
                Soap.CollectManagedProperties(CType(requestObject, IManagedPropertyCollectRequest))
            ElseIf requestType = RequestType.CollectSearchResult Then
                Soap.CollectSearchResults(CType(requestObject, ISearchCollectRequest), usingResumedRequest)
            End If

        Catch ex As RemotingException
            ' A RemotingException is logged, together with the SOAP fault detail when the inner
            ' exception carries one. The thread then waits ten seconds before rethrowing the same
            ' exception.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "SendRequest", ex.Message)
            If ex.InnerException IsNot Nothing AndAlso TypeOf (ex.InnerException) Is SoapException Then
                Dim soapEx As SoapException = CType(ex.InnerException, SoapException)
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "SendRequest", ex.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
            End If
            System.Threading.Thread.Sleep(10000)

            Throw
        Catch ex As Exception
            ' Any other exception is logged and, after the same ten-second wait, swallowed, so the
            ' caller sees a normal return.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "SendRequest", ex.Message)
            System.Threading.Thread.Sleep(10000)
        End Try


    End Sub



    Public Sub CancelRequest(ByVal requestType As RequestType)
        ' Sets the flag first, then asks both CSOM and SOAP to stop, since either one may be
        ' running the active request.
        _cancelRequested = True
        CSOM.CancelRequest()

        Soap.CancelRequest()
    End Sub

    Public Function SuspendRequest(ByVal requestType As RequestType) As Guid
        ' Only SOAP takes part in suspension. The returned Guid identifies the suspended work and
        ' has to be passed back to ResumeRequest.
        _suspendRequested = True
        Return Soap.SuspendRequest()
    End Function

    Public Sub ResumeRequest(ByVal id As Guid)
        _suspendRequested = False
        Soap.ResumeRequest(id)
    End Sub

#End Region

#Region " Encoding helpers "

    ''' <summary>
    ''' Backslash-escapes each of \ ; = [ ] ~ &amp; { } and then URL-encodes, also percent-encoding
    ''' dots and underscores. Backslash comes first in the list, so the backslashes added for later
    ''' characters are not escaped again. Example: "a.b_c;d" becomes "a.b_c\;d",
    ''' HttpUtility.UrlEncode gives "a.b_c%5c%3bd", and the last two replacements give
    ''' "a%2eb%5fc%5c%3bd".
    ''' </summary>
    Public Shared Function UrlEncode(ByVal url As String) As String
        Dim encodedUrl As String
        Dim index As Integer
        Dim specialCharacters As String = "\;=[]~&{}"
        For index = 1 To specialCharacters.Length
            url = url.Replace(specialCharacters.Substring(index - 1, 1), "\" & specialCharacters.Substring(index - 1, 1))
        Next
        encodedUrl = HttpUtility.UrlEncode(url)
        encodedUrl = encodedUrl.Replace(".", "%2e")
        encodedUrl = encodedUrl.Replace("_", "%5f")
        Return encodedUrl
    End Function

    ''' <summary>
    ''' Decodes HTML entities and, by default, reinterprets the result as UTF-8. Each character is
    ''' narrowed to one byte and the byte array is decoded as UTF-8, so "Ã©" (U+00C3 U+00A9, bytes
    ''' C3 A9) becomes "é". The first GetBytes/GetChars round trip only produces the character array
    ''' used below.
    ''' </summary>
    Public Shared Function HtmlDecode(ByVal htmlValue As String, Optional ByVal largeCharacterSupportByRom As Boolean = True) As String
        Dim decodedValue As String = HttpUtility.HtmlDecode(htmlValue)
        If largeCharacterSupportByRom Then
            Dim bytes As Byte()
            Dim characters As Char()
            Dim index As Integer
            Try
                bytes = Encoding.UTF8.GetBytes(decodedValue)
                characters = Encoding.UTF8.GetChars(bytes)
                bytes = New Byte(characters.Length - 1) {}
                For index = 0 To characters.Length - 1
                    ' Convert.ToByte throws OverflowException for any character above U+00FF. The
                    ' Catch treats that as text that needs no conversion: it logs and returns the
                    ' entity-decoded value unchanged.
                    bytes(index) = Convert.ToByte(characters(index))
                Next
                decodedValue = Encoding.UTF8.GetString(bytes)
            Catch ex As OverflowException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "HtmlDecode", "OverflowException", "No need of explicit large characters set support since it might have been done already.", ex.Message, htmlValue, ex.StackTrace)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "HtmlDecode", ex.Message)
            End Try
        End If
        Return decodedValue
    End Function

    ''' <summary>
    ''' Tries Uri.UnescapeDataString first and falls back to HttpUtility.UrlDecode, which also turns
    ''' '+' into a space. If both throw, the result is an empty string.
    ''' </summary>
    Public Shared Function UnescapeDataString(ByVal url As String) As String
        Dim unescapedUrl As String = String.Empty
        Try
            unescapedUrl = Uri.UnescapeDataString(url)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "UnescapeDataString", url, ex.Message)
            Try
                unescapedUrl = HttpUtility.UrlDecode(url)
            Catch ex1 As Exception
                unescapedUrl = String.Empty
            End Try
        End Try
        Return unescapedUrl
    End Function

#End Region

#Region " Authentication details "

    ''' <summary>
    ''' Sends an OPTIONS request to the site and loads the version and authentication details from the response headers.
    ''' </summary>
    ''' <param name="targetUrl">The <seealso cref="String" /> which represents the target URL of the site.</param>
    ''' <returns>True when the server version is known.</returns>
    Public Function AuthenticateAndLoadDetails(ByVal targetUrl As String) As Boolean
        ' Sends a bodiless OPTIONS request and hands the response to LoadHeaderDetails, whether it
        ' arrives normally or inside a WebException. The 401 and 403 replies it relies on are
        ' raised as WebException. A WebException without a response leaves all state untouched.
        Dim optionsWebRequest As Net.HttpWebRequest = CType(Net.WebRequest.Create(targetUrl), Net.HttpWebRequest)
        optionsWebRequest.Method = HTTP_METHOD_GET_OPTIONS
        ' ServicePointManager's callback is process-wide, so this affects every HttpWebRequest in
        ' the process, not only this probe.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf AcceptCertificate
        Try
            Dim webResponse As Net.WebResponse = optionsWebRequest.GetResponse()
            LoadHeaderDetails(CType(webResponse, Net.HttpWebResponse))
        Catch ex As Net.WebException
            LoadHeaderDetails(CType(ex.Response, Net.HttpWebResponse))
        End Try
        ' True once any version is known, including one loaded by an earlier probe or by
        ' GetServerVersion.
        Return Not ServerVersion Is Nothing
    End Function

    ''' <summary>
    ''' Accepts a server certificate only when SslPolicyErrors is None, so chain or name mismatches
    ''' still fail the request.
    ''' </summary>
    Private Function AcceptCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal policyErrors As SslPolicyErrors) As Boolean
        Return policyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Reads version and authentication details only from 401 and 403 responses; other statuses
    ''' just log the current mode and type. A 401 sets mode Windows if it is still None and turns
    ''' claims off. A 403 sets mode Forms if it is still None and turns claims on. A version header
    ''' such as "15.0.0.4569" becomes SPVersion(15, 0, 0, 4569).
    ''' </summary>
    Private Sub LoadHeaderDetails(ByVal webResponse As Net.HttpWebResponse)
        Dim serverVersion As String
        Dim serverVersionSegments As String()
        Try
            If Not webResponse Is Nothing Then
                serverVersion = String.Empty
                If webResponse.StatusCode = Net.HttpStatusCode.Unauthorized Then
                    _wwwAuthenticate = webResponse.Headers.Get(AUTHENTICATE_HEADER)
                    serverVersion = webResponse.Headers.Get(VERSION_BODY_TAG)
                    serverVersionSegments = serverVersion.Split("."c)
                    If Not String.IsNullOrEmpty(serverVersion) Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "LoadHeaderDetails", "Server Version", serverVersion.Trim())
                    End If
                    If _authenticationMode = AuthenticationMode.None Then
                        _authenticationMode = AuthenticationMode.Windows
                    End If
                    _authenticationType = GetAuthenticationType()
                    ' If the header is missing or has fewer than four dot-separated parts, the
                    ' split or this constructor throws. The Catch logs it, and the fields assigned
                    ' before the failure keep their new values.
                    _sharepointVersion = New SPVersion(CInt(serverVersionSegments(0)), CInt(serverVersionSegments(1)), CInt(serverVersionSegments(2)), CInt(serverVersionSegments(3)))
                    _doesSiteUsesClaims = False
                    If Not _sharepointVersion Is Nothing Then
                        _sharepointAuthenticationType = _sharepointVersion.Family
                    End If
                ElseIf webResponse.StatusCode = Net.HttpStatusCode.Forbidden Then
                    If _authenticationMode = AuthenticationMode.None Then
                        _authenticationMode = AuthenticationMode.Forms
                    End If
                    ' This branch does not read WWW-Authenticate, so the type comes from whatever
                    ' header value an earlier 401 stored.
                    _authenticationType = GetAuthenticationType()
                    _doesSiteUsesClaims = True
                    serverVersion = webResponse.Headers.Get(VERSION_BODY_TAG)
                    If Not String.IsNullOrEmpty(serverVersion) Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "LoadHeaderDetails.", "Server Version", serverVersion)
                    End If
                    serverVersionSegments = serverVersion.Split("."c)
                    If Not String.IsNullOrEmpty(webResponse.Headers.Get(AUTHENTICATE_HEADER)) Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "LoadHeaderDetails", "Authentication Type", _authenticationType.ToString())
                    End If
                    _sharepointVersion = New SPVersion(CInt(serverVersionSegments(0)), CInt(serverVersionSegments(1)), CInt(serverVersionSegments(2)), CInt(serverVersionSegments(3)))
                End If
                ' Copies the version family into the field that drives SendRequest routing; this
                ' is skipped when no version was parsed.
                If Not _sharepointVersion Is Nothing Then
                    _sharepointAuthenticationType = _sharepointVersion.Family
                End If
            End If
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "LoadHeaderDetails", "Authentication Mode", _authenticationMode.ToString())
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "LoadHeaderDetails", "Authentication Type", _authenticationType.ToString())
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "LoadHeaderDetails", ex.Message)
        Finally
            ' The response is closed on every path, including the WebException path from the
            ' probe.
            If Not webResponse Is Nothing Then
                webResponse.Close()
                webResponse = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Picks the first scheme that matches by case-insensitive substring, in the order Negotiate,
    ''' NTLM, Basic, Digest, so "Negotiate, NTLM" yields Negotiate.
    ''' </summary>
    Private Function GetAuthenticationType() As WindowsAuthenticationType
        Dim detectedType As WindowsAuthenticationType = WindowsAuthenticationType.Unknown
        If Not String.IsNullOrEmpty(WWWAuthenticate) Then
            If _wwwAuthenticate.IndexOf("Negotiate", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                detectedType = WindowsAuthenticationType.Negotiate
            ElseIf _wwwAuthenticate.IndexOf("NTLM", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                detectedType = WindowsAuthenticationType.Ntlm
            ElseIf _wwwAuthenticate.IndexOf("Basic", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                detectedType = WindowsAuthenticationType.Basic
            ElseIf _wwwAuthenticate.IndexOf("Digest", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                detectedType = WindowsAuthenticationType.Digest
            Else
                detectedType = WindowsAuthenticationType.Unknown
            End If
            Return detectedType
        End If
    End Function

#End Region

#Region " Request manager properties "

    Private _credentials As Net.ICredentials
    Private _isFormsAuthAcceptable As Boolean = False

    ''' <summary>
    ''' Gets the boolean value indicating is Forms Authentication accepted or not.
    ''' </summary>
    ''' <value>Boolean.</value>
    ''' <returns>Boolean value.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsFormsAuthAccepted() As Boolean
        Get
            ' Follows the current mode, which the setter or LoadHeaderDetails may change.
            ' IncludeFormsAuthAcceptedHeader instead reflects only what the constructor decided.
            Return _authenticationMode = AuthenticationMode.Forms
        End Get
    End Property

    ''' <summary>
    ''' Gets the boolean value indicating is Forms Authentication need to be included in the header or not.
    ''' </summary>
    ''' <returns>Boolean.</returns>
    Public ReadOnly Property IncludeFormsAuthAcceptedHeader() As Boolean
        Get
            ' Decides whether AssociateCredentialConfiguration sends "t" or "f" in the
            ' forms-accepted header.
            Return _isFormsAuthAcceptable
        End Get
    End Property

    ''' <summary>
    ''' Gets the authentication type for the site.
    ''' </summary>
    ''' <value>Enum.</value>
    ''' <returns>WindowsAuthenticationType.</returns>
    Public ReadOnly Property AuthenticationType() As WindowsAuthenticationType
        Get
            Return _authenticationType
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the authentication mode.
    ''' </summary>
    ''' <value>Enum.</value>
    ''' <returns>Enum.</returns>
    Public Property AuthenticationMode() As AuthenticationMode
        Get
            Return _authenticationMode
        End Get
        Set(value As AuthenticationMode)
            ' Changing the mode after connecting alters how AssociateCredentialConfiguration and
            ' CreateWebRequest treat later requests; it does not re-run authentication.
            _authenticationMode = value
        End Set
    End Property

    Public ReadOnly Property IsClaims() As Boolean
        Get
            Return Me._isClaims
        End Get
    End Property

    ''' <summary>
    ''' Gets the value of www-authenticate header.
    ''' </summary>
    ''' <value>String.</value>
    ''' <returns>String.</returns>
    Public ReadOnly Property WWWAuthenticate() As String
        Get
            Return _wwwAuthenticate
        End Get
    End Property

    ''' <summary>
    ''' Gets the server version of target site.
    ''' </summary>
    Public ReadOnly Property ServerVersion() As SPVersion
        Get
            Return _sharepointVersion
        End Get
    End Property

    ''' <summary>
    ''' Gets the credentials associated with the request.
    ''' </summary>
    ''' <value></value>
    ''' <returns>The <see cref="System.Net.ICredentials" /> associated with this request.
    ''' </returns>
    Public ReadOnly Property Credentials() As ICredentials
        Get
            Return _credentials
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the jar used by all later requests. The HttpWebRequest overload of
    ''' AssociateCredentialConfiguration throws when this is Nothing for 2007 sites or claims-based
    ''' forms sites.
    ''' </summary>
    Public Property CookieContainer As CookieContainer
        Get
            Return _cookieContainer
        End Get
        Set(value As CookieContainer)
            _cookieContainer = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the provider of the request manager
    ''' </summary>
    ''' <value></value>
    ''' <returns>The <see cref="StsProvider" /> associated with this request.
    ''' </returns>
    Public ReadOnly Property Provider() As StsProvider
        Get
            Return _provider
        End Get
    End Property

    ''' <summary>
    ''' Gets the CSOM request manager related to this HTTPRequestManager
    ''' </summary>
    ''' <value></value>
    ''' <returns>The <see cref="CSOMRequestManager" /> object.
    ''' </returns>
    Public ReadOnly Property CSOM() As CSOMRequestManager
        Get
            Return _remoteManagerCsom
        End Get
    End Property


    ''' <summary>
    ''' Gets the RPC request manager related to this HTTPRequestManager
    ''' </summary>
    ''' <value></value>
    ''' <returns>The <see cref="RpcRequestManager" /> object.
    ''' </returns>
    Public ReadOnly Property Rpc() As RpcRequestManager
        Get
            Return _remoteManagerRpc
        End Get
    End Property

    ''' <summary>
    ''' Gets the Soap request manager related to this HTTPRequestManager
    ''' </summary>
    ''' <value></value>
    ''' <returns>The <see cref="SoapRequestManager" /> object.
    ''' </returns>
    Public ReadOnly Property Soap() As SoapRequestManager
        Get
            Return _remoteManagerSoap

        End Get
    End Property

    Public ReadOnly Property Rest As RestRequestManager
        Get
            Return _remoteManagerRest
        End Get
    End Property

    Private _connectionType As ConnectionType = ConnectionType.ConectedThroughProduct

    ''' <summary>
    ''' This property specifies whether SharePoint object is loaded from the application or web
    ''' </summary>
    ''' <value>ConnectionType ( <see cref="ConnectionType" /> ) </value>
    ''' <returns>ConnectionType ( <see cref="ConnectionType" /> ) </returns>
    Public Property ConnectionType As ConnectionType
        Get
            Return _connectionType
        End Get
        Set(value As ConnectionType)
            _connectionType = value
        End Set
    End Property


#End Region

#Region " Request Cancel "

    ''' <summary>
    ''' Set by CancelRequest and cleared at the start of each SendRequest.
    ''' </summary>
    Public ReadOnly Property CancelRequested As Boolean
        Get
            Return _cancelRequested
        End Get
    End Property

#End Region

#Region " Suspend Request "

    Private _suspendRequested As Boolean = False

#End Region

#Region " Rest Request "

    ''' <summary>
    ''' Set by SuspendRequest, and cleared by ResumeRequest and at the start of each SendRequest.
    ''' </summary>
    Public ReadOnly Property SuspendRequested As Boolean
        Get
            Return _suspendRequested
        End Get
    End Property

#End Region

#Region " UseCsomApi "

    Private _useCsomApi As Boolean = True

    ''' <summary>
    ''' Gives a <see langword="boolean" /> value indicating whether CSOM is used for Connect, GetList
    ''' operations, etc., Setting <c>UseCsomApi</c> to <see langword="true" /> activates
    ''' the CSOM methodology. Upon <see langword="false" />, CSOM is deactivated and the legacy behaviour is restored.
    ''' </summary>
    ''' <remarks>Default value is <see langword="true" />.</remarks>
    ''' <example>
    ''' The following code demonstrates how UseCsomApi is used while Connect operation:
    ''' <code>
    ''' <![CDATA[
    ''' SPRemoteManager.RemoteManager = New System.Net.NetworkCredential("userName", "password", "domain")
    ''' SPRemoteManager.RemoteManager.UseCsomApi = True
    ''' Dim WSO As SPWeb = SPRemoteManager.RemoteManager.Connect("sharepointUri", fileUrl)
    ''' ]]>
    ''' </code>
    ''' </example>
    Public Property UseCsomApi() As Boolean
        Get
            Return _useCsomApi
        End Get
        Set(value As Boolean)
            _useCsomApi = value
            ' Each change is logged. The constructors log the value before any caller can set it.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), NameOf(UseCsomApi), If(_useCsomApi, "Enabled", "Disabled"))
        End Set
    End Property

#End Region

#Region " ListViewThresholdLookup "

    Private _listViewLookupThreshold As Integer = 6

    ''' <summary>
    ''' Gives a <see langword="integer" />  number indicating how many number of lookup filters can be applied for merging. Default value is 6
    ''' </summary>
    ''' <remarks>Default value is 6.</remarks>
    Public Property ListViewLookupThreshold() As Integer
        Get
            Return _listViewLookupThreshold
        End Get
        Set(value As Integer)
            _listViewLookupThreshold = value
        End Set
    End Property

#End Region

#Region " List View threshold "

    Private _allowThresholdCheck As Boolean = False

    ''' <summary>
    ''' Gives a <see langword="boolean" />  property indicating whether Lookup oversized validation is enabled
    ''' </summary>
    ''' <remarks>Default value is False.</remarks>
    Public Property AllowThresholdSafeExecution() As Boolean
        Get
            Return _allowThresholdCheck
        End Get
        Set(value As Boolean)
            _allowThresholdCheck = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Copied into each request built by CreateWebRequest. With False, an upload body is not
    ''' buffered by the request, so UploadDocument sets ContentLength before opening the request
    ''' stream.
    ''' </summary>
    Private _allowWriteStreamBuffering As Boolean = False

#Region " Write Stream Buffering "

    ''' <summary>
    ''' Gets the AllowWriteStreamBuffering boolean value.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean: specifies whether AllowWriteStreamBuffering is applied for http request and response</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AllowWriteStreamBuffering() As Boolean
        Get
            Return _allowWriteStreamBuffering
        End Get
    End Property

#End Region

#Region " VersionFamily "

    ''' <summary>
    ''' Gets the Version family of the connected sharepoint client.
    ''' </summary>
    ''' <returns>SPVersionFamily object</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property VersionFamily() As SPVersionFamily
        Get
            ' Returns the family stored in _sharepointAuthenticationType, which is SharePoint2003
            ' until a version has been detected.
            Return _sharepointAuthenticationType
        End Get
    End Property


#End Region

#Region " SharepointType "

    ''' <summary>
    ''' Gets whether the connected site is SharePoint Online or on-premise.
    ''' </summary>
    ''' <returns>SharePointType value</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SharepointType() As SharePointType
        Get
            Return _sharePointType
        End Get
    End Property

#End Region

#Region " get Form Digest "

    ''' <summary>
    ''' Gets the form digest for the current web.
    ''' </summary>
    ''' <remarks></remarks>

    Public ReadOnly Property XRequestDigest As String
        Get
            Return _xRequestDigest
        End Get
    End Property

    ''' <summary>
    ''' Shared across all instances: GetFormDigest on any manager resets it, and every running timer
    ''' increments it.
    ''' </summary>
    Private Shared _counter As Integer = 0

    Public ReadOnly Property IsRequestDigestExpired() As Boolean
        Get
            ' Counts elapsed one-minute ticks, so the digest is reported as expired about 30
            ' minutes after the last GetFormDigest.
            If _counter >= 30 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives a form digest for the current web
    ''' </summary>
    ''' <param name="WebUrl">The <seealso cref="String" /> which represents the WebUrl.</param>    
    ''' <remarks></remarks>

    Public Sub GetFormDigest(ByVal webUrl As String)

        ' The counter is reset and the timer started before the request is sent, so even a failed
        ' request restarts the expiry clock.
        _counter = 0

        _timer = New Timers.Timer(60000)
        AddHandler _timer.Elapsed, AddressOf Handler
        _timer.Enabled = True

        Dim containerUri As Uri = New Uri(String.Format("{0}/_api/contextinfo", webUrl))
        Dim formHttpWebRequest As HttpWebRequest = WebRequest.Create(containerUri)

        formHttpWebRequest.Credentials = Me.Credentials
        formHttpWebRequest.CookieContainer = Me.CookieContainer
        ' Proxy is dereferenced directly, so this assumes WebRequest.Create returned a request
        ' that has a proxy.
        formHttpWebRequest.Proxy.Credentials = Me.Credentials
        formHttpWebRequest.Method = "POST"
        formHttpWebRequest.ContentLength = 0
        Dim formWebResponse As HttpWebResponse = formHttpWebRequest.GetResponse()

        Dim xDoc As XDocument = XDocument.Load(formWebResponse.GetResponseStream)

        Dim ns1 As XNamespace = "http://schemas.microsoft.com/ado/2007/08/dataservices"
        ' The VB .Value axis property returns the text of the first FormDigestValue element in the
        ' data-services namespace, or Nothing if there is none; XRequestDigest then exposes it.
        _xRequestDigest = xDoc.Descendants(ns1 + "FormDigestValue").Value

    End Sub

#End Region
#Region "SoapAssociation"

    ''' <summary>
    ''' In Forms mode the request first gets an empty jar and the forms-accepted header, "t" or "f"
    ''' according to IncludeFormsAuthAcceptedHeader. 2007 sites and claims sites must then use the
    ''' shared jar, and a missing jar throws RemotingException. Outside Forms mode the header is
    ''' "f", and the shared jar is attached when there is one.
    ''' </summary>
    Public Sub AssociateCredentialConfiguration(ByVal httpWebRequest As HttpWebRequest)
        If Me.AuthenticationMode = AuthenticationMode.Forms Then
            httpWebRequest.CookieContainer = New Net.CookieContainer
            If Me.IncludeFormsAuthAcceptedHeader Then
                httpWebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "t")
            Else
                httpWebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
            End If

            ' Forms requests that meet neither condition keep the empty jar assigned above, so the
            ' shared cookies are not sent for them.
            If Me.VersionFamily = SPVersionFamily.SharePoint2007 OrElse (Me._isClaims = True AndAlso Me._doesSiteUsesClaims) Then
                If Me.CookieContainer IsNot Nothing Then
                    httpWebRequest.CookieContainer = _cookieContainer
                Else
                    Throw New RemotingException("The server could not sign you in." & vbCrLf & "Make sure your user name and password are correct or if you have persistent session and then try again.")
                End If
            End If
        Else
            httpWebRequest.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", "f")
            If _cookieContainer IsNot Nothing Then
                httpWebRequest.CookieContainer = _cookieContainer
            End If
        End If
    End Sub
#End Region
#Region " Soap Association "

    ''' <summary>
    ''' Associate the cookie value to soaphttp headers
    ''' </summary>
    ''' <param name="oclientProtocol"></param>
    ''' <param name="oUrl"></param>
    ''' <remarks></remarks>
    Public Sub AssociateCredentialConfiguration(ByVal oclientProtocol As SoapHttpClientProtocol, ByVal oUrl As String)
        ' Applies the session to a SOAP proxy. In Forms mode a federated provider must already
        ' have a jar, while other providers build one on first use through GetCookie. Windows mode
        ' just shares the jar when one exists.
        Dim oClientRequest As SoapHttpClientProtocol = oclientProtocol
        If Me.AuthenticationMode = AuthenticationMode.Forms Then
            Dim targetUrl As String = oUrl
            Dim oHttpConfiguration As IHttpWebRequestConfiguration = Nothing
            If TypeOf (oClientRequest) Is IHttpWebRequestConfiguration Then
                oHttpConfiguration = CType(oClientRequest, IHttpWebRequestConfiguration)
            End If
            ' Only proxies that implement IHttpWebRequestConfiguration learn whether to send the
            ' forms-accepted header.
            If oHttpConfiguration IsNot Nothing Then
                oHttpConfiguration.IncludeFormsAuthAcceptedHeader = IncludeFormsAuthAcceptedHeader
            End If

            Try
                If _provider = StsProvider.Federated Then
                    If Me.CookieContainer IsNot Nothing Then
                        oClientRequest.CookieContainer = _cookieContainer
                    Else
                        ' This throw is caught by the Catch below and only logged, so the proxy is
                        ' left without cookies instead of the call failing.
                        Throw New RemotingException("The server could not sign you in." & vbCrLf & "Make sure your user name and password are correct or if you have persistent session and then try again. ")
                    End If

                Else
                    If _cookieContainer Is Nothing Then
                        ' The jar is created even when GetCookie returns Nothing, so the forms
                        ' login runs at most once per manager and later calls reuse a possibly
                        ' empty jar.
                        Dim cookie As Net.Cookie = GetCookie(targetUrl)
                        _cookieContainer = New CookieContainer
                        If Not cookie Is Nothing Then
                            _cookieContainer.Add(cookie)
                        End If
                    End If
                    If Me.CookieContainer IsNot Nothing Then
                        oClientRequest.CookieContainer = _cookieContainer
                    Else
                        Throw New RemotingException("The server could not sign you in." & vbCrLf & "Make sure your user name and password are correct or if you have persistent session and then try again (Non - SSO).")
                    End If
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "AssociateCredentialCookie", "Preparing query, viewfields and viewattributes ", "Assigning cookies", ex.Message)
            End Try
        Else
            ' Windows mode attaches the jar from GetISAAuthenticatedCookie or federated sign-in,
            ' if one exists.
            If _cookieContainer IsNot Nothing Then
                oClientRequest.CookieContainer = _cookieContainer
            End If
        End If
    End Sub
#End Region

#Region " other Methods "

    ''' <summary>
    ''' Decode the SAML token into xml
    ''' </summary>
    ''' <param name="bytes">The binary data from the soap envelope</param>
    ''' <returns></returns>
    Private Function DecodeSAMLTokenInBinarySecretSecurityToken(ByVal bytes As Byte()) As String
        ' Reads the bytes as text XML with maximum reader quotas. It returns the root element's
        ' text only when that element is named SP; any other root, or Nothing input, gives
        ' Nothing. Malformed XML throws to the caller.
        Dim samlEncodedLoginToken As String = Nothing
        If (bytes IsNot Nothing) Then
            Using bytereader As XmlDictionaryReader = XmlDictionaryReader.CreateTextReader(bytes, XmlDictionaryReaderQuotas.Max)
                Using xmlReader As XmlReader = XmlDictionaryReader.CreateDictionaryReader(bytereader)
                    If xmlReader.IsStartElement("SP") Then
                        samlEncodedLoginToken = xmlReader.ReadElementContentAsString

                    End If
                End Using
            End Using
        End If
        Return samlEncodedLoginToken
    End Function
    ''' <summary>
    ''' Gets the .aspxauth forms cookie.
    ''' </summary>
    ''' <returns>The cookie</returns>
    Private Function GetCookie(ByVal targetUrl As String) As Net.Cookie
        ' Signs in through the site's authentication.asmx service and returns the cookie it
        ' issues, but only in Forms mode with the Default provider and a non-blank user name;
        ' otherwise it returns Nothing. Failures are logged and also give Nothing. _credentials
        ' must hold a NetworkCredential for the cast.
        Dim authenticator As Pelvera.SharePoint.Remoting.AuthenticationManagement.Authentication = Nothing
        Dim userCredential As NetworkCredential = CType(_credentials, NetworkCredential)

        If AuthenticationMode = AuthenticationManagement.AuthenticationMode.Forms AndAlso _provider = StsProvider.Default AndAlso Not String.IsNullOrWhiteSpace(userCredential.UserName) Then
            ' Result variable to store the current user's cookie
            Dim cookie As Net.Cookie
            Dim cookies As CookieCollection
            Dim result As Pelvera.SharePoint.Remoting.AuthenticationManagement.LoginResult
            Dim formAuth As AuthenticationMode
            Dim targetCookieContainer As Net.CookieContainer
            cookie = Nothing
            cookies = Nothing
            Try
                _loginUrl = targetUrl
                authenticator = New Pelvera.SharePoint.Remoting.AuthenticationManagement.Authentication()
                'get the authentication URI from the the Remoting URI
                authenticator.Url = GetManagementUrl(targetUrl, SPWebServiceManagementName.Authentication)
                ' The authenticator gets its own empty jar, so the issued cookie is read from
                ' there and not from the shared jar.
                authenticator.Credentials = _credentials
                authenticator.CookieContainer = New Net.CookieContainer
                formAuth = CType(authenticator.Mode(), AuthenticationMode)

                ' On NoError, the cookie named in the login result is looked up among those the
                ' authenticator's jar holds for targetUrl.
                result = authenticator.Login(userCredential.UserName, userCredential.Password)
                If result.ErrorCode = Remoting.AuthenticationManagement.LoginErrorCode.NoError Then

                    targetCookieContainer = authenticator.CookieContainer
                    cookies = targetCookieContainer.GetCookies(New Uri(targetUrl))
                    cookie = cookies(result.CookieName)
                    Try
                        ' If that cookie is missing, the exception from .Expired is swallowed here
                        ' and Nothing is returned; an expired cookie is logged but still returned.
                        If cookie.Expired Then
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetCookie", "Cookie Expired")
                        End If
                    Catch ex As Exception

                    End Try

                Else
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetCookie", "Unable to retrieve cookie", result.ErrorCode)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetCookie", ex.Message)
            Finally
                ' The SOAP authenticator is disposed on every path.
                If authenticator IsNot Nothing Then
                    authenticator.Dispose()
                    authenticator = Nothing
                End If
            End Try
            Return cookie
        End If
        Return Nothing
    End Function
#End Region


#Region " Connect "

    ''' <summary>
    ''' Connects to the SharePoint site at the given URL.
    ''' </summary>
    ''' <param name="url">The <seealso cref="String" /> which represents the server instance to be connected.</param>
    ''' <param name="fileUrl">The <seealso cref="String" /> which represents the file instance to be connected.</param>
    ''' <remarks>A function which returns SPWeb.</remarks>
    Public Function Connect(ByVal url As String, Optional ByRef fileUrl As String = "", Optional ByVal updater As ProcessStatusUpdater = Nothing) As SPWeb
        ' Connects to the site that holds url. It reduces the URL to its authority, probes the
        ' version and authentication, obtains cookies for the detected mode, and loads the web
        ' through SOAP for 2003/2007 or through CSOM for newer families. fileUrl receives the part
        ' of url after the web's own URL. A 403 failure triggers one context refresh and retry.
        Dim webUrl As String = Nothing
        Dim errorMessage As String = String.Empty
        Dim webExceptionStatus As Net.WebExceptionStatus = Net.WebExceptionStatus.Success
        Dim targetUri As Uri
        Dim targetUrl As String
        Dim versionInfo As SPVersion = Nothing
        Dim woInstance As SPWeb = Nothing
        Try
            ' fileUrl is cleared first, so a failed or cancelled call does not hand back a stale
            ' value.
            fileUrl = String.Empty
            _authentication = New AutoResetEvent(False)
            _pendingItems = True
            Me._initialURL = url
            Try
                url = HttpUtility.UrlDecode(url)
                targetUri = New Uri(url)
                targetUrl = targetUri.GetLeftPart(UriPartial.Authority)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", url, ex.Message)
                targetUrl = url
            End Try

            ' Cancellation is checked between stages through the updater. Returning Nothing here
            ' still runs the Finally.
            If updater IsNot Nothing AndAlso updater.IsCancelRequested Then
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", "User aborted the connection process")
                Return Nothing
            End If

            Try
                AuthenticateAndLoadDetails(targetUrl)
                ' Windows-mode, non-federated connections without a jar try to pick up a cookie
                ' from an authenticated HEAD request. Failures in this block are only logged.
                If _provider <> StsProvider.Federated AndAlso _authenticationMode = AuthenticationMode.Windows AndAlso _cookieContainer Is Nothing Then
                    _cookieContainer = GetISAAuthenticatedCookie(targetUrl)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", "GetISAAuthenticatedCookie", ex.Message)
                ' Continue to GetServerVersion
            End Try


            ' If the probe produced no version, the build-version file is tried next.
            ' GetServerVersion falls back to the probe itself on a WebException.
            If ServerVersion Is Nothing Then
                GetServerVersion(targetUrl)
            End If

            If ServerVersion IsNot Nothing Then
                versionInfo = ServerVersion
                _sharepointAuthenticationType = ServerVersion.Family
                ' 2003 and 2007 load the web through SOAP; all other families go through CSOM.
                If _sharepointAuthenticationType = SPVersionFamily.SharePoint2003 OrElse _sharepointAuthenticationType = SPVersionFamily.SharePoint2007 Then
                    ' Federated claims sites first try cookies cached for the full URL, then an
                    ' interactive sign-in against the authority using the shared window. The jar
                    ' is built only when cookies come back.
                    Dim isClaimsAndFederated As Boolean = Me._doesSiteUsesClaims AndAlso _provider = StsProvider.Federated
                    If isClaimsAndFederated Then
                        If _cookieContainer Is Nothing Then
                            Dim cookies As CookieCollection = Nothing
                            If Not String.IsNullOrEmpty(url) Then
                                cookies = ClaimClientContext.GetAuthenticatedCookies(url)
                            End If
                            If cookies Is Nothing Then
                                cookies = ClaimClientContext.GetAuthenticatedCookies(targetUrl, url, Me._sharedWindow, False)
                            End If
                            If Not cookies Is Nothing Then
                                _cookieContainer = New Net.CookieContainer
                                _cookieContainer.Add(cookies)
                            End If
                        End If
                    End If

                    ' For 2003/2007 the Boolean result is not used; webUrl is taken as filled
                    ' through the ByRef argument and passed to the SOAP web loader.
                    Soap.GetWebUrlFromUrl(targetUrl, url, webUrl)

                    If updater IsNot Nothing AndAlso updater.IsCancelRequested Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect-sp07", "User aborted the connect process")
                        Return Nothing
                    End If

                    ' This path leaves fileUrl empty.
                    woInstance = Soap.GetRemoteWeb(webUrl, versionInfo)
                Else
                    ' Same cookie acquisition as in the 2003/2007 branch.
                    If Me._doesSiteUsesClaims AndAlso _provider = StsProvider.Federated Then
                        If _cookieContainer Is Nothing Then
                            Dim cookies As CookieCollection = Nothing
                            If Not String.IsNullOrEmpty(url) Then
                                cookies = ClaimClientContext.GetAuthenticatedCookies(url)
                            End If
                            If cookies Is Nothing Then
                                cookies = ClaimClientContext.GetAuthenticatedCookies(targetUrl, url, Me._sharedWindow, False)
                            End If
                            If Not cookies Is Nothing Then
                                _cookieContainer = New Net.CookieContainer
                                _cookieContainer.Add(cookies)
                            End If
                        End If
                    Else
                        If _authenticationMode = AuthenticationMode.Forms Then
                            ' Forms sites with claims sign in once through HyperlinkGenerator,
                            ' which supplies the jar. For plain forms sites, no jar is built here.
                            If Me._isClaims AndAlso _hyperlinker Is Nothing Then
                                Dim userCredential As NetworkCredential = CType(_credentials, NetworkCredential)
                                _hyperlinker = New HyperlinkGenerator(targetUrl, userCredential.UserName, userCredential.Password)
                                _cookieContainer = _hyperlinker.CookieContainer
                            End If
                        End If
                    End If

                    If updater IsNot Nothing AndAlso updater.IsCancelRequested Then
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", "User aborted the connection process")
                        Return Nothing
                    End If
                    Dim isExist As Boolean
                    ' When the SOAP lookup succeeds and fills webUrl, CSOM loads that web;
                    ' otherwise CSOM tries the original URL.
                    isExist = Soap.GetWebUrlFromUrl(targetUrl, url, webUrl)
                    If isExist Then
                        If webUrl Is Nothing Then
                            woInstance = CSOM.GetWeb(url)
                        Else
                            woInstance = CSOM.GetWeb(webUrl)
                        End If
                    Else
                        woInstance = CSOM.GetWeb(url)
                    End If
                    If woInstance IsNot Nothing Then
                        fileUrl = url.Replace(woInstance.Url, "")

                    End If
                End If
            Else
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", "Unable to get server version", url, fileUrl)
                ' Having no version after both probes is fatal and is reported through the Catch
                ' below.
                Throw New Exception("Could not connect to the SharePoint site.")
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", ex.Message, url, fileUrl)
            errorMessage = ex.Message
            ' Keeps only the second piece after splitting on "--->", so "Outer--->Inner" gives
            ' "Inner".
            If errorMessage.Contains("--->") Then
                errorMessage = errorMessage.Split(New String() {"--->"}, StringSplitOptions.RemoveEmptyEntries)(1)
            End If

            ' A 403 message is retried once per instance. _debug is cleared, federated cookies and
            ' the client context are refreshed, and Connect recurses with the same arguments.
            If String.Equals(errorMessage, "The remote server returned an error: (403) Forbidden.", StringComparison.InvariantCultureIgnoreCase) AndAlso _debug Then
                _debug = False
                RefreshContext()
                Return Me.Connect(url, fileUrl, updater)
            End If
            Throw New Exception(errorMessage)
        Finally
            ' Each call's Finally disposes _authentication. The recursive retry has already
            ' replaced the field with its own event.
            _authentication.Dispose()

        End Try

        'server version
        Try
            ' Only the 2013 family is checked. A web whose major version is above 15, such as 16,
            ' is marked SharePoint Online, and 15 stays on-premise. A Nothing web makes this
            ' throw, which is only logged.
            If _sharepointAuthenticationType = SPVersionFamily.SharePoint2013 Then
                If woInstance.Version.Major > 15 Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", "SharePoint Online")
                    _sharePointType = SharePointType.SharePointOnline
                Else
                    _sharePointType = SharePointType.SharePointOnPremise
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect", "SharePoint On-premise")
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "Connect - Online check", ex.Message, url, fileUrl)
        End Try

        Return woInstance
    End Function

#End Region

#Region " GetISAAuthenticatedCookie "

    ''' <summary>
    ''' Sends a HEAD request with credentials registered for the scheme detected from
    ''' WWW-Authenticate. It turns the first Set-Cookie value into a jar scoped to the site root,
    ''' and reads a 401 or 403 reply the same way. It returns Nothing when no cookie is found or
    ''' anything fails.
    ''' </summary>
    Private Function GetISAAuthenticatedCookie(ByVal siteUrl As String) As Net.CookieContainer
        Dim credentialCache As Net.CredentialCache
        Dim isaCookieContainer As Net.CookieContainer = Nothing
        Dim httpWebRequest As Net.HttpWebRequest
        Dim webResponse As Net.HttpWebResponse

        Dim userAgent As String = String.Empty
        httpWebRequest = Nothing
        webResponse = Nothing
        credentialCache = Nothing
        Try
            credentialCache = New Net.CredentialCache()
            httpWebRequest = CType(Net.WebRequest.Create(siteUrl), Net.HttpWebRequest)
            Select Case Me.AuthenticationType
                Case WindowsAuthenticationType.Negotiate
                    userAgent = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductName & "/" & Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductVersion
                    credentialCache.Add(New Uri(siteUrl), "Negotiate", DirectCast(_credentials, NetworkCredential))
                    httpWebRequest.Credentials = credentialCache
                    ' Negotiate, Basic and Digest pre-authenticate, and NTLM leaves
                    ' PreAuthenticate off. NTLM and Negotiate allow authenticated connection
                    ' sharing.
                    httpWebRequest.PreAuthenticate = True
                    httpWebRequest.UnsafeAuthenticatedConnectionSharing = True
                Case WindowsAuthenticationType.Basic
                    userAgent = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductName & "/" & Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductVersion
                    credentialCache.Add(New Uri(siteUrl), "Basic", DirectCast(_credentials, NetworkCredential))
                    httpWebRequest.Credentials = credentialCache
                    httpWebRequest.PreAuthenticate = True
                Case WindowsAuthenticationType.Ntlm
                    userAgent = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductName & "/" & Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductVersion
                    credentialCache.Add(New Uri(siteUrl), "NTLM", DirectCast(_credentials, NetworkCredential))
                    httpWebRequest.Credentials = credentialCache
                    httpWebRequest.PreAuthenticate = False
                    httpWebRequest.UnsafeAuthenticatedConnectionSharing = True
                Case WindowsAuthenticationType.Digest
                    userAgent = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductName & "/" & Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductVersion
                    credentialCache.Add(New Uri(siteUrl), "Digest", DirectCast(_credentials, NetworkCredential))
                    httpWebRequest.Credentials = credentialCache
                    httpWebRequest.PreAuthenticate = True
                Case Else
                    httpWebRequest.Credentials = _credentials
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", "No pre-authentication authentication type")
            End Select

            httpWebRequest.Method = "HEAD"
            ' 1800000 ms is 30 minutes, the same long timeout used by the other requests in this
            ' class.
            httpWebRequest.Timeout = 1800000

            webResponse = CType(httpWebRequest.GetResponse(), Net.HttpWebResponse)

            Dim _RequestedTargetUri As New Uri(siteUrl)
            Dim _RequestedTargetRootUri As New Uri(_RequestedTargetUri, "/")

            If Not webResponse.Headers("Set-Cookie") Is Nothing Then
                Dim cookie As String = webResponse.Headers.Get("Set-Cookie")
                If Not String.IsNullOrEmpty(cookie) Then
                    Try
                        ' The name is the text before the first '='. A cookie whose decoded name
                        ' equals siteUrl & "/Discovery" is not stored.
                        Dim cookieName As String = cookie.Substring(0, cookie.IndexOf("="))
                        If Not String.Equals(siteUrl & "/Discovery", HttpUtility.UrlDecode(cookieName), StringComparison.InvariantCultureIgnoreCase) Then
                            isaCookieContainer = New CookieContainer()
                            ' Only the name=value pair is kept, so "Session=abc; path=/; HttpOnly"
                            ' becomes "Session=abc". When several cookies arrive in one combined
                            ' header, only the first survives this split.
                            cookie = cookie.Split(New Char() {";"c})(0)
                            isaCookieContainer.SetCookies(_RequestedTargetRootUri, cookie)
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", ex.Message)
                    End Try

                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", cookie)
                Else
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", "Unable to get header Set-Cookie")
                End If
            End If
        Catch ex As Net.WebException
            If Not ex.Response Is Nothing Then
                Try
                    webResponse = CType(ex.Response, Net.HttpWebResponse)
                    If Not webResponse Is Nothing Then
                        ' Challenge replies are read for a cookie in the same way, but without the
                        ' Discovery filter.
                        If webResponse.StatusCode = Net.HttpStatusCode.Unauthorized OrElse webResponse.StatusCode = Net.HttpStatusCode.Forbidden Then

                            Dim _RequestedTargetUri As New Uri(siteUrl)
                            Dim _RequestedTargetRootUri As New Uri(_RequestedTargetUri, "/")

                            If Not webResponse.Headers("Set-Cookie") Is Nothing Then
                                Dim cookie As String = webResponse.Headers.Get("Set-Cookie")
                                If Not String.IsNullOrEmpty(cookie) Then
                                    Try
                                        isaCookieContainer = New CookieContainer()
                                        cookie = cookie.Split(New Char() {";"c})(0)
                                        isaCookieContainer.SetCookies(_RequestedTargetRootUri, cookie)
                                    Catch ex1 As Exception
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", ex1.Message)
                                    End Try
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", cookie)
                                Else
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", "Unable to get header Set-Cookie")
                                End If
                            End If
                        End If
                    End If
                Catch ex1 As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", "On processing error response", ex1.Message)
                End Try
            Else
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", "Error response is null", ex.Message)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetISAAuthentiatedCookie", ex.Message)
        Finally
            If Not webResponse Is Nothing Then
                webResponse.Close()
                webResponse = Nothing
            End If
        End Try

        Return isaCookieContainer
    End Function

#End Region

#Region " RefreshContext "

    ''' <summary>
    ''' Works only for the Federated provider. It repeats the interactive sign-in against the URL
    ''' from the last Connect (final argument True, where Connect passes False), replaces the jar
    ''' when cookies come back, and rebuilds the CSOM context for the same URL. _clientContext must
    ''' already exist, because its Url is read.
    ''' </summary>
    Public Sub RefreshContext()
        Dim cookies As CookieCollection
        Dim targetUrl As String
        If _provider = StsProvider.Federated Then
            cookies = Nothing
            cookies = ClaimClientContext.GetAuthenticatedCookies(Me._initialURL, Me._initialURL, Me._sharedWindow, True)
            If cookies IsNot Nothing Then
                _cookieContainer = New CookieContainer
                _cookieContainer.Add(cookies)
            End If

            targetUrl = _clientContext.Url
            _clientContext = Me.CSOM.CreateClient(targetUrl)
        End If
    End Sub

#End Region

#Region " Download Document "

    ''' <summary>
    ''' Download file content based on the URL specified.
    ''' </summary>
    ''' <param name="FileUrl">The <seealso cref="String" /> which represents the file URL</param>
    ''' <returns>A <seealso cref="System.IO.Stream" /> holding the file content.</returns>
    Public Function DownloadDocument(ByVal siteUrl As String, ByVal FileUrl As String, Optional ByVal writer As System.IO.BinaryWriter = Nothing) As System.IO.Stream
        ' Downloads fileUrl with a request from CreateWebRequest. It either streams the body to
        ' writer in 4 KB chunks or copies it into a MemoryStream rewound to position 0; with a
        ' writer, the returned stream stays empty. Errors are logged, not thrown, so callers get
        ' an empty or partial stream rather than an exception.
        Dim _responseStream As System.IO.Stream = Nothing
        Dim _returnStream As System.IO.Stream
        Dim [buffer] As Byte()
        Dim documentStream As Net.HttpWebRequest = Nothing
        Dim webresponse As Net.HttpWebResponse = Nothing
        _returnStream = Nothing
        [buffer] = New [Byte](4096 - 1) {}
        Try
            Dim bytesRead As Integer = 0

            _returnStream = New System.IO.MemoryStream()

            Dim documentRequest As Net.HttpWebRequest = CreateWebRequest(siteUrl, FileUrl, "GET")

            webresponse = CType(documentRequest.GetResponse(), Net.HttpWebResponse)

            'Read stream from the response
            If Not webresponse Is Nothing Then
                _responseStream = webresponse.GetResponseStream()
                If Not _responseStream Is Nothing Then
                    ' The first read happens before the loop, so a zero-length body results in one
                    ' zero-byte write.
                    bytesRead = _responseStream.Read([buffer], 0, [buffer].Length)
                    If Not writer Is Nothing Then

                        Do
                            writer.Write([buffer], 0, bytesRead)
                            ' Flushing after each chunk passes the data on to the writer's stream
                            ' as it arrives.
                            writer.Flush()
                            Array.Clear([buffer], 0, [buffer].Length)
                            bytesRead = _responseStream.Read([buffer], 0, [buffer].Length)
                        Loop While bytesRead > 0

                    Else

                        Do
                            _returnStream.Write([buffer], 0, bytesRead)
                            Array.Clear([buffer], 0, [buffer].Length)
                            bytesRead = _responseStream.Read([buffer], 0, [buffer].Length)
                        Loop While bytesRead > 0

                        _returnStream.Position = 0
                    End If
                Else
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument", "response stream is null")
                End If
            Else
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument", "response is null")
            End If
        Catch ex As Net.WebException
            If Not ex.Response Is Nothing Then
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument-Headers", ex.Message, ex.Response.Headers.ToString)
            Else
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument-web exception", ex.Message)
            End If
            If Not ex.InnerException Is Nothing Then
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument-Web inner exception", ex.InnerException.Message)
                If Not ex.InnerException.InnerException Is Nothing Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument-web-inner-inner", ex.InnerException.InnerException)
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "DownloadDocument-exception", ex.Message)
        Finally
            If Not webresponse Is Nothing Then
                webresponse.Close()
                webresponse = Nothing
            End If
            If Not documentStream Is Nothing Then
                documentStream = Nothing
            End If
            ' The response stream is disposed here, while the returned MemoryStream belongs to the
            ' caller.
            If Not _responseStream Is Nothing Then
                _responseStream.Dispose()
                _responseStream = Nothing
            End If
        End Try
        Return _returnStream
    End Function

#End Region

#Region " Upload Document "

    ''' <summary>
    ''' Uploads stream to destinationUrl. A HEAD request must succeed first; the content is then
    ''' buffered in memory to learn its length and sent by PUT with the Overwrite header. It returns
    ''' True only when the PUT response arrives; every failure is logged and gives False. The
    ''' caller's stream is disposed in every case.
    ''' </summary>
    Friend Function UploadDocument(ByVal siteUrl As String, ByVal destinationUrl As String, ByVal stream As System.IO.Stream) As Boolean
        Dim [buffer] As Byte()
        Dim putHttpWebRequest As Net.HttpWebRequest
        Dim putHttpWebResponse As Net.HttpWebResponse
        Dim bytes As Integer
        Dim postHttpWebResponse As Net.HttpWebResponse
        Dim postHttpWebRequest As Net.HttpWebRequest
        Dim returnValue As Boolean = False
        putHttpWebRequest = Nothing
        putHttpWebResponse = Nothing
        postHttpWebRequest = Nothing
        postHttpWebResponse = Nothing
        Dim _stream As System.IO.Stream = New System.IO.MemoryStream()
        bytes = 0
        [buffer] = New [Byte](2048 - 1) {}
        Try
            putHttpWebRequest = CreateWebRequest(siteUrl, destinationUrl, "HEAD")
            ' Both requests are built up front with the same credential and cookie setup, and only
            ' the PUT carries the Overwrite header.
            postHttpWebRequest = CreateWebRequest(siteUrl, destinationUrl, "PUT")

            putHttpWebResponse = CType(putHttpWebRequest.GetResponse(), Net.HttpWebResponse)

            putHttpWebResponse.Close()


            ' Copying to a MemoryStream makes the length known even for a non-seekable input, and
            ' ContentLength has to be set before GetRequestStream.
            stream.CopyTo(_stream)
            _stream.Position = 0
            'Set the length of the request stream
            postHttpWebRequest.ContentLength = _stream.Length

            'Get the request stream and write it
            Dim _requestStream As System.IO.Stream = postHttpWebRequest.GetRequestStream()
            bytes = _stream.Read([buffer], 0, [buffer].Length)

            Do

                ' 2 KB chunks. As with downloads, an empty input causes one zero-byte write.
                _requestStream.Write([buffer], 0, bytes)
                Array.Clear([buffer], 0, [buffer].Length)
                bytes = _stream.Read([buffer], 0, [buffer].Length)

            Loop While bytes > 0
            _requestStream.Close()

            postHttpWebResponse = CType(postHttpWebRequest.GetResponse(), Net.HttpWebResponse)
            returnValue = True
        Catch ex As Net.WebException
            returnValue = False
            If Not ex.Response Is Nothing Then
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "UploadDocument-Headers", ex.Message, ex.Response.Headers.ToString)
            Else
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "UploadDocument-web exception", ex.Message)
            End If
            If Not ex.InnerException Is Nothing Then
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "UploadDocument-Web inner exception", ex.InnerException.Message)
                If Not ex.InnerException.InnerException Is Nothing Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "UploadDocument-web-inner-inner", ex.InnerException.InnerException)
                End If
            End If
        Catch ex As Exception
            returnValue = False
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "UploadDocument", ex.Message)
        Finally
            putHttpWebRequest = Nothing
            postHttpWebRequest = Nothing
            If Not putHttpWebResponse Is Nothing Then
                putHttpWebResponse.Close()
                putHttpWebResponse = Nothing
            End If
            If Not postHttpWebResponse Is Nothing Then
                postHttpWebResponse.Close()
                postHttpWebResponse = Nothing
            End If
            If Not _stream Is Nothing Then
                _stream.Dispose()
                _stream = Nothing
            End If
            ' Ownership passes to this method: the caller's stream is disposed here even on
            ' success.
            If Not stream Is Nothing Then
                stream.Dispose()
                stream = Nothing
            End If
        End Try
        Return returnValue
    End Function

#End Region

#Region " Client context "

    Public Function CreateClientContext(ByVal url As String) As Microsoft.SharePoint.Client.ClientContext
        If _clientContext Is Nothing OrElse Not String.Equals(_clientContext.Url.Trim().TrimEnd("/"c), url.Trim().TrimEnd("/"c), StringComparison.InvariantCultureIgnoreCase) OrElse DoesAllowMultipleContext Then
            If _doesSiteUsesClaims AndAlso _provider = StsProvider.Federated Then
                _clientContext = CSOM.CreateClient(url)
            ElseIf _authenticationMode = AuthenticationMode.Forms Then
                If _isClaims Then
                    _clientContext = CSOM.CreateClient(url)
                Else
                    _clientContext = CSOM.CreateFormsClient(url)
                End If
            Else
                _clientContext = CSOM.CreateWindowsClient(url)
            End If
        End If
        Return _clientContext
    End Function

    Public Sub RefreshContext(ByVal context As Microsoft.SharePoint.Client.ClientContext)
        ' Lets a caller install a context built elsewhere, which CreateClientContext then reuses
        ' for a matching URL.
        _clientContext = context
    End Sub

#End Region

#Region " Federated session "

    ''' <summary>
    ''' Probes the site, then adds cookies cached for loginUrl to the existing jar; the result is
    ''' the probe's outcome alone. A Nothing jar makes the Add throw, which is logged, and the
    ''' probe's result is still returned.
    ''' </summary>
    Public Function CheckPeristentFederatedSession(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean
        Dim errorMessage As String
        Dim isAuthenticated As Boolean = False
        errorMessage = String.Empty
        Try
            isAuthenticated = AuthenticateAndLoadDetails(siteUrl)
            Dim cookies As CookieCollection = ClaimClientContext.GetAuthenticatedCookies(loginUrl)
            If cookies IsNot Nothing Then
                _cookieContainer.Add(cookies)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "CheckPeristentFederatedSession", errorMessage, ex.Message)
        End Try
        Return isAuthenticated
    End Function

    Public Shared Function EndNonPersistentFederatedSession() As Boolean
        ' Shared; it ends the browser session through CookieReader and does not touch any
        ' manager's jar.
        Return CookieReader.EndBrowserSession()
    End Function

#End Region

#Region " FetchDefaults "

    ''' <summary>
    ''' Downloads the list's Forms/client_LocationBasedDefaults.html with this manager's credentials
    ''' and cookies and parses it as XML. Any failure, including a missing file or non-XML content,
    ''' returns Nothing.
    ''' </summary>
    Public Function FetchDefaults(ByVal list As SPList) As XmlDocument
        Dim defaults As XmlDocument = New XmlDocument()
        Try
            Dim reader As IO.StreamReader = Nothing
            Dim defaultsRequest As Net.WebRequest
            Dim defaultsResponse As Net.WebResponse
            Dim responseStream As IO.Stream = Nothing
            Dim content As String = String.Empty
            defaultsRequest = Net.WebRequest.Create(list.AbsoluteUrl & "/Forms/client_LocationBasedDefaults.html")
            defaultsRequest.Credentials = Credentials
            ' The cast assumes WebRequest.Create returned an HttpWebRequest, meaning an http or
            ' https list URL.
            AssociateCredentialConfiguration(CType(defaultsRequest, Net.HttpWebRequest))
            defaultsRequest.Timeout = 1800000
            defaultsResponse = defaultsRequest.GetResponse()
            responseStream = defaultsResponse.GetResponseStream()
            reader = New IO.StreamReader(responseStream)
            content = reader.ReadToEnd()
            defaults = New XmlDocument()
            ' With no resolver, the parser does not fetch external DTDs or entities named in the
            ' downloaded content.
            defaults.XmlResolver = Nothing
            defaults.LoadXml(content)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "FetchDefaults", ex.Message, list.AbsoluteUrl)
            defaults = Nothing
        End Try
        Return defaults
    End Function

#End Region

#Region " DoesItBelongToSharePoint "

    Public Function DoesItBelongToSharePoint(ByVal fileUrl As String) As Boolean
        Dim infoResponse As Net.HttpWebResponse = Nothing
        Try
            fileUrl = HttpUtility.UrlDecode(fileUrl)
            Dim infoRequest As Net.HttpWebRequest
            Dim infoUrl As String
            Dim fileUri As New Uri(fileUrl)
            infoUrl = fileUri.GetLeftPart(UriPartial.Authority)
            infoUrl = String.Format("{0}/_vti_inf.html", infoUrl)
            infoRequest = CType(Net.WebRequest.Create(infoUrl), Net.HttpWebRequest)
            infoRequest.Credentials = _credentials
            infoRequest.Method = "GET"
            AssociateCredentialConfiguration(infoRequest)
            infoResponse = CType(infoRequest.GetResponse(), Net.HttpWebResponse)
            Return True
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "IsSharePoint", ex.Message, fileUrl)
            Return False
        Finally
            If infoResponse IsNot Nothing Then
                infoResponse.Close()
                infoResponse = Nothing
            End If
        End Try
    End Function

#End Region

#Region " Sets the Server version as 2003. "

    Private Sub SetAsRemoteWebAccessIFrameUnSupported()
        ' Resetting the mode to None lets the next LoadHeaderDetails pick Windows or Forms from
        ' the status code again.
        _authenticationMode = AuthenticationMode.None
    End Sub

#End Region

#Region " Form digest timer "

    ''' <summary>
    ''' Runs on each one-minute tick of any form-digest timer. It is Shared so that it updates the
    ''' counter shared by all instances.
    ''' </summary>
    Public Shared Sub Handler(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        _counter += 1
    End Sub

#End Region

#Region " GetServerRelativeURL "

    ''' <summary>
    ''' Shared, so every manager sees the same value; GetManagementUrl reads it for the folder API
    ''' URL.
    ''' </summary>
    Private Shared _serverRelativeURL As String

#End Region

#Region " ServerRelativeURL "

    ''' <summary>
    ''' Instance property over a shared field: setting it on one manager changes it for all.
    ''' </summary>
    Public Property ServerRelativeURL() As String
        Get
            Return _serverRelativeURL
        End Get
        Set(value As String)
            _serverRelativeURL = value
        End Set
    End Property

    ''' <summary>
    ''' The scheme and host of the URL this manager connected to (empty before Connect); 018's
    ''' runners put server-relative paths after it.
    ''' </summary>
    Public Function GetBaseURL() As String
        If String.IsNullOrEmpty(_initialURL) Then Return String.Empty
        Return New Uri(HttpUtility.UrlDecode(_initialURL)).GetLeftPart(UriPartial.Authority)
    End Function


#End Region

#Region " GetManagementUrl "

    Friend Shared Function GetManagementUrl(ByVal targetUrl As String, ByVal managementName As SPWebServiceManagementName) As String
        Dim url As String = targetUrl
        Try
            Try
                If url.EndsWith("/") Then
                    url = url.Substring(0, url.LastIndexOf("/"c))
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetManagementUrl-targetUrl", ex.Message)
            End Try
            Select Case managementName
                Case SPWebServiceManagementName.Site
                    url &= "/_vti_bin/sites.asmx"
                Case SPWebServiceManagementName.SiteData
                    url &= "/_vti_bin/sitedata.asmx"
                Case SPWebServiceManagementName.Area
                    url &= "/_vti_bin/areaservice.asmx"
                Case SPWebServiceManagementName.Web
                    url &= "/_vti_bin/webs.asmx"
                Case SPWebServiceManagementName.List
                    url &= "/_vti_bin/lists.asmx"
                Case SPWebServiceManagementName.View
                    url &= "/_vti_bin/views.asmx"
                Case SPWebServiceManagementName.Version
                    url &= "/_vti_bin/versions.asmx"
                Case SPWebServiceManagementName.UserGroup
                    url &= "/_vti_bin/usergroup.asmx"
                Case SPWebServiceManagementName.Admin
                    ' Admin lives under _vti_adm rather than _vti_bin.
                    url &= "/_vti_adm/admin.asmx"
                Case SPWebServiceManagementName.People
                    url &= "/_vti_bin/people.asmx"
                Case SPWebServiceManagementName.Permission
                    url &= "/_vti_bin/permissions.asmx"
                Case SPWebServiceManagementName.StandardSearch
                    url &= "/_vti_bin/spsearch.asmx"
                Case SPWebServiceManagementName.EnterpriseSearch
                    url &= "/_vti_bin/search.asmx"
                Case SPWebServiceManagementName.Authentication
                    url &= "/_vti_bin/authentication.asmx"
                Case SPWebServiceManagementName.TaxonomyService
                    url &= "/_vti_bin/taxonomyclientservice.asmx"
                Case SPWebServiceManagementName.GeoLocation
                    ' Replaces the site URL entirely with a fixed external REST endpoint.
                    url = "http://dev.virtualearth.net/REST/v1/Locations/"
                Case SPWebServiceManagementName.GetFolderByRelativeURL
                    ' Embeds the shared ServerRelativeURL as is inside quotes, so "/sites/a/Docs"
                    ' gives ".../_api/web/GetFolderByServerRelativeUrl('/sites/a/Docs')".
                    ' ServerRelativeURL has to be set before asking for this URL.
                    url = url & "/_api/web/GetFolderByServerRelativeUrl('" & _serverRelativeURL & "')"
                Case SPWebServiceManagementName.WebPart
                    url &= "/_vti_bin/webpartpages.asmx"
                Case SPWebServiceManagementName.Forms
                    url &= "/_vti_bin/forms.asmx"
                Case SPWebServiceManagementName.Copy
                    url &= "/_vti_bin/copy.asmx"
            End Select
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetManagementUrl", ex.Message)
        End Try

        Return url
    End Function

#End Region

#Region " GetRelativeTreeLocation "

    ''' <summary>
    ''' For a server-relative path, returns the folder part before the last slash:
    ''' "/sites/a/doc.docx" gives "/sites/a", and "/doc.docx" gives "/". A path that does not start
    ''' with "/" also gives "/".
    ''' </summary>
    Friend Shared Function GetRelativeTreeLocation(ByVal fileUrl As String) As String
        If fileUrl.StartsWith("/", StringComparison.InvariantCultureIgnoreCase) Then
            Dim strRelativeLocation As String = CType(fileUrl.Substring(0, fileUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)), String).Trim
            If strRelativeLocation = String.Empty Then
                Return "/"
            Else
                Return strRelativeLocation
            End If
        End If
        Return "/"
    End Function

#End Region

#Region " ServerVersionVerify "

    ''' <summary>
    ''' Checks whether the target SharePoint site contains server version or not.
    ''' </summary>
    ''' <param name="targetUrl">The <seealso cref="String" /> which represents the target URL of the site.</param>
    ''' <returns>True when the server version is known.</returns>
    ''' <remarks></remarks>
    Public Function GetServerVersion(ByVal targetUrl As String) As Boolean
        ' Reads /_vti_pvt/buildversion.cnf and takes the text after the first "|" that follows
        ' "vti_buildversion" as the dotted version, so "12.0.0.6421" becomes SPVersion(12, 0, 0,
        ' 6421).
        Dim returnValue As Boolean
        Dim serverVersionWebRequest As Net.HttpWebRequest = Nothing

        serverVersionWebRequest = CType(Net.WebRequest.Create(targetUrl & "/_vti_pvt/buildversion.cnf"), Net.HttpWebRequest)
        serverVersionWebRequest.Method = "GET"

        ' UseDefaultCredentials is switched on first and the explicit credentials are assigned
        ' after it, so _credentials are what the request carries. The proxy uses the process's
        ' default credentials.
        serverVersionWebRequest.UseDefaultCredentials = True
        serverVersionWebRequest.Credentials = _credentials
        serverVersionWebRequest.CookieContainer = _cookieContainer
        serverVersionWebRequest.Proxy.Credentials = Net.CredentialCache.DefaultCredentials

        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf AcceptCertificate

        Try


            Dim webResponse As Net.WebResponse = serverVersionWebRequest.GetResponse()
            Dim responseStream As System.IO.Stream = webResponse.GetResponseStream()
            Dim responseReader As System.IO.StreamReader = New System.IO.StreamReader(responseStream)
            Dim strResponse As String = responseReader.ReadToEnd()

            ' If the marker is missing, IndexOf returns -1 and Substring throws
            ' ArgumentOutOfRangeException, which is not caught here. Only a WebException falls
            ' back to the OPTIONS probe.
            strResponse = strResponse.Substring(strResponse.IndexOf("vti_buildversion"))
            strResponse = strResponse.Substring(strResponse.IndexOf("|") + 1)
            If Not String.IsNullOrEmpty(strResponse) Then
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(HttpRequestManager), "GetServerVersion", strResponse.Trim)
            End If

            Dim serverVersionSegments() As String = strResponse.Split("."c)
            _sharepointVersion = New SPVersion(CInt(serverVersionSegments(0)), CInt(serverVersionSegments(1)), CInt(serverVersionSegments(2)), CInt(serverVersionSegments(3)))
            returnValue = True
        Catch ex As Net.WebException

            ' On a WebException, the result is whatever the probe reports.
            returnValue = AuthenticateAndLoadDetails(targetUrl)
        End Try

        Return returnValue

    End Function

#End Region

#Region " MakeRemoting GetCall "

    ''' <summary>
    ''' Make Remoting GET  Call
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function MakeGet(ByVal url As String) As Net.HttpWebResponse
        ' Returns the open response, or Nothing when the request fails; the error is logged. The
        ' caller must close any response that is not Nothing.
        Dim webRequest As Net.HttpWebRequest
        Dim GetWebResponse As Net.HttpWebResponse
        Dim returnValue As Boolean = False
        webRequest = Nothing
        GetWebResponse = Nothing
        webRequest = CType(Net.WebRequest.Create(url), Net.HttpWebRequest)
        webRequest.Credentials = _credentials

        ' Expect100Continue is set on the ServicePoint, which is shared by requests to the same
        ' host.
        webRequest.ServicePoint.Expect100Continue = True

        ' Added for longer request handling
        webRequest.Timeout = 1800000
        Try
            AssociateCredentialConfiguration(webRequest)

            GetWebResponse = CType(webRequest.GetResponse(), Net.HttpWebResponse)
            returnValue = True

        Catch ex As Exception
            returnValue = False
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(RpcRequestManager), "MakePost", url, ex.Message)

        Finally

        End Try
        Return GetWebResponse
    End Function

#End Region

    ''' <summary>
    ''' Get the date and time in RFC1036 format
    ''' </summary>
    ''' <param name="dateTime">The date and time that needs to be converted</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRFC1036DateString(ByVal dateTime As Date) As String
        ' Index 0 is a filler so that Month (1 to 12) indexes the table directly. The value is
        ' formatted as given, without conversion to UTC, and " -0000" is appended whatever its
        ' Kind, giving "dd Mon yyyy HH:mm:ss -0000".
        Dim months As String() = New String(12) {"", "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
        Return String.Concat(dateTime.ToString("dd"), " ", months(dateTime.Month), " ", dateTime.ToString("yyyy"), " ", dateTime.ToString("HH"), ":", dateTime.ToString("mm"), ":", dateTime.ToString("ss"), " -0000")
    End Function

    ''' <summary>
    ''' Handles SharePoint specific LookupIds
    ''' </summary>
    ''' <param name="input">The lookupfield value that needs to be parsed</param>
    ''' <returns></returns>
    Friend Shared Function ReturnLookupId(ByVal input As String) As String
        ' Returns the text after the first ";#", so "12;#Title" gives "Title". Input without the
        ' marker comes back unchanged.
        If (input.IndexOf(";#") >= 0) Then
            input = input.Substring(input.IndexOf(";#") + 2)
        End If
        Return input
    End Function

    ''' <summary>
    ''' Handles SharePoint specific LookupNames
    ''' </summary>
    ''' <param name="input">The lookupfield value that needs to be parsed</param>
    ''' <returns></returns>
    Friend Shared Function ReturnLookupName(ByVal input As String) As String
        ' Returns the text before the first ";#", so "12;#Title" gives "12". Input without the
        ' marker comes back unchanged.
        If (input.IndexOf(";#") >= 0) Then
            input = input.Substring(0, input.IndexOf(";#"))
        End If
        Return input
    End Function

    ''' <summary>
    ''' Check the supported field type for deduct. (Listitem base)
    ''' </summary>
    ''' <param name="FieldType">The field type name.</param>
    Friend Shared Function IsSupportedDeductFields(ByVal FieldType As String) As Boolean
        ' True for nine field type names, compared case-insensitively: Lookup, LookupMulti,
        ' TaxonomyFieldType, TaxonomyFieldTypeMulti, User, UserMulti, WorkflowStatus, Geolocation
        ' and RelatedItems. Blank input gives False.
        If String.IsNullOrWhiteSpace(FieldType) Then Return False
        If String.Equals(FieldType, "Lookup", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "LookupMulti", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "TaxonomyFieldType", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "TaxonomyFieldTypeMulti", StringComparison.InvariantCultureIgnoreCase) OrElse
         String.Equals(FieldType, "User", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "UserMulti", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "WorkflowStatus", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "Geolocation", StringComparison.InvariantCultureIgnoreCase) OrElse
        String.Equals(FieldType, "RelatedItems", StringComparison.InvariantCultureIgnoreCase) Then
            Return True
        End If
        Return False
    End Function

#Region " CreateWebRequest "

    ''' <summary>
    ''' Builds a request for fileUrl with a form-urlencoded content type, a fixed browser user agent
    ''' and 30-minute read/write timeouts. Credentials are registered for the scheme detected from
    ''' WWW-Authenticate, and siteUrl only keys that credential cache. The Finally then applies
    ''' AssociateCredentialConfiguration, so cookies and the forms-accepted header are added on top
    ''' of the credentials.
    ''' </summary>
    Public Function CreateWebRequest(ByVal siteUrl As String, ByVal fileUrl As String, ByVal method As String) As Net.HttpWebRequest
        Dim credentialCache As Net.CredentialCache
        Dim documentWebRequest As Net.HttpWebRequest = Nothing
        credentialCache = Nothing

        Try
            documentWebRequest = CType(Net.WebRequest.Create(fileUrl), Net.HttpWebRequest)
            documentWebRequest.ContentType = "application/x-www-form-urlencoded"
            documentWebRequest.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
            documentWebRequest.Method = method
            If String.Equals(method, "PUT", StringComparison.InvariantCultureIgnoreCase) Then
                ' Overwrite the existing file during upload
                documentWebRequest.Headers.Add("Overwrite", "true")
            End If
            documentWebRequest.UserAgent = "Mozilla/5.0 (Windows NT 6.3; Trident/7.0; rv:11.0) like Gecko"
            documentWebRequest.AllowWriteStreamBuffering = _allowWriteStreamBuffering
            documentWebRequest.ReadWriteTimeout = 1800000
            Try
                credentialCache = New Net.CredentialCache
                Select Case Me.AuthenticationType
                    Case WindowsAuthenticationType.Basic

                        credentialCache.Add(New Uri(siteUrl), "Basic", DirectCast(_credentials, NetworkCredential))
                        documentWebRequest.Credentials = credentialCache
                        documentWebRequest.PreAuthenticate = True
                    Case WindowsAuthenticationType.Digest
                        credentialCache.Add(New Uri(siteUrl), "Digest", DirectCast(_credentials, NetworkCredential))

                        documentWebRequest.Credentials = credentialCache
                        documentWebRequest.PreAuthenticate = True
                    Case WindowsAuthenticationType.Ntlm
                        credentialCache.Add(New Uri(siteUrl), "NTLM", DirectCast(_credentials, NetworkCredential))

                        documentWebRequest.Credentials = credentialCache
                        documentWebRequest.PreAuthenticate = False
                        documentWebRequest.UnsafeAuthenticatedConnectionSharing = True
                    Case WindowsAuthenticationType.Negotiate
                        credentialCache.Add(New Uri(siteUrl), "Negotiate", DirectCast(_credentials, NetworkCredential))
                        documentWebRequest.Credentials = credentialCache
                        documentWebRequest.PreAuthenticate = True
                    Case Else
                        ' With an unknown scheme, forms sites send no default Windows credentials
                        ' and rely on the cookies attached in the Finally. Other modes fall back
                        ' to the raw credentials.
                        If Me.AuthenticationMode = AuthenticationMode.Forms Then
                            documentWebRequest.UseDefaultCredentials = False
                        Else
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(RpcRequestManager), "CreateWebRequest", "No specific authentication", Me.AuthenticationType.ToString())
                            documentWebRequest.Credentials = _credentials
                        End If

                End Select
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(RpcRequestManager), "CreateWebRequest", "Setting properties based on authentication methods", ex.Message)
            End Try
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(RpcRequestManager), "CreateWebRequest", ex.Message)
            Throw New Exception(ex.Message)
        Finally
            Me.AssociateCredentialConfiguration(documentWebRequest)
            If Not documentWebRequest Is Nothing Then
                ' The Finally also sets Expect100Continue on the host's shared ServicePoint and
                ' the 30-minute overall timeout.
                documentWebRequest.ServicePoint.Expect100Continue = True
                documentWebRequest.Timeout = 1800000
            End If
        End Try
        Return documentWebRequest
    End Function

#End Region

    ''' <summary>
    ''' Default target of GetServiceManagementAsmxRelativeUrl. It returns a site-relative path
    ''' without a leading slash for Definition, and Nothing for any other value.
    ''' </summary>
    Private Function GetServiceManagementAsmxUrl(type As RomServiceManagementType) As String
        Dim asmxRelativeUrl As String = Nothing
        Select Case type
            Case RomServiceManagementType.Definition
                asmxRelativeUrl = "_vti_bin/ROMDefinitionManagement.asmx"
        End Select

        Return asmxRelativeUrl
    End Function

    ''' <summary>
    ''' Default target of GetServiceManagementDisplayName. It returns the service's display name for
    ''' Definition, and Nothing for any other value.
    ''' </summary>
    Private Function GetServiceManagementName(type As RomServiceManagementType) As String
        Dim serviceName As String = Nothing
        Select Case type
            Case RomServiceManagementType.Definition
                serviceName = "Pelvera SharePoint Defintion Web Services"
        End Select
        Return serviceName
    End Function


    ''' <summary>
    ''' Decrypts requestParity with the PARITY constants and requires the result to equal _parity
    ''' exactly, culture-invariant and case-sensitive. A mismatch or any decryption error becomes a
    ''' RemotingException, so the method never returns False.
    ''' </summary>
    Private Function CheckRequestParity(ByVal requestParity As String) As Boolean
        Dim decryptedString As String = String.Empty
        Dim errorMessage As String = String.Empty
        Try
            decryptedString = Cryptographer.AesDecrypt(requestParity, PARITY_KEY, PARITY_SALT, PARITY_ITERATIONS, PARITY_PASSWORD, PARITY_KEY_SIZE)
            If Not String.Equals(_parity, decryptedString, StringComparison.InvariantCulture) Then
                errorMessage = "Invalid ROM Request Parity"
            End If
        Catch ex As Exception
            errorMessage = ex.Message
        End Try
        If Not String.IsNullOrEmpty(errorMessage) Then
            Throw New RemotingException(errorMessage)
        End If
        Return True
    End Function

#Region " DoesAllowMultipleContext "

    ''' <summary>
    ''' When True, CreateClientContext builds a new context on every call instead of reusing the
    ''' cached one.
    ''' </summary>
    Private _allowMultipleContext As Boolean = False

    ''' <summary>
    ''' Gets or sets the DoesAllowMultipleContext boolean value.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean: Specifies whether allow multiple context</returns>
    ''' <remarks></remarks>
    Public Property DoesAllowMultipleContext() As Boolean
        Get
            Return _allowMultipleContext
        End Get
        Set(value As Boolean)
            _allowMultipleContext = value
        End Set
    End Property

#End Region
End Class
End Namespace
