' Builds in-memory models of SharePoint groups and users and loads their members and permission
' roles. SecurityGroup2 can be filled from an XML element returned by a SOAP service, from
' explicit values, from a client-object-model Group, or from another SecurityGroup2; depending on
' the constructor it then fetches members and role definitions. Permission lookups branch on the
' web's version family. SharePoint 2013 and later scan the web's loaded role assignments, while
' older versions call the UserGroup SOAP service, parse its XML and build RoleDefinitionItem
' entries. SiteUser follows the same pattern for a single user. Most failures are written to the
' error log instead of being thrown.
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement

    Partial Public Class SecurityGroup2

#Region "Private Variables"

        ''' <summary>
        ''' The web supplies the site URL, service credentials, version family and role assignments
        ''' used by every lookup below.
        ''' </summary>
        Private m_siteConfig As SharePointWeb
        Private m_id As String
        Private m_loginName As String
        Private m_title As String
        Private m_email As String
        Private m_isSiteAdmin As Boolean
        Private m_groupDetail As XmlElement
        Private m_owner As String
        ''' <summary>
        ''' Starts as an empty list so Members is not Nothing before a load; the loaders replace it.
        ''' </summary>
        Private m_userColl As List(Of SiteUser) = New List(Of SiteUser)()
        Private m_isPermissionRequired As Boolean
        Private m_permColl As RoleDefinitionCollection2
        Private m_group As Microsoft.SharePoint.Client.Group
        ''' <summary>
        ''' Set only by the explicit-values constructor and exposed as IsSystemGroup; the other
        ''' constructors leave it False.
        ''' </summary>
        Private m_IsDeferred As Boolean = False

#End Region

        ''' <summary>
        ''' m_isPermissionRequired must be stored before LoadGroup runs, because LoadGroup reads it
        ''' to decide whether to fetch roles.
        ''' </summary>
        Public Sub New(ByVal siteConfig As SharePointWeb, ByVal groupXmlElem As XmlElement, Optional ByVal IsPermRequired As Boolean = True)

            m_siteConfig = siteConfig
            m_isPermissionRequired = IsPermRequired
            LoadGroup(groupXmlElem)

        End Sub

        ''' <summary>
        ''' Identity comes from the caller's values, and m_title and m_email stay Nothing on this
        ''' path.
        ''' </summary>
        Public Sub New(ByVal siteConfig As SharePointWeb,
                       ByVal id As String,
                       ByVal loginName As String, ByVal title As String,
                       ByVal owner As String, ByVal isSiteAdmin As Boolean,
                       ByVal getPermCollection As Boolean, ByVal isDeferredCol As Boolean)

            m_siteConfig = siteConfig
            m_id = id
            m_loginName = loginName
            m_isSiteAdmin = isSiteAdmin
            m_owner = owner
            m_IsDeferred = isDeferredCol
            ' Members are fetched from the SOAP service by login name whatever the SharePoint
            ' version, since GetUserColl has no version branch.
            m_userColl = GetUserColl(m_loginName)
            ' Roles are looked up only when asked for; otherwise Roles stays Nothing until a
            ' caller sets it.
            If getPermCollection = True Then
                m_permColl = GetGroupPermissionColl(m_loginName)
            End If
        End Sub

        ''' <summary>
        ''' Owner and its Id and PrincipalType must be readable on the group. This constructor has
        ''' no handler, so an exception there reaches the caller.
        ''' </summary>
        Public Sub New(ByVal siteConfig As SharePointWeb, ByVal group As Microsoft.SharePoint.Client.Group, ByVal IsGetPermRequired As Boolean)

            m_siteConfig = siteConfig
            m_id = group.Id.ToString()
            m_loginName = group.LoginName
            m_title = group.Title
            m_owner = group.Owner.Id.ToString()
            m_group = group
            ' IsOwner is True when the group's owner is a user rather than another kind of
            ' principal.
            If group.Owner.PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType.User Then
                m_isSiteAdmin = True
            Else
                m_isSiteAdmin = False
            End If

            If IsGetPermRequired = True Then
                m_permColl = GetGroupPermissionColl(m_loginName)
            End If

            ' Members come from GetUserCollection on the group object, not from the SOAP call the
            ' other constructors use.
            m_userColl = GetUserCollection(group)
        End Sub

        ''' <summary>
        ''' Reuses the identity and members of an existing SecurityGroup2 without requesting
        ''' members. The list is assigned by reference, so both groups share one member list.
        ''' </summary>
        Public Sub New(ByVal siteConfig As SharePointWeb, ByVal groupCopy As SecurityGroup2, ByVal group As Microsoft.SharePoint.Client.Group, ByVal IsGetPermRequired As Boolean)

            m_siteConfig = siteConfig
            m_id = groupCopy.Id
            m_loginName = groupCopy.LoginName
            m_title = groupCopy.LoginName
            m_owner = groupCopy.OwnerId
            m_isSiteAdmin = groupCopy.IsOwner
            m_group = group

            If IsGetPermRequired = True Then
                m_permColl = GetGroupPermissionColl(m_loginName)
            End If

            m_userColl = groupCopy.Members
        End Sub


#Region "Read Only Properties"

        Public ReadOnly Property Context() As SharePointWeb

            Get
                Return m_siteConfig

            End Get
        End Property

        ''' <summary>
        ''' Reports the deferred flag given to the explicit-values constructor.
        ''' </summary>
        Public ReadOnly Property IsSystemGroup() As Boolean
            Get
                Return m_IsDeferred
            End Get
        End Property


        Public ReadOnly Property Id() As String

            Get
                Return m_id

            End Get

        End Property

        Public ReadOnly Property LoginName() As String

            Get
                Return m_loginName

            End Get

        End Property

        Public ReadOnly Property Email() As String
            Get
                Return m_email
            End Get
        End Property

        Public ReadOnly Property IsOwner() As Boolean

            Get
                Return m_isSiteAdmin

            End Get

        End Property

        Public ReadOnly Property OwnerId() As String
            Get
                Return m_owner
            End Get
        End Property

        Public ReadOnly Property Members() As List(Of SiteUser)

            Get
                Return m_userColl

            End Get

        End Property

