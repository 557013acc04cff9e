' Lazily loads and caches the collections of a remote SharePoint web: child webs, lists, fields,
' role definitions, content types, and site users and groups. Each property checks its backing
' field and fills it on first read, using CSOM calls for the 2010 family and later and SOAP
' services for older families. Reset methods clear or rebuild a cache so the next read fetches
' again. Most failures are written to ErrorLog and swallowed, so callers can get Nothing or partly
' filled collections instead of an exception. Option Compare Text makes the = and Like string
' comparisons in this file case-insensitive, while String.Equals stays ordinal.
Option Compare Text

Imports System.Globalization
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.SharePoint.Remoting.Schema.SiteUserGroup
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting

Partial Public Class SPWeb
    Implements IDisposable, IRemoteObject, ICopyable(Of SPWeb, Schema.XWebCreate, Schema.XWebUpdate)

#Region "variables"

    Private errorMessage As String

    Private _rootweb As SPWeb
    Private _parentWeb As SPWeb
    Private _languageID As Integer
    Private _calendarType As Short
    Private _time24Hour As Boolean
    Private _lastModified As DateTime

    Private _childsites As SPWebCollection
    Private _fields As SPFieldCollection
    Private _roleDefinitions As SPRoleDefinitionCollection
    Private _siteGroups As SPUserGroupCollection
    Private _siteUsers As SharePointUserCollection
    Private _allSiteGroups As SPUserGroupCollection
    Private _allSiteUsers As SharePointUserCollection
    Private _status As Dictionary(Of Integer, String)

    Private _spContentTypeCollection As SPContentTypeCollection
    Private _fillInFieldAppendType As FillInFieldAppendType
    Private _area As Area

    ''' <summary>
    ''' Guid.Empty marks web metadata as not yet loaded; CalendarType and TimeFormat call
    ''' LoadWebMetadata while it is empty.
    ''' </summary>
    Private _webGuid As Guid
    Private _inheritsPermissions As Boolean

    Private _requestManager As HttpRequestManager
    Private _spSiteUserGroup As UserGroupDataTable
    ''' <summary>
    ''' The export rule the cached _lists was loaded with. Nothing means the lists were loaded
    ''' without a rule by Lists or CacheListLocally.
    ''' </summary>
    Private _listsExportRule As String

