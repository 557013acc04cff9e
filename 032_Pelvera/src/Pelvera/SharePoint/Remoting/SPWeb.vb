Imports System.Xml
Imports System.Web.Services.Protocols
Imports System.Text.RegularExpressions

Imports Pelvera.SharePoint.Remoting.ServiceManagement
Imports Pelvera.SharePoint.Remoting.PeopleManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.RequestManagement

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace Pelvera.SharePoint.Remoting
#Region "SPWeb Class"
    ''' <summary>
    ''' Represents a Web site within a site collection.
    ''' </summary>
    Partial Public Class SPWeb
        Implements IDisposable, IRemoteObject, ICopyable(Of SPWeb, XWebCreate, XWebUpdate)

#Region "SPWeb Declaration"

#Region "Private"

        ' The other SPWeb files hold this value as _Title; both names reach the same field.

        Private Property m_Title() As String

            Get

                Return _Title

            End Get

            Set(ByVal value As String)

                _Title = value

            End Set

        End Property
        ' The other SPWeb files hold this value as _Url; both names reach the same field.
        Private Property m_Url() As String
            Get
                Return _Url
            End Get
            Set(ByVal value As String)
                _Url = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _InternalName; both names reach the same field.
        Private Property m_InternalName() As String
            Get
                Return _InternalName
            End Get
            Set(ByVal value As String)
                _InternalName = value
            End Set
        End Property
        Private m_WebUrl As String
        ' The other SPWeb files hold this value as _Description; both names reach the same field.
        Private Property m_Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _Language; both names reach the same field.
        Private Property m_Language() As Integer
            Get
                Return _Language
            End Get
            Set(ByVal value As Integer)
                _Language = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _Version; both names reach the same field.
        Private Property m_Version() As SPVersion
            Get
                Return _Version
            End Get
            Set(ByVal value As SPVersion)
                _Version = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _parentWeb; both names reach the same field.
        Private Property m_ParentWeb() As SPWeb
            Get
                Return _parentWeb
            End Get
            Set(ByVal value As SPWeb)
                _parentWeb = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _rootweb; both names reach the same field.
        Private Property m_RootWeb() As SPWeb
            Get
                Return _rootweb
            End Get
            Set(ByVal value As SPWeb)
                _rootweb = value
            End Set
        End Property
        Private m_TopLevelWeb As SPWeb = Nothing
        ' The other SPWeb files hold this value as _ClientContext; both names reach the same field.
        Private Property m_ClientContext() As Microsoft.SharePoint.Client.ClientContext
            Get
                Return _ClientContext
            End Get
            Set(ByVal value As Microsoft.SharePoint.Client.ClientContext)
                _ClientContext = value
            End Set
        End Property
        Private m_Configuration As Integer
        ' The other SPWeb files hold this value as _WebTemplate; both names reach the same field.
        Private Property m_WebTemplate() As String
            Get
                Return _WebTemplate
            End Get
            Set(ByVal value As String)
                _WebTemplate = value
            End Set
        End Property

        Private m_Flags As Int32
        Private m_Locale As UInt32 = 2070
        Private m_TimeZoneBias As Int32 = -330
        ' The other SPWeb files hold this value as _calendarType; both names reach the same field.
        Private Property m_CalendarType() As Short
            Get
                Return _calendarType
            End Get
            Set(ByVal value As Short)
                _calendarType = value
            End Set
        End Property
        Private m_IsRootWeb As Boolean = False
        Private m_LastItemModifiedDate As DateTime = Nothing

        Private m_Webs As SPWebCollection = Nothing
        Private m_AllWebs As SPWebCollection = Nothing
        ' The other SPWeb files hold this value as _lists; both names reach the same field.
        Private Property m_Lists() As SPListCollection
            Get
                Return _lists
            End Get
            Set(ByVal value As SPListCollection)
                _lists = value
            End Set
        End Property

        Private m_LocalCachingPath As String = String.Empty

        ' The other SPWeb files hold this value as _fields; both names reach the same field.

        Private Property m_Fields() As SPFieldCollection

            Get

                Return _fields

            End Get

            Set(ByVal value As SPFieldCollection)

                _fields = value

            End Set

        End Property
        ' The other SPWeb files hold this value as _roleDefinitions; both names reach the same field.
        Private Property m_RoleDefinitions() As SPRoleDefinitionCollection
            Get
                Return _roleDefinitions
            End Get
            Set(ByVal value As SPRoleDefinitionCollection)
                _roleDefinitions = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _siteGroups; both names reach the same field.
        Private Property m_SiteGroups() As SPUserGroupCollection
            Get
                Return _siteGroups
            End Get
            Set(ByVal value As SPUserGroupCollection)
                _siteGroups = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _siteUsers; both names reach the same field.
        Private Property m_SiteUsers() As SharePointUserCollection
            Get
                Return _siteUsers
            End Get
            Set(ByVal value As SharePointUserCollection)
                _siteUsers = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _groups; both names reach the same field.
        Private Property m_Groups() As SPUserGroupCollection
            Get
                Return _groups
            End Get
            Set(ByVal value As SPUserGroupCollection)
                _groups = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _users; both names reach the same field.
        Private Property m_Users() As SharePointUserCollection
            Get
                Return _users
            End Get
            Set(ByVal value As SharePointUserCollection)
                _users = value
            End Set
        End Property
        Private m_UserNames As Dictionary(Of Integer, String)
        Private m_ContentTypes As SPContentTypeCollection = Nothing
        ' The other SPWeb files hold this value as _fillInFieldAppendType; both names reach the same field.
        Private Property m_FillInFieldAppendType() As FillInFieldAppendType
            Get
                Return _fillInFieldAppendType
            End Get
            Set(ByVal value As FillInFieldAppendType)
                _fillInFieldAppendType = value
            End Set
        End Property

        Private m_RenderArea As Area = Nothing
        Private m_CurrentViewId As Guid = Guid.Empty
        Private m_IsAccessible As Boolean = True
        Private m_ServerRelativeUrl As String = String.Empty

        'Collection to cache the failed principal resolutions.
        Private m_FailedPrincipals As List(Of String) = New List(Of String)

        Private m_PermissionsLoaded As Boolean

        Private m_PermissionXml As XmlDocument

        Private m_RequestAccessEmail As String = String.Empty
        Private m_RoleAssignmentsLoaded As Boolean = False
        Private m_RoleAssignments As List(Of Microsoft.SharePoint.Client.RoleAssignment)

        Private m_WebXml As XmlDocument

        Private m_IsPublishingWeb As Boolean = False

        ' The other SPWeb files hold this value as _requestManager; both names reach the same field.

        Private Property m_RequestManager() As HttpRequestManager

            Get

                Return _requestManager

            End Get

            Set(ByVal value As HttpRequestManager)

                _requestManager = value

            End Set

        End Property
        Private m_DefinitionManager As SPDefinitionManager

        Private m_SiteUserGroup As Schema.SiteUserGroup.UserGroupDataTable
        ' The other SPWeb files hold this value as _SiteUserInformation; both names reach the same field.
        Private Property m_SiteUserInformation() As Schema.SiteUsersInformation.SiteUserInformationDataTable
            Get
                Return _SiteUserInformation
            End Get
            Set(ByVal value As Schema.SiteUsersInformation.SiteUserInformationDataTable)
                _SiteUserInformation = value
            End Set
        End Property

        ' The other SPWeb files hold this value as _SearchService; both names reach the same field.

        Private Property m_SearchService() As SearchService

            Get

                Return _SearchService

            End Get

            Set(ByVal value As SearchService)

                _SearchService = value

            End Set

        End Property

        Private m_MasterUrl As String
        Private m_QuickLaunchEnabled As Boolean = False
        Private m_TreeViewEnabled As Boolean = False
        ' The other SPWeb files hold this value as _QuickLaunchNodes; both names reach the same field.
        Private Property m_QuickLaunchNodes() As List(Of NavigationNodes)
            Get
                Return _QuickLaunchNodes
            End Get
            Set(ByVal value As List(Of NavigationNodes))
                _QuickLaunchNodes = value
            End Set
        End Property
        ' The other SPWeb files hold this value as _TopNavigationNodes; both names reach the same field.
        Private Property m_TopNavigationNodes() As List(Of NavigationNodes)
            Get
                Return _TopNavigationNodes
            End Get
            Set(ByVal value As List(Of NavigationNodes))
                _TopNavigationNodes = value
            End Set
        End Property
        Private m_InheritTopNavigation As Boolean = False

        Private m_CustomMasterUrl As String

#End Region

#End Region

#Region "SPWeb Constructor"

        ''' <summary>
        ''' Initializes the SPWeb object
        ''' </summary>
        ''' <param name="weburl">Specifies the Url of the web</param>
        Friend Sub New(ByVal weburl As String, ByVal webInternalName As String, ByVal web As SPWeb)
            ' This runs before the assignments below, so any value it gives these fields is
            ' replaced by them.
            InitializeMembers()
            Me.m_Url = weburl
            Me.m_WebUrl = weburl
            ' The request manager and version are shared with the given web, so web must not be
            ' Nothing. That shared manager is not disposed by Dispose.
            Me.m_RequestManager = web.RequestManager
            Me.m_Version = web.m_Version
            LoadWebInfo()
        End Sub

        ''' <summary>
        ''' Initializes the SPWeb object
        ''' </summary>
        ''' <param name="xmlElement">Specifies the xml element returned from the web service</param>
        ''' <param name="requestManager">Specifies the request manager for communicating with web service</param>
        Friend Sub New(ByVal xmlElement As XmlElement, ByVal requestManager As HttpRequestManager)
            InitializeMembers()
            Me.m_RequestManager = requestManager
            PopulateWeb(xmlElement)
        End Sub

        ''' <summary>
        ''' Initializes the SPWeb object - Client OM
        ''' </summary>
        ''' <param name="web">The web object</param>
        Friend Sub New(ByVal web As Microsoft.SharePoint.Client.Web, ByVal requestManager As HttpRequestManager, ByVal site As String)
            InitializeMembers()
            Me.m_RequestManager = requestManager
            ' This call receives the site address before the trailing slash is trimmed, and its
            ' return value is not kept.
            Me.m_RequestManager.CreateClientContext(site)
            ' The trailing slash is removed so that service paths appended to m_WebUrl later have
            ' a single separator.
            If (site.EndsWith("/", StringComparison.InvariantCultureIgnoreCase)) Then
                site = site.TrimEnd("/"c)
            End If
            Me.m_WebUrl = site
            Me.m_Url = site

            Me.m_ClientContext = Me.RequestManager.CreateClientContext(Me.Url)

            PopulateWeb(web)
        End Sub

        ''' <summary>
        ''' Initializes the SPWeb object
        ''' </summary>
        ''' <param name="xmlElement">Specifies the xml element returned from the web service</param>
        ''' <param name="requestManager">Specifies the request manager for communicating with web service</param>
        Friend Sub New(ByVal xmlElement As XmlElement, ByVal version As SPVersion, ByVal requestManager As HttpRequestManager)
            InitializeMembers()
            Me.m_RequestManager = requestManager
            Me.m_Version = version
            PopulateWeb(xmlElement)
            ' Only this constructor loads permissions as part of construction.
            populatePermissions()
        End Sub

        ''' <summary>
        ''' Initializes the SPWeb object
        ''' </summary>
        ''' <param name="xmlElement">Specifies the xml element returned from the web service</param>
        Friend Sub populate(ByVal xmlElement As XmlElement)
            Me.PopulateWeb(xmlElement)
        End Sub

        ''' <summary>
        ''' Gets the web informations from the web service
        ''' </summary>
        Friend Sub LoadWebInfo()
            Try
                If Me.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                    Me.RequestManager.CSOM.GetWebInfo(Me, Me.m_MasterUrl, Me.m_WebTemplate, m_CustomMasterUrl, m_QuickLaunchEnabled, m_TreeViewEnabled, m_QuickLaunchNodes, m_InheritTopNavigation, m_TopNavigationNodes, m_LastItemModifiedDate)
                End If
                ' This runs for every version family, so older servers get only the internal name
                ' from this method. If the CSOM call throws, this line is skipped because it
                ' shares the same Try block.
                LoadInternalName()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadWebInfo-CSOM outer", ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Gets the internal name of the site from its Url
        ''' </summary>
        Friend Sub LoadInternalName()
            Try
                Dim internalName As String
                ' The trailing slash is removed so the last path segment is not empty.
                Dim webUri As Uri = New Uri(m_WebUrl.TrimEnd("/"c))

                internalName = String.Empty
                ' For a root site the local path is "/", so the text after the last slash of the
                ' full address is used; that is the host name, plus the port if there is one.
                ' Otherwise the last path segment is used, so "/sites/team/sub" gives "sub".
                If (String.Equals(webUri.LocalPath, "/", StringComparison.CurrentCultureIgnoreCase)) Then
                    internalName = webUri.OriginalString.Substring(webUri.OriginalString.LastIndexOf("/") + 1)
                Else
                    internalName = webUri.LocalPath.Substring(webUri.LocalPath.LastIndexOf("/") + 1)
                End If

                Me.m_InternalName = internalName
            Catch ex As Exception
                ' On any failure, including a Nothing or relative m_WebUrl, m_InternalName keeps
                ' its previous value.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadInternalName", ex.Message)
            End Try
        End Sub

#End Region

#Region "SPWeb Members"

        ''' <summary>
        ''' All Childweb level Properties are initialized to its initial value.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Each member is set to Nothing after disposal, so calling Dispose twice is harmless.
            ' A later QueryUserID call finds m_SiteUserGroup empty and loads the table again.
            If Me.m_SiteUserInformation IsNot Nothing Then
                Me.m_SiteUserInformation.Dispose()
                Me.m_SiteUserInformation = Nothing
            End If

            If Me.m_SiteUserGroup IsNot Nothing Then
                Me.m_SiteUserGroup.Dispose()
                Me.m_SiteUserGroup = Nothing
            End If

            If Me.m_DefinitionManager IsNot Nothing Then
                Me.m_DefinitionManager.Dispose()
                Me.m_DefinitionManager = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Release the web object resource
        ''' </summary>
        Public Sub Close()

        End Sub

        ''' <summary>
        ''' Gets the file object in this web site.
        ''' </summary>
        ''' <param name="url">Specifies the server relative path of the file object. </param>
        ''' <returns>Returns the found file object</returns>
        Public Function GetFile(ByVal url As String) As SPFile
            Dim file As SPFile = Nothing
            Dim objectUrl As ObjectSearchHandler = Nothing

            Try
                objectUrl = New ObjectSearchHandler(Me, url)
                objectUrl.Search(SearchType.File)

                ' A URL that resolves to any other kind of object returns Nothing, the same as a
                ' failed search.
                If objectUrl.SourceUrlType = RemoteObjectType.File Then
                    file = objectUrl.SearchedFileResult
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetFile", url, ex.Message)
            Finally
                objectUrl = Nothing
            End Try
            Return file
        End Function

        ''' <summary>
        ''' Gets the folder object in this web site.
        ''' </summary>
        ''' <param name="url">Specifies the server relative path of the folder object</param>
        ''' <returns>Returns the found folder object</returns>
        Public Function GetFolder(ByVal url As String) As SPFolder
            Dim folder As SPFolder = Nothing
            Dim objectUrl As ObjectSearchHandler = Nothing

            Try
                objectUrl = New ObjectSearchHandler(Me, url)
                objectUrl.Search(SearchType.Folder)

                If objectUrl.SourceUrlType = RemoteObjectType.Folder Then
                    folder = objectUrl.SearchedFolderResult
                ElseIf objectUrl.SourceUrlType = RemoteObjectType.List Then
                    folder = objectUrl.SearchedListResult.Root
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetFolder", url, ex.Message)
            Finally
                objectUrl = Nothing
            End Try
            Return folder
        End Function

        ''' <summary>
        ''' Indicates the web definition to require local item caching
        ''' </summary>
        Public ReadOnly Property IsLocalCachingRequired() As Boolean
            Get
                ' This always returns True whatever the web definition is.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the local caching path for the spsite
        ''' </summary>
        Public Property LocalCachingPath() As String
            Get
                Return Me.m_LocalCachingPath
            End Get
            Set(ByVal value As String)
                Me.m_LocalCachingPath = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the listitem object in this web site.
        ''' </summary>
        ''' <param name="url">Specifies the server relative path of the listitem object</param>
        ''' <returns>Returns the found list item object</returns>
        Public Function GetItem(ByVal url As String) As SPListItem
            Dim listItem As SPListItem = Nothing
            Dim objectUrl As ObjectSearchHandler = Nothing

            Try
                objectUrl = New ObjectSearchHandler(Me, url)
                objectUrl.Search(SearchType.ListItem)

                If objectUrl.SourceUrlType = RemoteObjectType.ListItem Then
                    listItem = objectUrl.SearchedListItemResult
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListItem", url, ex.Message)
            Finally
                objectUrl = Nothing
            End Try
            Return listItem
        End Function

        ''' <summary>
        ''' Gets the list object in this web site.
        ''' </summary>
        ''' <param name="url">Specifies the server relative path of the list object</param>
        ''' <returns>Returns the found list object</returns>
        Public Function GetList(ByVal url As String) As SPList
            Dim list As SPList = Nothing
            Dim objectUrl As ObjectSearchHandler = Nothing

            Try
                objectUrl = New ObjectSearchHandler(Me, url)
                objectUrl.Search(SearchType.List)
                ' Unlike the other getters, SourceUrlType is not checked here, and whatever List
                ' the search left is returned.
                list = objectUrl.SearchedListResult
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetList", url, ex.Message)
            Finally
                objectUrl = Nothing
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Deletes the mentioned list.
        ''' </summary>
        ''' <param name="url">Url of the list</param>
        ''' <param name="listName">Internal name of the list</param>
        ''' <param name="webUrl">URl of the web</param>
        ''' <returns>True or False if success or failure</returns>
        Public Function DeleteList(ByVal url As String, ByVal listName As String, ByVal webUrl As String) As Boolean
            Dim returnValue As Boolean = False
            Try

                ' SharePoint 2010 and later go through CSOM with this web, and earlier versions go
                ' through SOAP. The webUrl argument is used only on the SOAP path.
                If Me.Version.Family >= SPVersionFamily.SharePoint2010 Then
                    returnValue = Me.RequestManager.CSOM.DeleteList(Me, listName, url)
                Else
                    returnValue = Me.RequestManager.Soap.DeleteList(webUrl, listName, url)
                End If

            Catch ex As Exception
                ' Failures are logged and reported as False, and no exception reaches the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "DeleteList", ex.Message)
                returnValue = False
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Searches for the file, folder or list object in this web site.
        ''' </summary>
        ''' <param name="url">Specifies the server relative path of the object</param>
        ''' <param name="type">Specifies the type of the found object</param>
        ''' <returns>Returns the found remote object</returns>
        Public Function GetRemoteObject(ByVal url As String, ByRef type As RemoteObjectType) As Object
            Dim returnObject As Object = Nothing

            Dim objectUrl As ObjectSearchHandler = Nothing

            ' Type is reset before the search, so on an exception the caller gets Unknown together
            ' with Nothing.
            type = RemoteObjectType.Unknown

            Try
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb-ObjectSearchHandler", "OnSearch", "Enumerating all lists", "Start")

                objectUrl = New ObjectSearchHandler(Me, url)
                objectUrl.Search(SearchType.Any)

                type = objectUrl.SourceUrlType

                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb-ObjectSearchHandler", "OnSearch", "Enumerating all lists", type.ToString)

                Select Case type
                    Case RemoteObjectType.Unknown
                        returnObject = Nothing

                    Case RemoteObjectType.Web
                        ' A URL that resolves to a web returns this instance, not a new SPWeb.
                        returnObject = Me

                    Case RemoteObjectType.File
                        returnObject = objectUrl.SearchedFileResult

                    Case RemoteObjectType.ListItem
                        returnObject = objectUrl.SearchedListItemResult

                    Case RemoteObjectType.Folder
                        returnObject = objectUrl.SearchedFolderResult

                    Case RemoteObjectType.List
                        returnObject = objectUrl.SearchedListResult
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetRemoteObject", url, ex.Message)
            Finally
                objectUrl = Nothing
            End Try
            Return returnObject
        End Function

        ''' <summary>
        ''' Queries the user id of the specified user.
        ''' </summary>
        ''' <param name="queryValue">Specifies the value for query</param>
        ''' <param name="queryType">Specifies the type of the query value.</param>
        ''' <param name="loginName">Specifies the login name for the search</param>
        ''' <returns>Returns the user id of the specified user.</returns>
        Public Overloads Function QueryUserID(ByVal queryValue As String, ByVal queryType As UserIDQueryType, Optional ByRef loginName As String = "") As String
            Dim userId As String = "-1"
            Dim rows As DataRow() = Nothing

            ' The site user table is loaded on first use. If it is still Nothing after loading,
            ' the local lookups are skipped and only ResolvePrincipal is tried.
            If Me.m_SiteUserGroup Is Nothing Then
                InitializeSiteUserGroupTable()
                LoadSiteUserGroupTable(False)
            End If
            Try
                If Not Me.m_SiteUserGroup Is Nothing Then
                    Select Case queryType
                        Case UserIDQueryType.UserSearch
                            userId = SearchUserID(queryValue, loginName)
                        Case UserIDQueryType.LoginName
                            ' Only the first returned row is used, so duplicate login names, names
                            ' or emails give whichever row the table yields first. Unlike
                            ' SearchUserID, duplicates are not reported as -2 here.
                            rows = Me.m_SiteUserGroup.Select("LoginName=" & StringFormat.Quotes(queryValue))
                            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                userId = rows(0).Item(0).ToString
                            End If

                        Case UserIDQueryType.Name
                            rows = Me.m_SiteUserGroup.Select("Name=" & StringFormat.Quotes(queryValue))
                            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                userId = rows(0).Item(0).ToString
                            End If

                        Case UserIDQueryType.Email
                            rows = Me.m_SiteUserGroup.Select("Email=" & StringFormat.Quotes(queryValue))
                            If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                userId = rows(0).Item(0).ToString
                            End If
                    End Select
                End If

                ' "-2" (several matches from SearchUserID) is not -1, so an ambiguous local match
                ' is returned as is and never sent to ResolvePrincipal. A non-numeric ID makes
                ' CDbl throw, and the catch below turns that into "-1".
                If CDbl(userId) = -1 AndAlso Not String.IsNullOrEmpty(queryValue) Then
                    userId = ResolvePrincipal(queryValue)
                End If

            Catch ex As Exception
                userId = "-1"
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserID", "User ID not found", queryType, ex.Message)
            Finally
                rows = Nothing
            End Try

            Return userId
        End Function

        ''' <summary>
        ''' Queries the user id of the specified user.
        ''' </summary>
        ''' <param name="queryValue">Specifies the value for query</param>
        ''' <param name="loginName">Receives the login name of the found user</param>
        ''' <returns>Returns the user id of the specified user.</returns>
        Private Function SearchUserID(ByVal queryValue As String, ByRef loginName As String) As String
            Dim userId As String = "-1"
            Dim rows As DataRow() = Nothing

            If Me.m_SiteUserGroup Is Nothing Then
                InitializeSiteUserGroupTable()
                LoadSiteUserGroupTable(False)
            End If

            ' An empty or Nothing value skips every lookup and returns "-1". loginName is then
            ' left as the caller passed it.
            If Not String.IsNullOrEmpty(queryValue) Then
                Try
                    If Not Me.m_SiteUserGroup Is Nothing Then
                        rows = Me.m_SiteUserGroup.Select("LoginName LIKE " & StringFormat.Quotes("%\" & SqlText.EscapeWildcardUnquoted(queryValue)) & " OR Email = " & StringFormat.Quotes(queryValue) & " OR Name = " & StringFormat.Quotes(queryValue))
                        If rows IsNot Nothing Then
                            If rows.Length = 1 Then
                                userId = rows(0).Item(0).ToString
                                loginName = rows(0).Item(2).ToString
                            Else
                                rows = Nothing
                                ' When the combined query gave zero or several rows, each
                                ' criterion is tried alone in this order: login suffix, exact
                                ' login, email, name. The chain stops at the first criterion that
                                ' returns any rows. Several rows from the login suffix step
                                ' therefore yield -2 even if an exact email would have matched
                                ' only one.
                                rows = Me.m_SiteUserGroup.Select("LoginName LIKE " & StringFormat.Quotes("%\" & SqlText.EscapeWildcardUnquoted(queryValue)))

                                If rows IsNot Nothing AndAlso rows.Length <= 0 Then
                                    rows = Nothing
                                    rows = Me.m_SiteUserGroup.Select("LoginName=" & StringFormat.Quotes(queryValue))

                                    If rows IsNot Nothing AndAlso rows.Length <= 0 Then
                                        rows = Nothing
                                        rows = Me.m_SiteUserGroup.Select("Email=" & StringFormat.Quotes(queryValue))

                                        If rows IsNot Nothing AndAlso rows.Length <= 0 Then
                                            rows = Nothing
                                            rows = Me.m_SiteUserGroup.Select("Name=" & StringFormat.Quotes(queryValue))
                                        End If
                                    End If
                                End If

                                If rows IsNot Nothing Then
                                    ' The outcome codes are "1 row" for the ID and login name,
                                    ' "several rows" for "-2" with an empty login name, and "none"
                                    ' for "-1" with an empty login name.
                                    If rows.Length = 1 Then
                                        userId = rows(0).Item(0).ToString
                                        loginName = rows(0).Item(2).ToString
                                    ElseIf rows.Length > 1 Then
                                        userId = "-2"
                                        loginName = ""
                                    Else
                                        userId = "-1"
                                        loginName = ""
                                    End If
                                End If
                            End If
                        End If

                    End If
                Catch ex As Exception
                    userId = "-1"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "SearchUserID", "User Group ID not found", ex.Message)
                Finally
                    rows = Nothing
                End Try
            End If

            Return userId
        End Function

        ''' <summary>
        ''' Resolves a principal by using the people web service of the web site.
        ''' </summary>
        ''' <param name="principalValue">The string that must be resolved to a principal object. This can be the account name of a user or group in the form of DOMAIN\name, or the e-mail address of the user.</param>
        ''' <returns>Returns the user id of the resolved principal, -1 if none or -2 if more than one is found.</returns>
        Friend Function ResolvePrincipal(ByVal principalValue As String) As String

            Dim peopleWebSite As Pelvera.SharePoint.Remoting.PeopleManagement.People = Nothing

            Dim returnValue As Integer = -1 '-1 no user

            Dim internalName As String = String.Empty

            Dim regex As Regex = New Regex("\s")

            If m_FailedPrincipals.Contains(principalValue) Then
                Return "-1"
            End If

            Try
                peopleWebSite = New Pelvera.SharePoint.Remoting.PeopleManagement.People()

                ' m_WebUrl is expected to have no trailing slash; the Client OM constructor trims
                ' it. A trailing slash would produce "//_vti_bin/People.asmx".
                peopleWebSite.Url = Me.m_WebUrl & "/_vti_bin/People.asmx"
                peopleWebSite.Credentials = Me.RequestManager.Credentials
                Me.RequestManager.AssociateCredentialConfiguration(peopleWebSite, Me.m_WebUrl)

                'Gets the PrincipalInfo[]. 
                Dim result As PrincipalInfo() = peopleWebSite.ResolvePrincipals(New String() {principalValue}, SPPrincipalType.All, True)

                If result IsNot Nothing Then
                    For Each principalInfo As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo In result

                        If principalInfo.IsResolved Then
                            ' The first resolved entry supplies the ID. A second resolved entry
                            ' turns the result into -2 and ends the loop, so a -2 is never
                            ' overwritten by a later entry.
                            If returnValue = -1 Then
                                returnValue = principalInfo.UserInfoID
                            Else
                                returnValue = -2
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResolvePrincipal", "More than one principal object are resolved")
                                Exit For
                            End If
                        Else
                            ' An unresolved entry only counts as ambiguous with two or more
                            ' suggested matches. With exactly one suggestion it is ignored, and
                            ' the result stays -1 unless another entry resolved. This branch does
                            ' not exit the loop.
                            If principalInfo.MoreMatches IsNot Nothing AndAlso principalInfo.MoreMatches.Length > 1 Then
                                returnValue = -2
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResolvePrincipal", "More than one principal object are found, but unresolved")
                            End If
                        End If
                    Next
                End If

                result = Nothing
            Catch ex As SoapException
                returnValue = -1
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "ResolvePrincipal", principalValue, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
            Catch ex As Exception
                returnValue = -1
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "ResolvePrincipal", principalValue, ex.Message)
            Finally
                If peopleWebSite IsNot Nothing Then
                    peopleWebSite.Dispose()
                    peopleWebSite = Nothing
                End If
            End Try


            ' Only a -1 outcome is remembered, and that includes a -1 set by either catch block.
            ' After one failed call, every later call on this object with the same value returns
            ' "-1" without contacting the service. A -2 (ambiguous) outcome is not cached, so it
            ' is asked again every time.
            If returnValue = -1 Then
                'Setting this value so that we need not call this web service again.
                m_FailedPrincipals.Add(principalValue)
            End If

            Return returnValue.ToString()

        End Function


#End Region

    End Class

#End Region

End Namespace