#End Region

#Region "Run Time Properties"

        ''' <summary>
        ''' Settable so a caller can supply or replace the role collection loaded here.
        ''' </summary>
        Public Property Roles() As RoleDefinitionCollection2
            Get
                Return m_permColl
            End Get
            Set(ByVal Value As RoleDefinitionCollection2)
                m_permColl = Value
            End Set
        End Property

        Public ReadOnly Property Group() As Microsoft.SharePoint.Client.Group
            Get
                Return m_group
            End Get
        End Property

#End Region

        ''' <summary>
        ''' This method loads the group properties from an xml element.
        ''' </summary>
        ''' <param name="xElement">Xml Element containing group properties</param>
        Private Sub LoadGroup(ByVal xElement As XmlElement)
            ' Attributes are read in order, and a missing one throws on Value. The exception is
            ' logged, fields already set keep their values, and members and roles are not loaded.
            Try
                m_id = xElement.Attributes(ResourceStrings.ATT_ID()).Value
                m_loginName = xElement.Attributes(ResourceStrings.ATT_NAME()).Value
                m_email = xElement.Attributes(ResourceStrings.ATT_EMAIL()).Value
                ' The attribute text must be convertible by CBool, such as True or False;
                ' otherwise the exception goes to the log.
                m_isSiteAdmin = CBool(xElement.Attributes(ResourceStrings.ATT_ISSITEADMIN()).Value)
                m_owner = xElement.Attributes(ResourceStrings.ATT_OWNER()).Value
                m_userColl = GetUserColl(m_loginName)
                If m_isPermissionRequired Then
                    m_permColl = GetGroupPermissionColl(m_loginName)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME(), ResourceStrings.METHOD_NAME_LOAD(), ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' This method returns the collection of users in a group.
        ''' </summary>
        ''' <param name="grpLoginName">Specifies the login name of the group.</param>
        ''' <returns>Returns the collection of users in the group</returns>
        Private Function GetUserColl(ByVal grpLoginName As String) As List(Of SiteUser)

            ' Two Try levels: the inner one handles service and parsing errors and always disposes
            ' the proxy, while the outer one only logs. If the outer catch runs, the function
            ' returns Nothing.
            Try
                Dim adminSvc As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim userXmlColl As XmlNode = Nothing
                Dim errString As String = String.Empty
                Try
                    adminSvc = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
                    ' The proxy points at this web's UserGroup endpoint and carries the web
                    ' service's credentials plus whatever SOAP authentication the service applies.
                    adminSvc.Url = SharePointConnection.BuildServiceUrl(m_siteConfig.SiteUrl, SharePointConnection.ManagementType.UserGroup)
                    adminSvc.Credentials = m_siteConfig.Service.Credentials
                    m_siteConfig.Service.ApplySoapAuthentication(adminSvc, m_siteConfig.SiteUrl)
                    userXmlColl = adminSvc.GetUserCollectionFromGroup(grpLoginName)

                    ' The list is reset only after the call returns, so a failed call leaves the
                    ' previous member list to be returned.
                    m_userColl = New List(Of SiteUser)()
                    If Not userXmlColl Is Nothing Then
                        Dim userNode As XmlNode
                        Dim userDoc As XmlDocument = New XmlDocument()
                        ' The returned node is parsed again as its own document so
                        ' GetElementsByTagName searches the whole fragment; a null response leaves
                        ' an empty list.
                        userDoc.LoadXml(userXmlColl.OuterXml)
                        For Each userNode In userDoc.GetElementsByTagName(ResourceStrings.TAG_ST_USER())
                            Dim userMain As SiteUser
                            ' Users are built with IsPermRequired False, so loading a group does
                            ' not send one permission request per member.
                            userMain = New SiteUser(m_siteConfig, CType(userNode, XmlElement), False)
                            m_userColl.Add(userMain)
                        Next
                    End If

                Catch ex As Exception
                    ' The message joins resource text with the site URL, and the group login name
                    ' and exception text go to the log alongside it.
                    errString = ResourceStrings.MSG_USERCOLLERROR() & m_siteConfig.SiteUrl & ResourceStrings.MSG_SecurityError()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_GRP_GETUSERCOLL(),
                                                          errString, grpLoginName, ex.Message)
                Finally
                    ' Disposed in Finally so the proxy is released whether the call succeeds or
                    ' fails.
                    If Not adminSvc Is Nothing Then
                        adminSvc.Dispose()
                        adminSvc = Nothing
                    End If
                End Try
                Return m_userColl
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_GRP_GETUSERCOLL(), ex.Message)
            End Try
        End Function


        ''' <summary>
        ''' This method gets a permission collection applied to a group.
        ''' </summary>
        ''' <param name="grpLoginName">Speifies the login name of the group.</param>
        ''' <returns>Returns a collection of permission to get the permission details
        ''' applied to a group</returns>
        Private Function GetGroupPermissionColl(ByVal grpLoginName As String) As RoleDefinitionCollection2

            ' Version families from 2013 on use the role assignments already held by the web;
            ' older families go to the SOAP service.
            If m_siteConfig.Version.VersionFamily >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013 Then
                ' If the web holds no role assignments, no Return is reached on this path and the
                ' function returns Nothing.
                If Not (m_siteConfig.RoleAssignments Is Nothing) Then
                    Dim roleAssightments As System.Collections.Generic.List(Of Microsoft.SharePoint.Client.RoleAssignment) = m_siteConfig.RoleAssignments
                    For Each roleasin As Microsoft.SharePoint.Client.RoleAssignment In roleAssightments
                        ' The member login name is read outside the per-assignment Try, so an
                        ' error here leaves the function and reaches the caller.
                        Dim roleAsginLoginName = roleasin.Member.LoginName
                        Try


                            ' A login-name match ignores case, so Site Members matches site
                            ' members. Otherwise the stored group id text must equal the member id
                            ' text, for example 5 and 5.
                            If String.Equals(roleAsginLoginName, grpLoginName, StringComparison.InvariantCultureIgnoreCase) OrElse
                                String.Equals(m_id, roleasin.Member.Id.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                ' The collection is replaced only on a match, and Exit For keeps
                                ' the first matching assignment. With no match, the existing
                                ' m_permColl is returned, possibly Nothing.
                                m_permColl = New RoleDefinitionCollection2(m_siteConfig)
                                For Each rolebindingdef As Microsoft.SharePoint.Client.RoleDefinition In roleasin.RoleDefinitionBindings
                                    Dim roleDef As New RoleDefinitionItem(m_siteConfig, rolebindingdef)
                                    m_permColl.AddRoleDefinition(roleDef)
                                Next
                                Exit For
                            End If

                        Catch ex As Exception
                            ' A failure on one assignment is logged with the group login name, and
                            ' the scan continues with the next one.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_SITE_GETROLECOLL(),
                                            ex.Message, m_loginName)
                            Continue For
                        End Try
                    Next
                    Return m_permColl
                End If
            Else
                Try
                    Dim adminSvc As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                    Dim permXmlColl As XmlNode = Nothing
                    Dim errString As String = String.Empty
                    Try
                        adminSvc = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
                        adminSvc.Url = SharePointConnection.BuildServiceUrl(m_siteConfig.SiteUrl, SharePointConnection.ManagementType.UserGroup)
                        adminSvc.Credentials = m_siteConfig.Service.Credentials
                        m_siteConfig.Service.ApplySoapAuthentication(adminSvc, m_siteConfig.SiteUrl)
                        permXmlColl = adminSvc.GetRoleCollectionFromGroup(grpLoginName)

                        ' A new empty collection is created before parsing, so a null response
                        ' yields an empty collection rather than Nothing.
                        m_permColl = New RoleDefinitionCollection2(Me.Context)
                        If Not permXmlColl Is Nothing Then
                            Dim permNode As XmlNode
                            Dim permDoc As XmlDocument = New XmlDocument()
                            permDoc.LoadXml(permXmlColl.OuterXml)
                            ' Each role element in the response becomes one RoleDefinitionItem
                            ' built from its XML node.
                            For Each permNode In permDoc.GetElementsByTagName(ResourceStrings.TAG_GRP_ROLE())
                                Dim perm As RoleDefinitionItem
                                perm = New RoleDefinitionItem(m_siteConfig, permNode, True)
                                m_permColl.AddRoleDefinition(perm)
                            Next
                        End If

                    Catch exSoapException As SoapException
                        ' SOAP faults log the fault's Detail text in place of the generic
                        ' exception message.
                        errString = ResourceStrings.MSG_GroupPermCollError() & grpLoginName & ResourceStrings.MSG_SecurityError()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_GETPERMCOLL(),
                                                          errString, exSoapException.Detail.InnerText)
                    Catch ex As Exception
                        errString = ResourceStrings.MSG_GroupPermCollError() & grpLoginName & ResourceStrings.MSG_SecurityError()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_GETPERMCOLL(),
                                                          errString, ex.Message)
                    Finally
                        If Not adminSvc Is Nothing Then
                            adminSvc.Dispose()
                            adminSvc = Nothing
                        End If
                    End Try
                    ' If the service call failed before the collection was reset, the previous
                    ' m_permColl is returned.
                    Return m_permColl

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_GETPERMCOLL(), ex.Message)

                End Try
            End If

        End Function

    End Class

