' Builds SharePointWeb instances and reads and changes the users and role memberships of a
' SharePoint web. Every constructor first calls ClearState and then sets the connection or session
' before loading from a parent web, an XML element or a client-object-model Web. SyncUsers reports
' each user it finds to an IAssignmentHandler. It reads role assignments through the client object
' model when the version family is 2 or higher, and through the UserGroup SOAP service otherwise,
' and then always reads the cache file as well. AddUsersToGroup and RemoveUserFromAllRoles call
' the SOAP service against this web's URL, or against the root's parent web when this web is not
' visible. Option Compare Text makes every = and <> string comparison in the file
' case-insensitive.
Option Compare Text

#Region "Imports"

Imports System.Collections.Specialized
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UserGroupManagement
Imports Pelvera.SharePoint.Remoting.PeopleManagement
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync
Imports SearchQueries

#End Region


Namespace SiteManagement
    Partial Public Class SharePointWeb

#Region "Fields"

        ''' <summary>
        ''' Field initializers run before each constructor body, so these starting values are in
        ''' place before the ClearState call that every constructor makes first.
        ''' </summary>
        Private _pendingEntries As List(Of FieldDefinition.FieldSchemaReader.FieldSetting) = New List(Of FieldDefinition.FieldSchemaReader.FieldSetting)()
        Private _errorCount As Integer = 0
        Private _groupCount As Integer = 0
        Private _batchSize As Integer = 0
        Private _siteUrl2 As String = String.Empty
        ''' <summary>
        ''' These start from resource accessors evaluated once per instance, not from literals.
        ''' </summary>
        Private _culture As String = Resources2.MessageStrings.giy()
        Private _isCopying As Boolean = False
        Private _defaultDomain As String = Resources2.MessageStrings.fqh()
        Private _revision As UInteger = 2070
        Private _assignmentCount As Integer = -330
        Private _errorCode As Integer = -1
        ''' <summary>
        ''' Typed as Object, so these hold boxed values, and callers must convert them back.
        ''' </summary>
        Private _defaultValue As Object = String.Empty
        Private _daylightSupport As Object = False
        Private _flags As Short = 1
        Private _isDirty As Boolean = False
        Private _description3 As String = String.Empty
        Private _ownerLabel As String = String.Empty
        Private _appendType As FillInFieldAppendType = FillInFieldAppendType.UseSharePointDefault
        Private _webId As Guid = Guid.Empty
        Private _allowEdit As Boolean = True
        Private _description2 As String = String.Empty
        Private _memberLogins As List(Of String) = New List(Of String)()
        Private _lastSyncTime As DateTime = DateTime.MinValue
        Private _scaleX As Double = 0
        Private _elapsedTime As Double = 0
        Private _isCancelled As Boolean = False
        Private _errorMessage As String = String.Empty
        Private _hasErrors As Boolean = False
        Private _isLoaded As Boolean = False
        Private _prefixText As String = ""
        Private _contentPath As String = ""
        Private _localeText As String = ""
        Private _fontSchemaURL As String = ""
        Private _cssClass As String = ""
        Private _email As String = ""
        Private _isEnabled As Boolean = False
        Private _hasCustomMaster As Boolean = False
        Private _isConnected As Boolean = False
        Private _contentTypes As List(Of ContentTypeInfo2) = New List(Of ContentTypeInfo2)()
        Private _availableContentTypes As List(Of ContentTypeInfo2) = New List(Of ContentTypeInfo2)()
        Private _hasUniquePermissions2 As Boolean = False

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Without a parent only the group name and URL are set: no session is assigned and neither
        ''' LoadSettings nor InitSiteFieldMap runs. With a parent, the new web shares the parent's
        ''' Session and _parentSettings before its settings and field map are loaded.
        ''' </summary>
        Public Sub New(ByVal groupName As String, ByVal url As String, ByVal parent As SharePointWeb)
            ClearState()
            _groupName = groupName
            _siteUrl = url
            If parent IsNot Nothing Then
                _managementClient = parent.Session
                _parentSettings = parent._parentSettings
                LoadSettings()
                InitSiteFieldMap()
            End If
        End Sub

        ''' <summary>
        ''' Sets only the connection and the values read from the element; unlike the SiteVersion
        ''' overload, it neither sets _parentSettings nor builds the site field map.
        ''' </summary>
        Friend Sub New(ByVal element As XmlElement, ByVal connection As SharePointConnection)
            ClearState()
            _managementClient = connection
            InitializeFromXml(element)
        End Sub

        ''' <summary>
        ''' Wraps a client-object-model Web that has already been fetched, using the connection's
        ''' client context for the normalized URL.
        ''' </summary>
        Friend Sub New(ByVal clientWeb As Microsoft.SharePoint.Client.Web, ByVal connection As SharePointConnection, ByVal url As String)
            ClearState()
            _managementClient = connection
            ' This asks for a context on the URL as given, before normalization; its return value
            ' is not kept.
            _managementClient.GetClientContext(url)
            ' When the end-of-URL check matches, TrimEnd strips every trailing slash, not just
            ' one; for example, ".../sites/a//" becomes ".../sites/a".
            If url.EndsWith(Resources2.MessageStrings.Ψ(), StringComparison.InvariantCultureIgnoreCase) Then
                url = url.TrimEnd("/"c)
            End If
            _siteUrl = url
            ' _siteUrl is assigned just above, so this context is requested for the trimmed URL
            ' read back through SiteUrl.
            _clientContext = Session.GetClientContext(SiteUrl)
            ' _web is set before InitializeFromWeb runs, so that step can see both the wrapped Web
            ' and its context.
            _web = clientWeb
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.fqq(), Resources2.MessageStrings.ªҺ())
            InitializeFromWeb(clientWeb)
        End Sub

        ''' <summary>
        ''' skipSiteType lets the caller skip InitializeSiteType, but InitSiteFieldMap always runs,
        ''' and only after _parentSettings has been set from siteVersion.
        ''' </summary>
        Friend Sub New(ByVal element As XmlElement, ByVal siteVersion As SiteVersion, ByVal connection As SharePointConnection, Optional ByVal skipSiteType As Boolean = False)
            ClearState()
            _managementClient = connection
            _parentSettings = siteVersion
            InitializeFromXml(element)
            If Not skipSiteType Then
                InitializeSiteType()
            End If
            InitSiteFieldMap()
        End Sub

        ''' <summary>
        ''' Reloads an existing instance from XML without calling ClearState first, unlike the
        ''' constructors.
        ''' </summary>
        Friend Sub LoadFromElement(ByVal element As XmlElement)
            InitializeFromXml(element)
        End Sub

#End Region

#Region "Users and Roles"

        ''' <summary>
        ''' Collects the web's users and passes each one to handler.OnCreateUnavailableUser, so the
        ''' same account can be reported by more than one source. Most failures are logged and the
        ''' loop goes on, but errors from GetWebRoleAssignments or from opening the client context
        ''' are not caught here.
        ''' </summary>
        Public Sub SyncUsers(ByVal handler As IAssignmentHandler)
            Dim reader As XmlReader
            Dim readerSettings As XmlReaderSettings
            Dim roleAssignments As List(Of RoleAssignment)
            Dim assignment As RoleAssignment
            Dim otherValue As String
            Dim isFlagged As Boolean
            Dim loginName As String
            Dim userName As String
            Dim extraValue As String
            Dim groupUser As SiteUser
            Dim userItem As ListItem
            Dim errorMessage As String
            Dim userCollection As XmlNode
            Dim userGroupService As UserGroup
            Dim roleMembers As NameValueCollection
            Dim topWeb As SharePointWeb
            Dim featureDoc As XmlDocument
            Dim roleNameList As List(Of String)
            Dim configDoc As XmlDocument
            Dim userLoginList As List(Of String)
            Dim roleNames As String()
            Dim memberUser As SiteUser
            Dim permissionUser As SiteUser
            Dim permissionMask As Long
            Dim basePermission As SPBasePermission
            Dim rights As SPRights
            Dim usersDoc As XmlDocument
            Dim webUser As SiteUser
            Dim cachedId As Integer
            Dim cachedName As String
            Dim cachedLogin As String
            Dim cachedValue7 As String
            Dim cachedType As String
            Dim cachedValue4 As String
            Dim cachedFlag As String
            Dim cachedValue6 As String
            Dim cachedValue8 As String
            Dim cachedValue9 As String

            ' The version family is cast to Integer; 2 and above take the client-object-model
            ' path, and lower values take the UserGroup SOAP path.
            If CInt(Version.VersionFamily) >= 2 Then
                roleAssignments = Session.ModernCollector.GetWebRoleAssignments(Me)
                ' The Using block disposes this context once every assignment has been processed.
                Using context As ClientContext = Session.GetClientContext(SiteUrl)
                    For Each assignment In roleAssignments
                        ' Reset for each assignment, so the log entry on failure shows an empty
                        ' login rather than the previous user's login whenever the failure comes
                        ' before LoginName is loaded.
                        loginName = String.Empty
                        Try
                            ' Only User principals are handled; groups and other principal types
                            ' are skipped without logging.
                            If assignment.Member.PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType.User Then
                                ' Each user costs one server round trip to load its item from the
                                ' site user information list by member Id.
                                userItem = context.Web.SiteUserInfoList.GetItemById(assignment.Member.Id)
                                context.Load(userItem)
                                context.ExecuteQuery()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gnb(), Resources2.MessageStrings.gnc())
                                If userItem(Resources2.MessageStrings.ekt()) IsNot Nothing Then
                                    userName = userItem(Resources2.MessageStrings.ekt()).ToString()
                                End If
                                ' A failure while reading the flag field is logged and treated as
                                ' False, so processing of this user continues.
                                Try
                                    If userItem(Resources2.MessageStrings.gkd()) IsNot Nothing Then
                                        ' The flag is True when the field text equals either of
                                        ' two resource values, ignoring case.
                                        If String.Equals(userItem(Resources2.MessageStrings.gkd()).ToString(), Resources2.MessageStrings.gke(), StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(userItem(Resources2.MessageStrings.gkd()).ToString(), Resources2.MessageStrings.gnd(), StringComparison.InvariantCultureIgnoreCase) Then
                                            isFlagged = True
                                        Else
                                            isFlagged = False
                                        End If
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gne(), ex.Message)
                                    isFlagged = False
                                End Try
                                If userItem(Resources2.MessageStrings.gkc()) IsNot Nothing Then
                                    extraValue = userItem(Resources2.MessageStrings.gkc()).ToString()
                                End If
                                If userItem(Resources2.MessageStrings.jwq()) IsNot Nothing Then
                                    otherValue = userItem(Resources2.MessageStrings.jwq()).ToString()
                                End If
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gnb(), Resources2.MessageStrings.gnf())
                                ' A second round trip loads the member itself, because LoginName
                                ' is not available until then.
                                context.Load(assignment.Member)
                                context.ExecuteQuery()
                                loginName = assignment.Member.LoginName
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gnb(), Resources2.MessageStrings.gng())
                                ' The SiteUser that FindGroup returns for the login is the object
                                ' handed to the handler.
                                groupUser = FindGroup(loginName)
                                handler.OnCreateUnavailableUser(groupUser)
                            End If
                        Catch ex As Exception
                            ' A failure on one assignment is logged together with whatever login
                            ' was loaded, and the loop moves on to the next assignment.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gnh(), ex.Message, loginName)
                        End Try
                    Next
                End Using
            Else
                ' These start as Nothing so the Finally block can tell whether the proxy was ever
                ' created.
                userGroupService = Nothing
                userCollection = Nothing
                errorMessage = String.Empty
                Try
                    userGroupService = New UserGroup()
                    ' The endpoint is built from SiteUrl, and credentials and SOAP authentication
                    ' are applied before the first service call.
                    userGroupService.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    userGroupService.Credentials = Session.Credentials
                    Session.ApplySoapAuthentication(userGroupService, SiteUrl)
                    ' The web's user collection is fetched before the branch below, but only the
                    ' branch for inherited permissions reads it.
                    userCollection = userGroupService.GetUserCollectionFromWeb()
                    Try
                        ' For unique permissions, users come from FeatureXml and ConfigXml,
                        ' combined with role definitions taken from the root web rather than from
                        ' this web.
                        If HasUniquePermissions Then
                            roleMembers = New NameValueCollection()
                            featureDoc = FeatureXml
                            topWeb = FindRoot(Me)
                            ' The user cache is loaded before ConfigXml is read.
                            LoadUserCache(False)
                            configDoc = ConfigXml
                            roleNameList = New List(Of String)()
                            userLoginList = New List(Of String)()
                            ' Feature nodes are split into two lists: nodes without the login
                            ' attribute name a role, and nodes with it name a user login.
                            For Each featureNode As XmlNode In featureDoc.GetElementsByTagName(Resources2.MessageStrings.gmf())
                                If featureNode.Attributes(Resources2.MessageStrings.gmg()) Is Nothing Then
                                    roleNameList.Add(featureNode.Attributes(Resources2.MessageStrings.ªª()).Value)
                                Else
                                    userLoginList.Add(featureNode.Attributes(Resources2.MessageStrings.gmg()).Value)
                                End If
                            Next
                            For Each role As RoleDefinitionItem In topWeb.WebInfo
                                ' List.Contains uses ordinal equality, so this role-name match is
                                ' case-sensitive even under Option Compare Text.
                                If roleNameList.Contains(role.Name) Then
                                    For Each binding As RoleBinding In role.Members
                                        For Each userNode As XmlNode In configDoc.GetElementsByTagName(Resources2.MessageStrings.Ί())
                                            ' The ids are compared as numbers via CDbl, so an
                                            ' attribute of "7.0" matches binding Id 7. Exit For
                                            ' records at most one entry for each binding in each
                                            ' role.
                                            If CDbl(userNode.Attributes(Resources2.MessageStrings.ebn()).Value) = binding.Id Then
                                                ' NameValueCollection.Add appends to an existing key
                                                ' with a comma, so member "12" in roles Read and
                                                ' Edit ends up as "Read,Edit", which is split again
                                                ' below.
                                                roleMembers.Add(CStr(binding.Id), role.Name)
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                            Next
                            ' Each member id is processed once, because AllKeys holds distinct
                            ' keys however many roles were added under them.
                            For Each memberId As String In roleMembers.AllKeys
                                For Each memberNode As XmlNode In configDoc.GetElementsByTagName(Resources2.MessageStrings.Ί())
                                    If memberNode.Attributes(Resources2.MessageStrings.ebn()).Value = memberId Then
                                        memberUser = New SiteUser(Me, CType(memberNode, XmlElement), False)
                                        ' Each user gets a fresh role collection that is filled
                                        ' only with the root web's definitions, looked up by name.
                                        memberUser.Roles = New RoleDefinitionCollection2(Me)
                                        roleNames = roleMembers(memberId).Split(","c)
                                        For Each roleName As String In roleNames
                                            memberUser.Roles.AddRoleDefinition(topWeb.WebInfo(roleName))
                                        Next
                                        handler.OnCreateUnavailableUser(memberUser)
                                    End If
                                Next
                            Next
                            ' Explicit logins are matched to config users ignoring case. Each
                            ' feature node whose attribute equals that user's id then yields one
                            ' permission user.
                            For Each login As String In userLoginList
                                For Each loginNode As XmlNode In configDoc.GetElementsByTagName(Resources2.MessageStrings.Ί())
                                    If String.Equals(login, loginNode.Attributes(Resources2.MessageStrings.gkk()).Value, StringComparison.InvariantCultureIgnoreCase) Then
                                        For Each permissionNode As XmlNode In featureDoc.GetElementsByTagName(Resources2.MessageStrings.gmf())
                                            If permissionNode.Attributes(Resources2.MessageStrings.gmh()).Value = loginNode.Attributes(Resources2.MessageStrings.ebn()).Value Then
                                                permissionUser = New SiteUser(Me, CType(loginNode, XmlElement), False)
                                                permissionMask = CLng(permissionNode.Attributes(Resources2.MessageStrings.gmh()).Value)
                                                ' The rights attribute must parse as an Integer; it
                                                ' is cast to SPRights and also converted to a base
                                                ' permission, and both are stored on the user.
                                                rights = CType(CInt(permissionNode.Attributes(Resources2.MessageStrings.gmi()).Value), SPRights)
                                                basePermission = PermissionConverter.ToBasePermission(rights)
                                                permissionUser.BasePermission = basePermission
                                                permissionUser.Rights = rights
                                                handler.OnCreateUnavailableUser(permissionUser)
                                            End If
                                        Next
                                    End If
                                Next
                            Next
                        Else
                            ' The SOAP response is reloaded into its own XmlDocument so
                            ' GetElementsByTagName can search it for user elements.
                            usersDoc = New XmlDocument()
                            usersDoc.LoadXml(userCollection.OuterXml)
                            For Each userElement As XmlElement In usersDoc.GetElementsByTagName(Resources2.MessageStrings.Ί())
                                Try
                                    webUser = New SiteUser(Me, userElement, True)
                                    handler.OnCreateUnavailableUser(webUser)
                                Catch ex As Exception
                                    ' A user element that fails to build is logged with its raw
                                    ' XML, and the remaining elements are still processed.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.gni(), Resources2.MessageStrings.gnj(), Resources2.MessageStrings.gnk(), ex.Message, userElement.OuterXml)
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                        ' Failures inside either permission branch are logged here; failures while
                        ' creating or calling the service are caught by the outer handler.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gnj(), Resources2.MessageStrings.gnl(), ex.Message)
                    End Try
                Catch ex As Exception
                    errorMessage = Resources2.MessageStrings.gkm() & SiteUrl & Resources2.MessageStrings.efj()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.gkh(), errorMessage, ex.Message)
                Finally
                    ' The proxy is disposed on every exit from the SOAP path, including failures.
                    If userGroupService IsNot Nothing Then
                        userGroupService.Dispose()
                        userGroupService = Nothing
                    End If
                End Try
            End If

            ' The cache file is read after either path has finished, so users found there are
            ' reported in addition to those already passed to the handler.
            readerSettings = New XmlReaderSettings()
            reader = Nothing
            Try
                ' Fragment conformance lets the file hold several top-level elements instead of a
                ' single root element.
                readerSettings.ConformanceLevel = ConformanceLevel.Fragment
                reader = XmlReader.Create(CacheFilePath, readerSettings)
                reader.MoveToElement()
                While reader.Read()
                    ' Every element except those named by the excluded resource name, compared
                    ' ignoring case, is read as one user record.
                    If reader.NodeType = XmlNodeType.Element AndAlso Not String.Equals(Resources2.MessageStrings.gli(), reader.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        cachedId = CInt(reader.GetAttribute(Resources2.MessageStrings.ebn()))
                        cachedName = reader.GetAttribute(Resources2.MessageStrings.ekt())
                        cachedLogin = reader.GetAttribute(Resources2.MessageStrings.gkk())
                        cachedValue7 = reader.GetAttribute(Resources2.MessageStrings.fbi())
                        cachedType = reader.GetAttribute(Resources2.MessageStrings.egy())
                        cachedValue4 = reader.GetAttribute(Resources2.MessageStrings.gle())
                        cachedFlag = reader.GetAttribute(Resources2.MessageStrings.gkd())
                        cachedValue6 = reader.GetAttribute(Resources2.MessageStrings.gch())
                        cachedValue8 = reader.GetAttribute(Resources2.MessageStrings.glk())
                        cachedValue9 = reader.GetAttribute(Resources2.MessageStrings.gnm())
                        ' Only records whose type attribute equals the resource value, compared
                        ' case-insensitively under Option Compare Text, are reported. A flag that
                        ' CBool cannot convert, or an Id that CInt cannot convert, raises an
                        ' exception and ends reading the rest of the file.
                        If cachedType = Resources2.MessageStrings.jwe() Then
                            handler.OnCreateUnavailableUser(New SiteUser(Me, cachedId.ToString(), cachedLogin, cachedName, CBool(cachedFlag), cachedValue6, cachedValue7, True))
                        End If
                    End If
                End While
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ghb(), Resources2.MessageStrings.glp(), ex.Message)
            Finally
                ' Closes the reader on every path; it stays Nothing if XmlReader.Create itself
                ' failed.
                If reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Adds the login to every non-hidden role in roles through the SOAP service. errorMessage
        ''' is cleared at the start and keeps only the most recent failure text, and it stays empty
        ''' if the principal cannot be found.
        ''' </summary>
        Public Sub AddUsersToGroup(ByVal roles As RoleDefinitionCollection2, ByVal loginName As String, ByRef errorMessage As String)
            Dim userGroupService As UserGroup
            Dim principal As PrincipalInfo
            Dim webUrl As String
            Try
                userGroupService = Nothing
                errorMessage = String.Empty
                Try
                    webUrl = SiteUrl
                    ' A web that is not visible, whose root web has a parent, sends its calls to
                    ' that parent web's URL instead of its own.
                    If RootWeb IsNot Nothing AndAlso Not IsVisible AndAlso RootWeb.ParentWeb IsNot Nothing Then
                        webUrl = RootWeb.ParentWeb.SiteUrl
                    End If
                    userGroupService = New UserGroup()
                    userGroupService.Url = SharePointConnection.BuildServiceUrl(webUrl, SharePointConnection.ManagementType.UserGroup)
                    userGroupService.Credentials = Session.Credentials
                    Session.ApplySoapAuthentication(userGroupService, webUrl)
                    ' When FindPrincipal2 returns Nothing, no role is touched and errorMessage
                    ' stays empty.
                    principal = FindPrincipal2(loginName)
                    If principal IsNot Nothing Then
                        For Each role As RoleDefinitionItem In roles
                            Try
                                If Not role.Hidden Then
                                    ' The principal's display name, account name and email are
                                    ' passed, with an empty string as the last argument.
                                    userGroupService.AddUserToRole(role.Name, principal.DisplayName, principal.AccountName, principal.Email, "")
                                End If
                            Catch ex As Exception
                                ' A failure on one role is recorded and logged, and the remaining
                                ' roles are still attempted.
                                errorMessage = Resources2.MessageStrings.ªӨ() & role.Name & Resources2.MessageStrings.ªө() & principal.AccountName & Resources2.MessageStrings.efj()
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.gmx(), Resources2.MessageStrings.gmy(), errorMessage, ex.Message)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    ' Failures before or around the role loop replace errorMessage with a message
                    ' naming the login.
                    errorMessage = Resources2.MessageStrings.gmz() & loginName & Resources2.MessageStrings.efj()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.gmx(), Resources2.MessageStrings.gmy(), errorMessage, ex.Message)
                Finally
                    If userGroupService IsNot Nothing Then
                        userGroupService.Dispose()
                        userGroupService = Nothing
                    End If
                End Try
            Catch ex As Exception
                ' Only exceptions escaping the inner handler reach this point, and this path logs
                ' without setting errorMessage.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.gna(), Resources2.MessageStrings.gmy(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the login from every role the service reports for it, using the same choice of
        ''' URL as AddUsersToGroup. Returns True only when every call succeeded. Roles removed
        ''' before a failure stay removed, and the result is then False.
        ''' </summary>
        Public Function RemoveUserFromAllRoles(ByVal loginName As String) As Boolean
            Dim result As Boolean = False
            Dim errorMessage As String
            Dim userGroupService As UserGroup
            Dim webUrl As String
            Try
                userGroupService = Nothing
                errorMessage = String.Empty
                Try
                    webUrl = SiteUrl
                    If RootWeb IsNot Nothing AndAlso Not IsVisible AndAlso RootWeb.ParentWeb IsNot Nothing Then
                        webUrl = RootWeb.ParentWeb.SiteUrl
                    End If
                    userGroupService = New UserGroup()
                    userGroupService.Url = SharePointConnection.BuildServiceUrl(webUrl, SharePointConnection.ManagementType.UserGroup)
                    userGroupService.Credentials = Session.Credentials
                    Session.ApplySoapAuthentication(userGroupService, webUrl)
                    ' Roles are read from the children of the response's first child; if that
                    ' first child is missing, the access throws and the result stays False.
                    For Each roleNode As XmlNode In userGroupService.GetRoleCollectionFromUser(loginName).FirstChild.ChildNodes
                        ' Each role is removed by the value of its name attribute, one service
                        ' call per role.
                        userGroupService.RemoveUserFromRole(roleNode.Attributes(Resources2.MessageStrings.ekt()).Value, loginName)
                    Next
                    result = True
                Catch ex As Exception
                    ' This message is built only for the log, because the method reports failure
                    ' solely through its Boolean result.
                    errorMessage = Resources2.MessageStrings.ªһ() & loginName & Resources2.MessageStrings.efj()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ªӘ(), Resources2.MessageStrings.ªә(), errorMessage, ex.Message)
                Finally
                    If userGroupService IsNot Nothing Then
                        userGroupService.Dispose()
                        userGroupService = Nothing
                    End If
                End Try
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.ªӘ(), Resources2.MessageStrings.ªә(), ex.Message)
            End Try
            Return result
        End Function

#End Region

    End Class
End Namespace