#End Region

    Public ReadOnly Property CalendarType() As Short
        Get
            ' After the CSOM LoadWebProperties has set _webGuid, this load is skipped and
            ' _calendarType is returned as it stands.
            If _webGuid.Equals(Guid.Empty) Then LoadWebMetadata()
            Return _calendarType
        End Get
    End Property

    Public ReadOnly Property TimeFormat() As String
        Get
            If _webGuid.Equals(Guid.Empty) Then LoadWebMetadata()
            ' Returns the Boolean as the text "True" or "False", not as a time pattern.
            Return CStr(_time24Hour)
        End Get
    End Property

    Public ReadOnly Property LastModified() As DateTime
        Get
            ' DateTime.MinValue is the unloaded marker, so a load that leaves it unchanged is
            ' tried again on the next read.
            If _lastModified = DateTime.MinValue Then
                If Version.Family > SPVersionFamily.SharePoint2007 Then
                    SetLastModified()
                Else
                    LoadWebMetadata()
                End If
            End If
            Return _lastModified
        End Get
    End Property

    Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
        Get
            Return _requestManager
        End Get
    End Property

    Public ReadOnly Property Webs() As SPWebCollection
        Get
            Dim collected As SPWebCollection = _childsites
            Try
                ' The collection is kept only once its request has ended. If the request throws, the
                ' collection is returned but not kept, so the next read sends a new request.
                If collected Is Nothing Then
                    collected = New SPWebCollection(Me)
                    _requestManager.SendRequest(RequestType.CollectSubWeb, collected, False, "")
                    _childsites = collected
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "Webs", ex.Message)
            End Try
            Return collected
        End Get
    End Property

    Public ReadOnly Property Lists() As SPListCollection
        Get
            Try
                ' An empty collection counts as not loaded, so a web with no lists sends a new
                ' request on every read. A non-empty collection is returned whatever export rule
                ' it was loaded with.
                If _lists Is Nothing OrElse _lists.Count = 0 Then
                    _lists = New SPListCollection(Me)
                    ' Clearing the rule lets a later GetFilteredListCollection(Nothing) reuse this
                    ' unfiltered collection, because String.Equals(Nothing, Nothing) is True.
                    _listsExportRule = Nothing
                    _requestManager.SendRequest(RequestType.CollectListWithXmlResult, _lists, False, "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "Lists", ex.Message)
            End Try
            Return _lists
        End Get
    End Property

    Public Sub CacheListLocally()
        Try
            ' The cache file is named after the web ID under LocalCachingPath, the same path
            ' GetListbyTitle reads, so an existing file is never rewritten here.
            If IsLocalCachingRequired AndAlso Not System.IO.File.Exists(String.Format("{0}\{1}.XML", LocalCachingPath, ID.ToString())) Then
                ' Replaces the shared _lists with the collection filled while caching.
                _lists = New SPListCollection(Me)
                _listsExportRule = Nothing
                _requestManager.SendRequest(RequestType.CollectListAndCache, _lists, False, String.Format("{0}\{1}.XML", LocalCachingPath, ID.ToString()))
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CacheListLocally", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the cached list XML written by CacheListLocally for the first list whose URL equals
    ''' url or is a parent of it, and returns Nothing when the file is missing or nothing matches.
    ''' </summary>
    Public Function GetListbyTitle(ByVal url As String) As SPList
        Dim list As SPList = Nothing
        Dim reader As XmlReader
        Dim settings As New XmlReaderSettings()
        reader = Nothing

        Try
            ' Fragment conformance lets the reader accept the cached file even if it has several
            ' top-level elements.
            settings.ConformanceLevel = ConformanceLevel.Fragment
            reader = XmlReader.Create(String.Format("{0}\{1}.XML", LocalCachingPath, ID.ToString()), settings)
            reader.MoveToElement()

            While reader.Read()
                ' Every element except the Lists wrapper is treated as one list entry.
                If reader.NodeType = XmlNodeType.Element AndAlso Not String.Equals("Lists", reader.Name, StringComparison.InvariantCultureIgnoreCase) Then
                    Dim defaultViewUrl As String = reader.GetAttribute("DefaultViewUrl")
                    Dim webFullUrl As String = reader.GetAttribute("WebFullUrl")
                    Dim listUrl As String = String.Empty
                    Dim folderUrl As String = String.Empty

                    If Not String.IsNullOrEmpty(defaultViewUrl) Then
                        Try
                            ' Strips the view page from the default view URL. For "/sites/a/Shared
                            ' Documents/Forms/AllItems.aspx" this gives "/sites/a/Shared
                            ' Documents/Forms", and the next step removes "/Forms" too.
                            folderUrl = defaultViewUrl.Substring(0, defaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                            If folderUrl.EndsWith("/Forms") Then folderUrl = folderUrl.Substring(0, folderUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()

                            ' When this web's Url ends with the list's web-relative URL, that tail
                            ' is cut off before the folder is appended. For a Url of X &
                            ' "/sites/a" and WebFullUrl "/sites/a" the result is X &
                            ' "/sites/a/Shared Documents".
                            If Me.Url.EndsWith(webFullUrl, True, CultureInfo.InvariantCulture) Then
                                listUrl = Me.Url.Remove(Me.Url.LastIndexOf(webFullUrl, StringComparison.InvariantCultureIgnoreCase)) & folderUrl
                            Else
                                listUrl = Me.Url & folderUrl
                            End If

                            ' Matches the list URL itself or any item path below it, for example
                            ' url = listUrl & "/Item.aspx".
                            If String.Equals(listUrl, url, StringComparison.InvariantCultureIgnoreCase) OrElse url.Trim().ToLowerInvariant() Like listUrl.Trim().ToLowerInvariant() & "/*" Then
                                Dim listDocument As New XmlDocument()
                                ' ReadOuterXml moves the reader past this element, which causes no
                                ' trouble because the loop ends right after a match.
                                listDocument.LoadXml(reader.ReadOuterXml())
                                Dim listNode As XmlNode = listDocument.DocumentElement

                                ' Lists for the 2007 family and older are built from the cached
                                ' XML; newer ones are fetched live through CSOM by the ID held in
                                ' the cache.
                                If RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                                    list = New SPList(CType(listNode, XmlElement), Me)
                                Else
                                    Dim clientList As Microsoft.SharePoint.Client.List = RequestManager.CSOM.GetListByID(Me, listNode.Attributes("ID").Value)
                                    list = New SPList(clientList, Me)
                                End If

                                ' The web's FillInFieldAppend setting is carried over to the
                                ' returned list.
                                list.FillInFieldAppend = FillInFieldAppend
                                Exit While
                            End If
                        Catch ex As Exception
                            ' A failure on one entry is logged and the scan goes on with the next
                            ' element.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListbyTitle - Inner", ex.Message)
                        End Try
                    End If
                End If
            End While
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListbyTitle", ex.Message)
        Finally
            If reader IsNot Nothing Then reader.Close()
        End Try

        Return list
    End Function

    ''' <summary>
    ''' Shares _lists with Lists. The cached collection is returned only when it was loaded by an
    ''' earlier call with the same rule; otherwise the lists are requested again for exportRule.
    ''' </summary>
    Default Public ReadOnly Property GetFilteredListCollection(ByVal exportRule As String) As SPListCollection
        Get
            Try
                ' The collection is rebuilt whenever the requested rule differs from the one it
                ' was loaded with, so calls that alternate between rules send a request each time.
                If _lists Is Nothing OrElse Not String.Equals(_listsExportRule, exportRule) Then
                    _lists = New SPListCollection(Me, exportRule)
                    _listsExportRule = exportRule
                    _requestManager.SendRequest(RequestType.CollectListByExportCondition, _lists, False, "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetFilteredListCollection", ex.Message)
            End Try
            Return _lists
        End Get
    End Property

    Public ReadOnly Property Fields() As SPFieldCollection
        Get
            ' Stays Nothing when the fetch returns Nothing, so the next read tries again. Fetch
            ' exceptions are not caught here and reach the caller.
            If _fields Is Nothing Then
                Dim xmlFieldsCollection As XmlElement
                If Me.Version.Family >= SPVersionFamily.SharePoint2010 Then
                    xmlFieldsCollection = Me.RequestManager.CSOM.GetFieldsXml(Me)
                Else
                    xmlFieldsCollection = Me.RequestManager.Soap.GetFieldsCollection(Me.Url)
                End If

                LoadFields(xmlFieldsCollection)
            End If
            Return _fields
        End Get
    End Property

    Public ReadOnly Property RoleDefinitions() As SPRoleDefinitionCollection
        Get
            PrepareRoleDefinitions()
            Return _roleDefinitions
        End Get
    End Property

    Public ReadOnly Property ContentTypes() As SPContentTypeCollection
        Get
            If _spContentTypeCollection Is Nothing Then
                _spContentTypeCollection = New SPContentTypeCollection(Me)
                ' Loaded once on first read with no error handling; later reads return the same
                ' instance.
                _spContentTypeCollection.LoadContentTypes()
            End If
            Return _spContentTypeCollection
        End Get
    End Property

    Public ReadOnly Property AssociatedArea() As Area
        Get
            Return _area
        End Get
    End Property

    ''' <summary>
    ''' Defaults used before any server data is loaded; the cached collections are cleared so they
    ''' load on demand.
    ''' </summary>
    Private Sub InitializeProperties()
        _title = String.Empty
        _url = String.Empty
        _description = String.Empty
        _language = 1033
        _fields = Nothing
        _roleDefinitions = Nothing
        _spContentTypeCollection = Nothing
    End Sub

    ''' <summary>
    ''' Reads the web's basic attributes from SOAP XML; a missing attribute raises an exception that
    ''' reaches the caller.
    ''' </summary>
    Private Sub LoadWebProperties(ByVal webElement As XmlElement)
        _title = webElement.Attributes("Title").Value
        _url = webElement.Attributes("Url").Value
        _description = webElement.Attributes("Description").Value
        _language = Convert.ToInt32(webElement.Attributes("Language").Value)

        ' Clears the field, role, user and group caches so they reload for the new data; lists,
        ' child webs and content types are kept.
        _fields = Nothing
        _roleDefinitions = Nothing

        _siteGroups = Nothing
        _allSiteUsers = Nothing
        _siteUsers = Nothing
        _allSiteGroups = Nothing

        SetLastModified()
    End Sub

#Region "Load-cSOM"
    ''' <summary>
    ''' CSOM counterpart of the XML overload. It leaves _url as it is, and HasUniqueRoleAssignments
    ''' must already be loaded on the client object or CSOM throws.
    ''' </summary>
    Private Sub LoadWebProperties(ByVal web As Web)
        _title = web.Title
        _description = web.Description
        _language = web.Language

        _fields = Nothing
        _roleDefinitions = Nothing

        _siteGroups = Nothing
        _allSiteUsers = Nothing
        _siteUsers = Nothing
        _allSiteGroups = Nothing
        _inheritsPermissions = Not web.HasUniqueRoleAssignments

        _language = web.Language
        _languageID = web.Language
        ' A non-empty ID marks metadata as loaded, so CalendarType and TimeFormat stop calling
        ' LoadWebMetadata.
        _webGuid = web.Id

        SetLastModified()
    End Sub
#End Region

    ''' <summary>
    ''' This method is used to retrieve the SharePoint users associated with a specific group.
    ''' </summary>
    ''' <param name="groupName">Specified group name</param>
    ''' <returns>SharePoint User Collection</returns>
    ''' <remarks></remarks>
    Public Function GetAssociateUsersFromGroup2007(ByVal groupName As String) As SharePointUserCollection

        Dim groupDetail As XmlElement = Nothing
        Dim userGroup As UserGroup = Nothing

        ' Returns an empty collection when the service returns no node, and Nothing when anything
        ' throws, because the Catch ends the function without a Return.
        Try
            userGroup = New UserGroup()

            ' A UserGroup SOAP proxy is pointed at this web's user-group service URL and given the
            ' request manager's credentials before the call.
            userGroup.Url = HttpRequestManager.GetManagementUrl(Me.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
            userGroup.Credentials = Me.RequestManager.Credentials

            ' Declared As Object, so AddToCollection below is a late-bound call resolved at run
            ' time.
            Dim userResult As Object = New SharePointUserCollection(Me)

            Me.RequestManager.AssociateCredentialConfiguration(userGroup, Me.Url)
            Dim x As XmlNode = userGroup.GetUserCollectionFromGroup(groupName)

            If x IsNot Nothing Then

                Dim userx = New XmlDocument()
                userx.LoadXml(x.OuterXml)

                ' The node is copied into its own document so GetElementsByTagName finds User
                ' elements anywhere below it.
                For Each a As XmlNode In userx.GetElementsByTagName("User")
                    Dim user As SharePointUser = New SharePointUser(Me, a, False)
                    userResult.AddToCollection(user)
                Next

            End If

            Return CType(userResult, SharePointUserCollection)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAssociateUsersFromGroup2007", ex.Message)
        End Try
    End Function

#Region "Initialize From Xml"

    ''' <summary>
    ''' Replaces _fields only when xmlField is not Nothing, so a failed fetch keeps the previous
    ''' collection. A field that fails to build is logged and skipped.
    ''' </summary>
    Private Sub LoadFields(ByVal xmlField As XmlElement)

        Try
            If Not xmlField Is Nothing Then
                _fields = New SPFieldCollection(Me)

                Dim spField As SPField = Nothing
                For Each spXmlField As XmlElement In xmlField.ChildNodes
                    Try
                        spField = New SPField(Me, spXmlField)
                        _fields.Add(spField)
                        ' _ModerationStatus is compared case-insensitively under Option Compare
                        ' Text, and _status is replaced each time such a field is met.
                        If spField.InternalName = "_ModerationStatus" Then
                            _status = New Dictionary(Of Integer, String)
                            Try
                                For Each x As XmlElement In spXmlField("CHOICES")
                                    Dim statusText As String = x.InnerText.Trim()
                                    ' Each choice starts with its numeric ID before ";#". For
                                    ' "2;#Pending" the substring "2" gives key 2. A choice without
                                    ' ";#" or with a repeated ID throws, which ends reading the
                                    ' remaining choices but keeps the field.
                                    Dim statusIDString As Integer = Convert.ToInt32(statusText.Substring(0, statusText.IndexOf(";#")))
                                    Dim statusName As String = SPUtility.TrimTaggedID(statusText)
                                    _status.Add(statusIDString, statusName)
                                Next
                            Catch ex As System.Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Load", "Fetching moderation status information", ex.Message)
                            End Try
                        End If
                    Catch ex As System.Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Load", "Preparing spfields from xmlelements", ex.Message, spXmlField.OuterXml)
                    End Try
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Load", "Preparing spfields from xmlelements", ex.Message)
        Finally
            xmlField = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' For the 2003 family each role's permissions are requested by name over SOAP; other families
    ''' build the role from its XML element. A role that fails is logged and skipped.
    ''' </summary>
    Private Sub LoadRoleDefinitions(ByVal xmlNodeRoleDefs As XmlNode)

        Try
            If Not xmlNodeRoleDefs Is Nothing Then
                _roleDefinitions = New SPRoleDefinitionCollection(Me)

                Dim role As SPRoleDefinition = Nothing

                Dim xmlDoc As New XmlDocument()
                ' The node is copied into a new document so that Role elements are searched across
                ' its whole subtree.
                xmlDoc.LoadXml(xmlNodeRoleDefs.OuterXml)

                For Each roleDefinition As XmlElement In xmlDoc.GetElementsByTagName("Role")
                    Try
                        If Version.Family = SPVersionFamily.SharePoint2003 Then
                            Dim reqRes = Me.RequestManager.Soap.GatherPermissionFor2003(Me.Url, roleDefinition.Attributes("Name").Value, Me)
                            role = New SPRoleDefinition(Me, reqRes)
                            _roleDefinitions.AddToCollection(role)
                        Else
                            role = New SPRoleDefinition(Me, roleDefinition, False)
                            _roleDefinitions.AddToCollection(role)
                        End If

                    Catch ex As System.Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "Load", "Preparing Role definitions from xmlelements-inner", ex.Message, roleDefinition.OuterXml)
                    End Try
                Next
            End If
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "Load", "Preparing RoleDefinitions from xmlelements-outer", ex.Message)
        Finally
            xmlNodeRoleDefs = Nothing
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Always fetches again, unlike Fields, and goes through LoadFields, so a Nothing result leaves
    ''' the current collection in place.
    ''' </summary>
    Public Sub ResetFieldCollection()
        Try
            Dim xmlFieldsCollection As XmlElement
            If Me.Version.Family >= SPVersionFamily.SharePoint2010 Then
                xmlFieldsCollection = Me.RequestManager.CSOM.GetFieldsXml(Me)
            Else
                xmlFieldsCollection = Me.RequestManager.Soap.GetFieldsCollection(Me.Url)
            End If

            LoadFields(xmlFieldsCollection)
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResetFieldCollection", ex.Message)
        End Try
    End Sub

    Public Sub ResetRoleCollections()
        Try
            ' Clearing first forces PrepareRoleDefinitions to rebuild instead of returning the
            ' cache.
            _roleDefinitions = Nothing
            PrepareRoleDefinitions()
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResetRoleCollection", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the role collection once, in one of three ways: from the root web's roles for portal
    ''' subsites, through CSOM for the 2010 family and later, or from SOAP XML for older families.
    ''' </summary>
    Public Sub PrepareRoleDefinitions()
        Try
            If _roleDefinitions Is Nothing Then
                If IsPortalSubsite Then
                    Dim rootWeb As SPWeb = GetRootWeb(Me)
                    Dim role As SPRoleDefinition = Nothing
                    ' With no root web the collection stays Nothing, so the next call tries again.
                    If rootWeb IsNot Nothing Then
                        Dim rootRoles As SPRoleDefinitionCollection = rootWeb.RoleDefinitions
                        _roleDefinitions = New SPRoleDefinitionCollection(Me)
                        Dim permissionDocument As XmlDocument = PermissionXMlDocument

                        For Each permission As XmlNode In permissionDocument.GetElementsByTagName("Permission")
                            ' Only permission entries without a UserLogin attribute are used; each
                            ' one whose RoleName exactly equals a root role name adds one role, so
                            ' repeated entries add repeated roles.
                            If permission.Attributes("UserLogin") Is Nothing Then
                                For Each rootRole As SPRoleDefinition In rootRoles
                                    If String.Equals(rootRole.Name, permission.Attributes("RoleName").Value) Then
                                        Dim memberID As Long = CLng(permission.Attributes("MemberID").Value)
                                        ' The numeric Mask is cast to SPRights and converted to
                                        ' the matching base permissions for the new role.
                                        Dim rights As SPRights = CType(CInt(permission.Attributes("Mask").Value), SPRights)
                                        Dim basePermission As SPBasePermission = SPUtility.ConvertRightsToBasePermission(rights)
                                        Dim requestResult As New RoleDefinitionRequestResult(memberID, permission.Attributes("RoleName").Value, "", SPRoleType.None, basePermission, rights)
                                        requestResult.Rights = rights
                                        requestResult.Permissions = basePermission
                                        role = New SPRoleDefinition(Me, requestResult)
                                        _roleDefinitions.AddToCollection(role)
                                    End If
                                Next
                            End If
                        Next
                    End If
                ElseIf Version.Family >= SPVersionFamily.SharePoint2010 Then
                    _roleDefinitions = New SPRoleDefinitionCollection(Me)
                    Dim clientRoles As RoleDefinitionCollection = RequestManager.CSOM.GetRoleDefinitions(Me)
                    For Each clientRole As RoleDefinition In clientRoles
                        _roleDefinitions.AddToCollection(New SPRoleDefinition(Me, clientRole))
                    Next
                Else
                    Dim roleDefinitionsNode As XmlNode = RequestManager.Soap.GetRoleDefinitionsXml(Url, Me)
                    LoadRoleDefinitions(roleDefinitionsNode)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "PrepareRoleDefinitions", "Preparing Roledefinitions from xmlelements", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each of the two caches is loaded on its own, so a group load that throws also skips the user
    ''' load for that call.
    ''' </summary>
    Public Sub PrepareSiteGroups()
        Try
            If _siteGroups Is Nothing Then LoadSiteGroups()
            If _siteUsers Is Nothing Then LoadSiteUsers()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "PrepareRoleDefinitions", "Preparing Roledefinitions from xmlelements", ex.Message)
        End Try
    End Sub

    Public ReadOnly Property PermissionRoot() As SPWeb
        Get
            ' The result is cached; if the lookup returns Nothing it is tried again on the next
            ' read.
            If _rootweb Is Nothing Then _rootweb = FindPermissionRoot(Me)
            Return _rootweb
        End Get
    End Property

    Public ReadOnly Property ParentWeb() As SPWeb
        Get
            ' Loaded once and then cached in _parentWeb.
            If _parentWeb Is Nothing Then LoadParentWeb()
            Return _parentWeb
        End Get
    End Property

    ''' <summary>
    ''' This method checks whether the publishing feature is activated on the top-level site.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsPublishingFeatureActivated() As Boolean

        Dim IsPublishingActivated As Boolean = False
        Dim featureID = "f6924d36-2fa8-4f0b-b16d-06b7250180fa"

        Dim newobject As New WebManagement.Webs()
        ' Features are read from the web service of the top-level site, not from this web.
        newobject.Url = HttpRequestManager.GetManagementUrl(Me.TopSiteUrl, HttpRequestManager.SPWebServiceManagementName.Web)
        newobject.Credentials = Me.RequestManager.Credentials

        Me.RequestManager.AssociateCredentialConfiguration(newobject, Me.TopSiteUrl)

        Try

            Dim actFeature As String = newobject.GetActivatedFeatures()
            If actFeature.Contains(featureID) Then
                IsPublishingActivated = True
            End If

        Catch ex As SoapException
            ' For a SoapException the server's message is carried in Detail when present, else in Message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "IsPublishingFeatureActivated-soap", If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "IsPublishingFeatureActivated", ex.Message)
        Finally
            ' The SOAP proxy is disposed whether or not the call succeeds.
            newobject.Dispose()
        End Try

        Return IsPublishingActivated
    End Function

    ''' <summary>
    ''' This property is used to retrieve information about users and permission levels for a specific site(Web Site Properties) only.
    ''' </summary>
    ''' <remarks>This information contains the conbination of site user, site associated group and site permission</remarks>
    Public ReadOnly Property SiteUserGroup() As UserGroupDataTable
        Get
            Try
                ' The table is built once, in non-all mode, and cached until
                ' ResetSiteUserGroupTable clears it.
                If Me._spSiteUserGroup Is Nothing Then
                    InitializeSiteUserGroupTable()
                    LoadSiteUserGroupTable(False)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "SiteUserGroup", ex.Message)
            End Try
            Return Me._spSiteUserGroup
        End Get
    End Property

    Public ReadOnly Property UserGroupCollection() As SPUserGroupCollection
        Get
            PrepareSiteGroups()
            Return Me._siteGroups
        End Get
    End Property

    Public ReadOnly Property UserPermissions() As SharePointUserCollection
        Get
            PrepareSiteGroups()
            Return Me._siteUsers
        End Get
    End Property

    Private _topSiteUrl As String
    Public ReadOnly Property TopSiteUrl As String
        Get
            ' A blank value counts as not loaded, so an empty lookup result is retried on every
            ' read.
            If String.IsNullOrWhiteSpace(_topSiteUrl) Then
                _topSiteUrl = SPSite.GetTopSiteUrl(Me.Url, Me.RequestManager)
            End If
            Return _topSiteUrl
        End Get
    End Property

    Public ReadOnly Property AllUsers() As SharePointUserCollection
        Get
            ' No cache check here: every read rebuilds the table in all mode and replaces
            ' _spSiteUserGroup.
            InitializeSiteUserGroupTable()
            LoadSiteUserGroupTable(True)
            Return Me._allSiteUsers
        End Get
    End Property

    Public ReadOnly Property AllUserGroups() As SPUserGroupCollection
        Get
            ' If SiteUserGroup already built the table in non-all mode, no reload happens and
            ' whatever that load left in _allSiteGroups is returned.
            If Me._spSiteUserGroup Is Nothing Then
                InitializeSiteUserGroupTable()
                LoadSiteUserGroupTable(True)
            End If
            Return Me._allSiteGroups
        End Get
    End Property

    ''' <summary>
    ''' Clears the cached table so the next SiteUserGroup or AllUserGroups read rebuilds it.
    ''' </summary>
    Friend Sub ResetSiteUserGroupTable()
        Try
            If Me._spSiteUserGroup IsNot Nothing Then
                _spSiteUserGroup = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property AssociatedSearchService() As SearchService
        Get
            ' LoadSearchService runs on every read before the cached service is returned.
            LoadSearchService()
            Return Me._searchService
        End Get
    End Property

    Public Property FillInFieldAppend As FillInFieldAppendType
        Get
            Return _fillInFieldAppendType
        End Get
        Set(ByVal value As FillInFieldAppendType)
            _fillInFieldAppendType = value
        End Set
    End Property

    Public ReadOnly Property IsRequestExecutorHandleAvailable As Boolean
        Get
            ' Based on the request manager's version family, while most members of this class
            ' check Version.Family.
            Return Me.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010
        End Get
    End Property

    Public ReadOnly Property IsPortalSite() As Boolean
        Get
            ' Not cached; every read asks SPSite with the current Url and request manager.
            Return SPSite.InPortalSite(Url, RequestManager)
        End Get
    End Property

#Region "IerrorMessage declaration"
    Public ReadOnly Property UserInfoErroMessage() As String
        Get
            Return errorMessage
        End Get
    End Property
#End Region

End Class
End Namespace