#Region "User Class"
    ''' <summary>
    ''' This class creates user object.
    ''' </summary>
    Public Class SiteUser

#Region "Private Variables"

        Private m_siteConfig As SharePointWeb
        Private m_id As String
        Private m_title As String
        Private m_loginName As String
        Private m_email As String
        Private m_isSiteAdmin As Boolean
        ''' <summary>
        ''' Keeps the source element given to the XML constructor; the other constructors leave it
        ''' Nothing.
        ''' </summary>
        Private m_userDetails As XmlElement
        ''' <summary>
        ''' Filled only from the XML attribute in LoadUser; the explicit-values constructor leaves
        ''' it False.
        ''' </summary>
        Private m_isSiteOwner As Boolean
        Private m_description As String
        Private m_permColl As RoleDefinitionCollection2
        Private m_isPermRequired As Boolean
        ''' <summary>
        ''' No loader in this class fills Rights or BasePermission; they hold whatever callers
        ''' assign.
        ''' </summary>
        Private m_spRights As Pelvera.SharePoint.Remoting.SPRights
        Private m_spBasePermission As Pelvera.SharePoint.Remoting.SPBasePermission

#End Region

#Region "Constructors"

        ''' <summary>
        ''' This creates a user object for the specified web and populates the user
        ''' information from XmlNode.
        ''' </summary>
        ''' <param name="xUserElement">Specifies the XmlNode that the user object
        ''' populates.</param>
        Public Sub New(ByVal siteConfig As SharePointWeb, ByVal xUserElement As XmlElement, Optional ByVal IsPermRequired As Boolean = True)

            m_siteConfig = siteConfig
            m_userDetails = xUserElement
            ' Stored before LoadUser, which reads it to decide whether to fetch permissions.
            m_isPermRequired = IsPermRequired
            LoadUser(m_userDetails)

        End Sub

        ''' <summary>
        ''' This creates a user object for the specified web and populates the user
        ''' information from the given arguments.
        ''' </summary>
        ''' <param name="id">Specifies the user id.</param>
        ''' <param name="title">Specifies the title of the user.</param>
        ''' <param name="loginName">Specifies the login name of the user.</param>
        ''' <param name="isSiteAdmin">Specifies the value that indicates 
        ''' whether the user is site collection
        ''' administrator or not.</param>
        ''' <param name="email">Specifies the e-mail id of the user.</param>
        ''' <param name="description">Specifies the description of the user.</param>
        ''' <param name="getPermCollection">Specifies the value that indicates
        ''' whether permission collection is required for the user.</param>
        Public Sub New(ByVal siteConfig As SharePointWeb, ByVal id As String, ByVal title As String, ByVal loginName As String,
                       ByVal isSiteAdmin As Boolean, ByVal email As String, ByVal description As String, ByVal getPermCollection As Boolean)

            m_siteConfig = siteConfig
            m_title = title
            m_loginName = loginName
            m_email = email
            m_description = description
            m_isSiteAdmin = isSiteAdmin
            m_id = id
            ' The return value is ignored, but GetUserPermissionColl assigns m_permColl itself
            ' whenever it builds a collection, so Roles is still filled.
            If getPermCollection = True Then
                GetUserPermissionColl(loginName)
            End If
        End Sub

        ''' <summary>
        ''' Leaves every field at its default: strings Nothing, flags False and no web.
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

#Region "Readonly Properties"

        Public ReadOnly Property Id() As String
            Get
                Return m_id
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return m_title
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return m_description
            End Get
        End Property

        Public ReadOnly Property LoginName() As String
            Get
                Return m_loginName
            End Get
        End Property

        Public ReadOnly Property Email() As String
            Get
                Return m_email
            End Get
        End Property

        Public ReadOnly Property IsSiteAdmin() As Boolean
            Get
                Return m_isSiteAdmin
            End Get
        End Property

        Public ReadOnly Property IsSiteOwner() As Boolean
            Get
                Return m_isSiteOwner
            End Get
        End Property

        Public Property Roles() As RoleDefinitionCollection2
            Get
                Return m_permColl
            End Get
            Set(ByVal Value As RoleDefinitionCollection2)
                m_permColl = Value
            End Set
        End Property

#End Region


#Region "Run Time Properties"

        Public Property Rights() As Pelvera.SharePoint.Remoting.SPRights
            Get
                Return m_spRights
            End Get
            Set(ByVal Value As Pelvera.SharePoint.Remoting.SPRights)
                m_spRights = Value
            End Set
        End Property

        Public Property BasePermission() As Pelvera.SharePoint.Remoting.SPBasePermission
            Get
                Return m_spBasePermission
            End Get
            Set(ByVal Value As Pelvera.SharePoint.Remoting.SPBasePermission)
                m_spBasePermission = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' This method loads the user properties from an xml node.
        ''' </summary>
        ''' <param name="xUserNode">Specifies the Xml node containing user properties.
        ''' </param>
        Private Sub LoadUser(ByVal xUserNode As XmlElement)

            ' A missing attribute throws on Value and is logged, and the remaining fields and the
            ' permission lookup are skipped. The log entry uses the same class and method names as
            ' SecurityGroup2.LoadGroup.
            Try
                m_id = xUserNode.Attributes(ResourceStrings.ATT_ID()).Value
                m_title = xUserNode.Attributes(ResourceStrings.ATT_NAME()).Value
                m_loginName = xUserNode.Attributes(ResourceStrings.ATT_LOGINNAME()).Value
                m_email = xUserNode.Attributes(ResourceStrings.ATT_USER_EMAIL()).Value
                m_isSiteAdmin = CBool(xUserNode.Attributes(ResourceStrings.ATT_USER_ISSITEADMIN()).Value)
                m_isSiteOwner = CBool(xUserNode.Attributes(ResourceStrings.ATT_ISSITEOWNER()).Value)
                m_description = xUserNode.Attributes(ResourceStrings.ATT_DESCRIPTION()).Value
                If m_isPermRequired Then
                    m_permColl = GetUserPermissionColl(m_loginName)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME(), ResourceStrings.METHOD_NAME_LOAD(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' This method gets a permission collection applied to a user.
        ''' </summary>
        ''' <param name="userLoginName">Specifies the login name of the user.</param>
        ''' <returns>Returns the permission collection applied to the user.</returns>
        Private Function GetUserPermissionColl(ByVal userLoginName As String) As RoleDefinitionCollection2
            ' Same two paths as the group lookup: role assignments for 2013 and later, and the
            ' UserGroup SOAP service for older families.
            If m_siteConfig.Version.VersionFamily >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013 Then

                ' With no role assignments on the web, no Return is reached here and the function
                ' returns Nothing.
                If Not (m_siteConfig.RoleAssignments Is Nothing) Then
                    Dim roleAssightments As System.Collections.Generic.List(Of Microsoft.SharePoint.Client.RoleAssignment) = m_siteConfig.RoleAssignments
                    For Each roleasin As Microsoft.SharePoint.Client.RoleAssignment In roleAssightments
                        Dim roleAsginLoginName = roleasin.Member.LoginName
                        Try
                            ' Matches on the stored m_loginName rather than the userLoginName
                            ' argument, ignoring case, or on equal id text; the first match wins.
                            If String.Equals(roleAsginLoginName, m_loginName, StringComparison.InvariantCultureIgnoreCase) OrElse
                                String.Equals(m_id, roleasin.Member.Id.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                m_permColl = New RoleDefinitionCollection2(m_siteConfig)
                                For Each rolebindingdef As Microsoft.SharePoint.Client.RoleDefinition In roleasin.RoleDefinitionBindings
                                    Dim roleDef As New RoleDefinitionItem(m_siteConfig, rolebindingdef)
                                    m_permColl.AddRoleDefinition(roleDef)
                                Next
                                Exit For
                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_GROUP(), ResourceStrings.METHOD_NAME_SITE_GETROLECOLL(),
                                            ex.Message, m_loginName)
                            Continue For
                        End Try
                    Next
                    ' Returns whatever m_permColl holds after the scan, which is unchanged if
                    ' nothing matched.
                    Return m_permColl
                End If
            Else
                Try
                    Dim adminSvc As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                    Dim permXmlColl As XmlNode = Nothing
                    Dim errString As String = String.Empty
                    Try
                        adminSvc = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
                        adminSvc.Url = SharePointConnection.BuildServiceUrl(m_siteConfig.SiteUrl, SharePointConnection.ManagementType.UserGroup)
                        adminSvc.Credentials = m_siteConfig.Service.Credentials
                        m_siteConfig.Service.ApplySoapAuthentication(adminSvc, m_siteConfig.SiteUrl)

                        permXmlColl = adminSvc.GetRoleCollectionFromUser(userLoginName)
                        ' Created after the call returns, so a failed call leaves the previous
                        ' collection in place.
                        m_permColl = New RoleDefinitionCollection2(m_siteConfig)

                        If Not permXmlColl Is Nothing Then
                            Dim permNode As XmlNode
                            Dim permDoc As XmlDocument = New XmlDocument()
                            permDoc.LoadXml(permXmlColl.OuterXml)
                            For Each permNode In permDoc.GetElementsByTagName(ResourceStrings.TAG_GRP_ROLE())
                                ' For 2003 sites each role name goes through the legacy collector
                                ' to get a RoleAssignmentInfo, which is then wrapped. Later
                                ' families build items straight from the XML node.
                                If m_siteConfig.Version.VersionFamily = Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2003 Then
                                    Dim roleDef As RoleAssignmentInfo = m_siteConfig.Service.LegacyCollector.GetPermissionForUser(m_siteConfig.SiteUrl, permNode.Attributes(ResourceStrings.ATT_NAME()).Value, m_siteConfig)
                                    Dim permission As New RoleDefinitionItem(m_siteConfig, roleDef)
                                    m_permColl.AddRoleDefinition(permission)
                                Else
                                    Dim perm As RoleDefinitionItem
                                    perm = New RoleDefinitionItem(m_siteConfig, permNode, True)
                                    m_permColl.AddRoleDefinition(perm)
                                End If

                            Next
                        End If

                    Catch ex As Exception
                        ' Every failure, SOAP or otherwise, is logged with the user login name;
                        ' there is no separate SOAP handler here.
                        errString = ResourceStrings.MSG_UserPermCollError() & userLoginName & ResourceStrings.MSG_SecurityError()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_USER(), ResourceStrings.METHOD_NAME_GETPERMCOLL(),
                                                          errString, ex.Message)
                    Finally
                        If Not adminSvc Is Nothing Then
                            adminSvc.Dispose()
                            adminSvc = Nothing
                        End If
                    End Try
                    Return m_permColl

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.CLASS_NAME_USER(), ResourceStrings.METHOD_NAME_GETPERMCOLL(), ex.Message)

                End Try
            End If
        End Function

    End Class

#End Region

#Region "Name Value Class"

    ''' <summary>
    ''' Plain public fields with no checks; the parameterless constructor leaves both Nothing.
    ''' </summary>
    Public Class NameValuePair

#Region "Public Variables"

        Public Name As String
        Public Value As String

#End Region

#Region "Constructors"
        Public Sub New()
        End Sub
        Public Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub

#End Region


    End Class

#End Region

End Namespace
