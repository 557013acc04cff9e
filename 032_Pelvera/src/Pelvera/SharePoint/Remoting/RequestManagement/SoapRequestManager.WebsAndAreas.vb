' Reads SharePoint data through its legacy SOAP web services and hands the results back either as
' return values or through request callbacks. Each method follows the same sequence: create a
' fresh proxy (UserGroup, People, Webs, Area or SiteData), point it at the service address that
' HttpRequestManager.GetManagementUrl derives from the request URL, copy in the Credentials
' property, let the shared HttpRequestManager apply its credential configuration, make one or a
' few calls, and dispose the proxy in a Finally block. The Gather methods push each item to the
' request's OnCollect instead of building a collection. Failures are written to the active error
' log writer; some methods then rethrow wrapped exceptions, while others return Nothing,
' Guid.Empty or False. GetAreaID builds on GetHomeAreaID and FetchAreaId, and every method depends
' on _manager, which only the constructor sets.
Imports Pelvera.Windows.Application
Imports Pelvera.SharePoint.Remoting.AreaManagement
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Services.Protocols

Imports System.Globalization
Imports System.DirectoryServices.AccountManagement
Imports System.ServiceModel
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class SoapRequestManager
        ''' <summary>
        ''' Friend, so other code in the assembly can read or reset this cached list state; nothing
        ''' in this part of the class touches these three fields.
        ''' </summary>
        Friend _cachedListXml As XmlElement = Nothing
        Friend _cachedListId As Guid = Guid.Empty
        ''' <summary>
        ''' Initialised when the instance is created, not when a list is first cached.
        ''' </summary>
        Friend _cachedListTime As DateTime = Date.Now
        Private _credentials As System.Net.ICredentials
        Private _manager As HttpRequestManager
        ''' <summary>
        ''' One instance-wide dictionary keyed by Guid, created together with the manager.
        ''' </summary>
        Private _suspendedCollectors As New Dictionary(Of Guid, ListItemCollector)
        Private zy As Integer = 0
        Private zz As Integer = 0
        Private aaa As Integer = 0
        Private aae As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
        Private aaf As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing
        Private aag As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
        Private aam As XmlElement = Nothing

        ''' <summary>
        ''' Loads members in two phases. The first phase makes the SOAP calls and collects raw XML.
        ''' The second phase, which runs after the proxy has been disposed, walks the XML elements
        ''' that are already loaded and reports every entry through request.OnCollect. No
        ''' deduplication takes place: a user who belongs to the web and also to two of its groups
        ''' is reported three times.
        ''' </summary>
        Friend Sub GatherMembers(ByVal request As IMemberCollectRequest, ByVal includeGroups As Boolean)
            Dim users As System.Xml.XmlElement = Nothing
            Dim groups As System.Xml.XmlElement = Nothing
            Dim groupUsers As System.Xml.XmlElement = Nothing
            Dim groupUserLists As New List(Of XmlElement)

            Dim service As UserGroupManagement.UserGroup = Nothing

            ' Only SoapException is caught here. Any other exception, such as a group node with no
            ' Name attribute, leaves the method unwrapped once Finally has disposed the proxy.
            Try
                service = New UserGroupManagement.UserGroup
                service.Url = HttpRequestManager.GetManagementUrl(request.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                service.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(service, request.Url)

                ' For a web, the web's users are loaded, and when includeGroups is set its groups
                ' and each group's users as well. For a role, the role's users are loaded, plus
                ' its groups if requested. For a SharePoint group, only its users are loaded, and
                ' includeGroups is ignored.
                Select Case request.Type
                    Case DefinitionType.Web
                        users = service.GetUserCollectionFromWeb
                        If includeGroups Then
                            groups = service.GetGroupCollectionFromWeb
                            ' An empty groups response has no first child or no children, so the
                            ' per-group calls are skipped.
                            If Not (groups Is Nothing OrElse groups.FirstChild Is Nothing OrElse groups.FirstChild.ChildNodes Is Nothing) Then
                                For Each groupNode As System.Xml.XmlNode In groups.FirstChild.ChildNodes
                                    ' Each group in the web costs one extra service round trip. A
                                    ' group that returns Nothing adds no list.
                                    groupUsers = service.GetUserCollectionFromGroup(groupNode.Attributes("Name").Value)
                                    If groupUsers Is Nothing = False Then
                                        groupUserLists.Add(groupUsers)
                                    End If
                                Next
                            End If
                        End If
                    Case DefinitionType.RoleDefinition
                        users = service.GetUserCollectionFromRole(request.Name)
                        If includeGroups Then
                            groups = service.GetGroupCollectionFromRole(request.Name)
                        End If
                    Case DefinitionType.SharePointGroup
                        users = service.GetUserCollectionFromGroup(request.Name)
                End Select
            Catch soapEx As SoapException
                ' A SOAP fault's Detail element carries the server's error text, so that text is
                ' preferred over the generic Message for both the log and the rethrown exception.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectMember", request.Name, request.Type, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try

            If users Is Nothing = False Then
                Try
                    ' The response is expected to wrap its users in a single first child element.
                    ' If that node is not an XmlElement, the cast throws, and the Catch below logs
                    ' the error and drops the remaining users.
                    For Each user As System.Xml.XmlElement In CType(users.FirstChild, System.Xml.XmlElement).ChildNodes
                        ' The attribute is compared as the exact string "True", so any other value
                        ' or a missing attribute yields MemberType.User.
                        If user.Attributes("IsDomainGroup") IsNot Nothing AndAlso user.Attributes("IsDomainGroup").Value = "True" Then
                            request.OnCollect(New MemberCollectRequestResult(user.Attributes("ID").Value, user.Attributes("LoginName").Value, MemberCollectRequestResult.MemberType.ADGroup))
                        Else
                            request.OnCollect(New MemberCollectRequestResult(user.Attributes("ID").Value, user.Attributes("LoginName").Value, MemberCollectRequestResult.MemberType.User))
                        End If
                    Next
                Catch ex As Exception
                    ' Errors are only logged here, so results already passed to OnCollect stay
                    ' delivered and the method goes on to the groups.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectMember", "Dispatching members", request.Name, request.Type, ex.Message)
                End Try
            End If

            If groups Is Nothing = False Then
                Try
                    For Each group As System.Xml.XmlElement In CType(groups.FirstChild, System.Xml.XmlElement).ChildNodes
                        ' Groups are reported with their Name where users are reported with their
                        ' LoginName.
                        Dim result As New MemberCollectRequestResult(group.Attributes("ID").Value, group.Attributes("Name").Value, MemberCollectRequestResult.MemberType.SPgroup)
                        request.OnCollect(result)
                    Next
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectMember", "Dispatching Groups", request.Type, ex.Message)
                End Try
            End If

            ' Each list holds the users of one group. There is no Try around this loop, so a
            ' malformed member element throws out of GatherMembers after some members have already
            ' been reported.
            If groupUserLists Is Nothing = False Then

                For Each groupUserList As System.Xml.XmlElement In groupUserLists
                    If groupUserList.FirstChild Is Nothing = False Then
                        For Each member As System.Xml.XmlElement In CType(groupUserList.FirstChild, System.Xml.XmlElement).ChildNodes
                            If member.Attributes("IsDomainGroup") IsNot Nothing AndAlso member.Attributes("IsDomainGroup").Value = "True" Then
                                request.OnCollect(New MemberCollectRequestResult(member.Attributes("ID").Value, member.Attributes("LoginName").Value, MemberCollectRequestResult.MemberType.ADGroup))
                            Else
                                request.OnCollect(New MemberCollectRequestResult(member.Attributes("ID").Value, member.Attributes("LoginName").Value, MemberCollectRequestResult.MemberType.User))
                            End If
                        Next
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Runs one principal search and reports each match separately. Every exception is logged
        ''' and swallowed, so a caller cannot tell a failed search from one that found nothing,
        ''' apart from the log.
        ''' </summary>
        Friend Sub GatherPrincipals(ByVal request As IPrincipalCollectRequest)
            Dim service As PeopleManagement.People = Nothing
            Dim principals As PeopleManagement.PrincipalInfo() = Nothing
            Try
                service = New PeopleManagement.People
                service.Url = HttpRequestManager.GetManagementUrl(CType(request, IRequest).Url, HttpRequestManager.SPWebServiceManagementName.People)
                service.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(service, CType(request, IRequest).Url)
                ' Search text, result limit and principal type are all taken from the request
                ' unchanged.
                principals = service.SearchPrincipals(request.SearchText, request.MaxSearchResult, request.PrincipalType)
                ' If the service returns Nothing, reading Length throws and the error is logged
                ' like any other failure.
                Dim count As Integer = principals.Length
                For Each principal As PeopleManagement.PrincipalInfo In principals
                    Dim result As New PrincipalRequestResult(principal)
                    ' Every result carries the total number of matches, so the receiver knows the
                    ' full size before the last one arrives. For example, three matches give three
                    ' OnCollect calls, each with Count = 3.
                    result.Count = count
                    request.OnCollect(result)
                Next
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectPrincipal", ex.Message)
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
        End Sub


        ''' <summary>
        ''' The manager must not be Nothing, because its Credentials are read right away. These
        ''' fields keep the credential object that exists at this moment, so if the manager is later
        ''' given a different object, these fields will not reflect it.
        ''' </summary>
        Friend Sub New(ByVal manager As HttpRequestManager)
            Me._manager = manager
            Me._credentials = _manager.Credentials
            ' The other SoapRequestManager files read the same manager and credentials under
            ' these names.
            Me._httpRequestManager = manager
            Me.m_httpRequestManager = manager
            Me.requestManager = manager
            Me.httpManager = manager
            Me.credentialInstance = manager.Credentials
            Me.credentialsValue = manager.Credentials
        End Sub


        ''' <summary>
        ''' Fetches the XML description of a single web and, when a version is supplied, wraps it in
        ''' an SPWeb bound to the same manager.
        ''' </summary>
        Public Function GetRemoteWeb(ByVal webUrl As String, Optional ByVal version As SPVersion = Nothing) As SPWeb

            Dim webs As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Dim webNode As XmlNode = Nothing
            Try
                webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs
                webs.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Web)
                webs.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(webs, webUrl)
                ' The "." address asks for the web that the endpoint URL itself belongs to.
                webNode = webs.GetWeb(".")
            Catch soapEx As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetRemoteWeb", If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
                Throw New System.ApplicationException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetRemoteWeb", ex.Message)
                ' The message contains the URL, then two line breaks, then the underlying error
                ' text.
                Throw New RemotingException(String.Format("Unable to get the web object of '{0}' due to the following error:{1}{2}{3}", webUrl, vbNewLine, vbNewLine, ex.Message))
            Finally
                If webs Is Nothing = False Then
                    webs.Dispose()
                    webs = Nothing
                End If
            End Try
            ' An SPWeb is built only when the caller passes a version.
            If version IsNot Nothing Then
                Return New SPWeb(webNode, version, Me._manager)
            Else

            End If
        End Function

        ''' <summary>
        ''' Works out what kind of SharePoint object a URL points to and returns that object. The
        ''' kind is also written to the ByRef type argument. Any exception is logged and the method
        ''' returns Nothing.
        ''' </summary>
        Public Function GetRemoteObject(ByVal url As String, ByRef type As RemoteObjectType) As IRemoteObject
            Dim connectMessage As String
            Dim searcher As SPWeb.ObjectSearchHandler = Nothing
            Dim web As SPWeb = Nothing
            connectMessage = ""
            ' The type is set to Unknown first, so a caller still sees a defined value if Connect
            ' fails. If an exception occurs later, type keeps whatever value it had been given,
            ' even though Nothing is returned.
            type = RemoteObjectType.Unknown
            Try
                ' Connect resolves the URL to a web and may leave text in connectMessage.
                web = Me._manager.Connect(url, connectMessage, Nothing)
                If Not (String.Compare(url, web.Url, True, CultureInfo.InvariantCulture) <> 0 AndAlso connectMessage <> "") Then
                    type = RemoteObjectType.Web
                Else
                    searcher = New SPWeb.ObjectSearchHandler(web, url)
                    ' The search decides the kind of object and fills the matching Searched*Result
                    ' property that is read below.
                    searcher.Search(SearchType.Any)
                    type = searcher.SourceUrlType
                End If
                Select Case type
                    Case RemoteObjectType.Unknown
                        Return Nothing
                    Case RemoteObjectType.Web
                        Return web
                    Case RemoteObjectType.List
                        Return searcher.SearchedListResult
                    Case RemoteObjectType.ListItem
                        Return searcher.SearchedListItemResult
                    Case RemoteObjectType.Folder
                        Return searcher.SearchedFolderResult
                    Case RemoteObjectType.File
                        Return searcher.SearchedFileResult
                End Select
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetRemoteObject", url, ex.Message)
            Finally
                ' The web opened by Connect is closed and disposed on every path, including after
                ' a Return.
                If web Is Nothing = False Then
                    web.Close()
                    web.Dispose()
                    web = Nothing
                End If
                searcher = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Does the same classification inside a list that is already open, so no connection is
        ''' made, and the list and its web are not closed here.
        ''' </summary>
        Public Function GetRemoteObject(ByVal list As SPList, _
                                           ByVal url As String, _
                                           ByRef type As RemoteObjectType) As IRemoteObject
            Dim message As String = ""
            type = RemoteObjectType.Unknown
            Dim searcher As SPWeb.ObjectSearchHandler
            Try
                searcher = New SPWeb.ObjectSearchHandler(list, url)
                searcher.Search(SearchType.Any)
                type = searcher.SourceUrlType
                Select Case type
                    Case RemoteObjectType.Unknown
                        Return Nothing
                    Case RemoteObjectType.Web
                        ' A URL that resolves to a web is answered with the list's parent web, not
                        ' with a new connection.
                        Return list.ParentWeb
                    Case RemoteObjectType.List
                        Return searcher.SearchedListResult
                    Case RemoteObjectType.ListItem
                        Return searcher.SearchedListItemResult
                    Case RemoteObjectType.Folder
                        Return searcher.SearchedFolderResult
                    Case RemoteObjectType.File
                        Return searcher.SearchedFileResult
                End Select
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetRemoteObject (List)", url, ex.Message)
            Finally
                searcher = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Failures return Guid.Empty. GetAreaID treats that value as "no home area" and then
        ''' stops.
        ''' </summary>
        Public Function GetHomeAreaID(ByVal webUrl As String) As Guid
            Dim service As Pelvera.SharePoint.Remoting.AreaManagement.AreaService = Nothing
            Dim homeAreaID As Guid = Guid.Empty
            Try
                service = New Pelvera.SharePoint.Remoting.AreaManagement.AreaService
                service.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.Area)
                service.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(service, webUrl)
                homeAreaID = service.GetHomeAreaID()
            Catch ex As Exception
                homeAreaID = Guid.Empty
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetHomeAreaID", webUrl, ex.Message)
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
            Return homeAreaID
        End Function


        ''' <summary>
        ''' Splits the URL into the top site URL and the web URL. It then takes the web's path
        ''' relative to the top site, finds the home area of the web, and hands both values to
        ''' FetchAreaId. The result is Guid.Empty when there is no home area or when any step fails.
        ''' </summary>
        Public Function GetAreaID(ByVal areaUrl As String) As Guid


            Dim service As Pelvera.SharePoint.Remoting.AreaManagement.AreaService = Nothing
            Dim homeAreaID As Guid = Guid.Empty
            Dim areaID As Guid = Guid.Empty
            Dim strTopSiteUrl As String = String.Empty
            Dim strWebUrl As String = String.Empty
            Dim strRelativeWebUrl As String = String.Empty
            Try
                strTopSiteUrl = SPSite.GetTopSiteUrl(areaUrl, _manager)
                strWebUrl = SPSite.GetWebUrl(areaUrl, Me._manager)
                If strWebUrl.Length > strTopSiteUrl.Length Then
                    strRelativeWebUrl = strWebUrl.Substring(strTopSiteUrl.Length)
                End If
                ' GetHomeAreaID opens and disposes its own proxy, so this method creates two Area
                ' proxies one after the other.
                homeAreaID = Me.GetHomeAreaID(strWebUrl)
                If homeAreaID.Equals(Guid.Empty) = False Then
                    service = New Pelvera.SharePoint.Remoting.AreaManagement.AreaService
                    service.Url = HttpRequestManager.GetManagementUrl(strWebUrl, HttpRequestManager.SPWebServiceManagementName.Area)
                    service.Credentials = Me.Credentials
                    Me._manager.AssociateCredentialConfiguration(service, strWebUrl)
                    areaID = Me.FetchAreaId(service, homeAreaID, strRelativeWebUrl)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetHomeAreaID", strWebUrl, ex.Message)
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
            Return areaID
        End Function

        ''' <summary>
        ''' On any failure the URL is logged, without the error text, and the method returns
        ''' Nothing. The inner Try handles the error and the outer Finally disposes the proxy.
        ''' </summary>
        Public Function GetWebMetadata(ByVal webUrl As String) As Pelvera.SharePoint.Remoting.SiteDataManagement._sWebMetadata

            Dim service As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
            Dim webmetadata As Pelvera.SharePoint.Remoting.SiteDataManagement._sWebMetadata = Nothing
            Try
                Try
                    service = New Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData
                    service.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.SiteData)
                    service.Credentials = Me.Credentials
                    Me._manager.AssociateCredentialConfiguration(service, webUrl)
                    ' The metadata comes back through the first argument. The other outputs are
                    ' passed as Nothing and discarded.
                    service.GetWeb(webmetadata, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Catch ex As Exception
                    webmetadata = Nothing
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetWebMetadata", webUrl)
                End Try
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
            Return webmetadata

        End Function


        Public Function GetListMetadata(ByVal webUrl As String, ByVal listName As String) As Pelvera.SharePoint.Remoting.SiteDataManagement._sListMetadata

            Dim service As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
            Dim listmetadata As Pelvera.SharePoint.Remoting.SiteDataManagement._sListMetadata = Nothing
            Try
                Try
                    service = New Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData
                    service.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.SiteData)
                    service.Credentials = Me.Credentials
                    Me._manager.AssociateCredentialConfiguration(service, webUrl)
                    ' Only the list metadata output is kept; the third output is discarded.
                    service.GetList(listName, listmetadata, Nothing)
                Catch ex As Exception
                    listmetadata = Nothing
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListMetadata", ex.Message)
                End Try
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
            Return listmetadata

        End Function


        ''' <summary>
        ''' The return value is set by assigning to the function name. It starts as True and becomes
        ''' False only when the service call throws.
        ''' </summary>
        Public Function GetWebUrlFromUrl(ByVal siteURL As String, ByVal fileUrl As String, ByRef webURL As String) As Boolean
            Dim service As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
            GetWebUrlFromUrl = True
            Try
                Try
                    service = New Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData
                    service.Url = HttpRequestManager.GetManagementUrl(siteURL, HttpRequestManager.SPWebServiceManagementName.SiteData)
                    service.Credentials = Me.Credentials
                    Me._manager.AssociateCredentialConfiguration(service, siteURL)
                    ' webURL is ByRef, so the web URL the service finds reaches the caller.
                    ' siteURL is ByVal in this method, so anything the call writes back into it
                    ' stays local, and the proxy's address has already been set from it.
                    service.GetSiteAndWeb(fileUrl, siteURL, webURL)
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetWebUrlFromUrl", ex.Message)
                    GetWebUrlFromUrl = False
                End Try
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
        End Function

        ''' <summary>
        ''' Lists the direct subareas of request.AreaGuid and reports each one with its name and
        ''' full URL. An empty AreaGuid reports nothing.
        ''' </summary>
        Friend Sub GatherAreas(ByVal request As IAreaCollectRequest)
            Dim service As Pelvera.SharePoint.Remoting.AreaManagement.AreaService = Nothing
            Try
                service = New Pelvera.SharePoint.Remoting.AreaManagement.AreaService
                service.Url = HttpRequestManager.GetManagementUrl(CType(request, IRequest).Url, HttpRequestManager.SPWebServiceManagementName.Area)
                service.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(service, CType(request, IRequest).Url)
                Dim topSiteUrl As String = SPSite.GetTopSiteUrl(CType(request, IRequest).Url, Me._manager)
                If request.AreaGuid.Equals(Guid.Empty) = False Then
                    Dim subAreas As Guid() = service.GetSubAreas(request.AreaGuid)

                    For Each areaGuid As Guid In subAreas
                        ' Area data is fetched with one round trip per subarea.
                        Dim areaData As Pelvera.SharePoint.Remoting.AreaManagement.AreaData = service.GetAreaData(areaGuid)
                        Dim areaUrl As String = topSiteUrl & areaData.WebUrl
                        request.OnCollect(New AreaRequestResult(areaGuid, areaData.AreaName, areaUrl))
                    Next
                Else
                End If
            Catch soapEx As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectArea", soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), CType(request, IRequest).Url, request.AreaGuid)
                ' SOAP faults are rethrown with the original fault as the inner exception. Other
                ' exceptions are only logged, and any areas reported before the failure stay
                ' delivered.
                Throw New RemotingException("CollectArea failed", soapEx)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectArea", ex.Message, CType(request, IRequest).Url, request.AreaGuid)
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Lists the web collection reported by the Webs service for the request URL and reports
        ''' each entry's title and URL. A bad entry is logged and skipped, while a failure of the
        ''' service call itself is rethrown as RemotingException.
        ''' </summary>
        Friend Sub GatherWebs(ByVal request As IWebCollectRequest)
            Dim service As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Dim webCollection As XmlNode = Nothing
            Try
                service = New Pelvera.SharePoint.Remoting.WebManagement.Webs
                service.Url = HttpRequestManager.GetManagementUrl(CType(request, IRequest).Url, HttpRequestManager.SPWebServiceManagementName.Web)
                service.Credentials = Me.Credentials
                Me._manager.AssociateCredentialConfiguration(service, CType(request, IRequest).Url)
                webCollection = service.GetWebCollection()
                If webCollection Is Nothing = False Then
                    ' Enumerating an XmlNode walks its child nodes, which are the individual web
                    ' entries.
                    For Each webNode As System.Xml.XmlNode In webCollection
                        ' A per-entry Try lets a node with a missing Title or Url attribute be
                        ' logged with its full XML while the remaining webs are still reported.
                        Try
                            request.OnCollect(New WebRequestResult(webNode.Attributes("Title").Value, webNode.Attributes("Url").Value))
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", _
                                                                             "CollectWeb-InnerLoop", _
                                                                             ex.Message, _
                                                                             webNode.OuterXml)
                        End Try
                    Next
                Else
                End If
            Catch soapEx As SoapException
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectWeb", soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), CType(request, IRequest).Url)
                Throw New RemotingException("CollectSubWebs failed", soapEx)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectWeb", ex.Message, CType(request, IRequest).Url)
                ' Unlike GatherAreas, this method wraps and rethrows non-SOAP failures as well.
                Throw New RemotingException("CollectSubWebs failed", ex)
            Finally
                If service Is Nothing = False Then
                    service.Dispose()
                    service = Nothing
                End If
            End Try
        End Sub


    End Class
End Namespace
