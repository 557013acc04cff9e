' SPWeb members under the names its own files call them by. The SPWeb files hold the same
' steps under other names; each member hands on to that step, and the metadata loads that no
' file holds read the web through the client object model.
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb

        Private Sub InitializeMembers()
            InitializeProperties()
        End Sub

        Private Sub PopulateWeb(ByVal webElement As XmlElement)
            LoadWebProperties(webElement)
        End Sub

        Private Sub PopulateWeb(ByVal web As Web)
            LoadWebProperties(web)
        End Sub

        Private Sub populatePermissions()
            PrepareRoleDefinitions()
        End Sub

        Private Sub LoadSiteGroups()
            LoadSiteUserGroupTable()
            ' The loader keeps the groups in m_siteUserGroups (client object model) or _groups (SOAP).
            _siteGroups = If(Me.Version.Family >= SPVersionFamily.SharePoint2010, m_siteUserGroups, _groups)
        End Sub

        Private Sub LoadSiteUsers()
            LoadSiteUserTable()
        End Sub

        ''' <summary>
        ''' Fills the site's user and group table and its user and group collections from the site's
        ''' users and groups: the client object model from SharePoint 2010 on, the UserGroup service
        ''' before. A table already filled is kept unless a reload is asked for. The SPWeb files
        ''' read the table under four names; each is pointed at it.
        ''' </summary>
        Private Sub LoadSiteUserGroupTable(ByVal reload As Boolean)
            InitializeSiteUserGroupTable()
            If reload OrElse _spSiteUserGroup Is Nothing OrElse _allSiteGroups Is Nothing Then
                _SiteGroup.Clear()
                myAllUsers = New SharePointUserCollection(Me)
                myAllGrousp = New SPUserGroupCollection(Me)
                Try
                    If Me.Version.Family >= SPVersionFamily.SharePoint2010 Then
                        Dim context As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                        context.Load(context.Web.SiteUsers)
                        context.Load(context.Web.SiteGroups, Function(groups) groups.Include(Function(g) g.Id, Function(g) g.LoginName, Function(g) g.Title, Function(g) g.Description, Function(g) g.Owner))
                        context.ExecuteQuery()
                        For Each user As User In context.Web.SiteUsers
                            myAllUsers.AddToCollection(New SharePointUser(Me, CStr(user.Id), user.Title, user.LoginName, user.IsSiteAdmin, String.Empty, user.Email, False))
                        Next
                        For Each group As Group In context.Web.SiteGroups
                            myAllGrousp.AddToCollection(New SPUserGroup(Me, group, False))
                        Next
                    Else
                        Using service As New UserGroupManagement.UserGroup()
                            service.Url = HttpRequestManager.GetManagementUrl(Me.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                            service.Credentials = Me.RequestManager.Credentials
                            Me.RequestManager.AssociateCredentialConfiguration(service, Me.Url)
                            For Each user As XmlNode In service.GetUserCollectionFromSite().SelectNodes("//*[local-name()='User']")
                                LoadAllUsers(user)
                            Next
                            For Each group As XmlNode In service.GetGroupCollectionFromSite().SelectNodes("//*[local-name()='Group']")
                                LoadAllGroups(group)
                            Next
                        End Using
                    End If
                    For Each user As SharePointUser In myAllUsers
                        _SiteGroup.AddUserGroupRow(CInt(user.ID), user.Name, user.LoginName, user.EmailId, If(user.IsDomainGroup, SPPrincipalType.ADGroup, SPPrincipalType.ADUser), -1, user.IsSiteAdmin, user.Notes)
                    Next
                    For Each group As SPUserGroup In myAllGrousp
                        _SiteGroup.AddUserGroupRow(CInt(group.ID), group.Name, group.Name, String.Empty, SPPrincipalType.SharePointGroup, CInt(group.OwnerID), False, group.Description)
                    Next
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUserGroupTable", Me.Url, ex.Message)
                End Try
                _allSiteUsers = myAllUsers
                _allSiteGroups = myAllGrousp
            End If
            _spSiteUserGroup = _SiteGroup
            _siteUserGroupTable = _SiteGroup
            m_SiteUserGroup = _SiteGroup
        End Sub

        Private Function FindPermissionRoot(ByVal web As SPWeb) As SPWeb
            Return GetPermissionRoot(web)
        End Function

        Private Sub LoadAllUserGroups(ByVal userGroups As XmlNode)
            PrepareUserGroups(userGroups)
        End Sub

        Private Sub LoadSiteUserPermissions(ByVal users As XmlNode)
            PrepareUsers(users)
        End Sub

        Private Sub LoadSearchService()
            ConnectSearchService()
            Me._searchService = Me._connectedSearchService
        End Sub

        Friend ReadOnly Property SiteUserGroupTable() As Schema.SiteUserGroup.UserGroupDataTable
            Get
                Return _SiteGroup
            End Get
        End Property

        ''' <summary>True once the web's metadata names a web on the server.</summary>
        Public ReadOnly Property Exists() As Boolean
            Get
                Return Not ID.Equals(Guid.Empty)
            End Get
        End Property

        ''' <summary>Loads the web's identity, security, regional and template metadata.</summary>
        Private Sub LoadWebMetadata()
            Try
                Dim context As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                Dim web As Web = context.Web
                context.Load(web)
                context.ExecuteQuery()
                _ID = web.Id
                _webGuid = web.Id
                _metadataWebId = web.Id
                _HasUnqiqueSecurity = Not web.HasUniqueRoleAssignments
                _LCID = CInt(web.Language)
                _WebTemplate = web.WebTemplate
                _lastModified = web.LastItemModifiedDate
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadWebMetadata", Me.Url, ex.Message)
            End Try
        End Sub

        Private Sub SetLastModified()
            Try
                Dim context As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                context.Load(context.Web, Function(w) w.LastItemModifiedDate)
                context.ExecuteQuery()
                _lastModified = context.Web.LastItemModifiedDate
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "SetLastModified", Me.Url, ex.Message)
            End Try
        End Sub

        ''' <summary>Zones of the web parts on a page, read from the web part pages service.</summary>
        Friend Function GetWebPartZoneDetails(ByVal web As SPWeb, ByVal pageUrl As String) As List(Of WebPartZoneDetails)
            Dim details As New List(Of WebPartZoneDetails)
            Using service As New WebPartPagesManagement.WebPartPagesWebService()
                service.Url = HttpRequestManager.GetManagementUrl(web.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
                web.RequestManager.AssociateCredentialConfiguration(service, web.Url)
                Dim parts As XmlNode = service.GetWebPartProperties2(pageUrl, WebPartPagesManagement.Storage.Shared, WebPartPagesManagement.SPWebServiceBehavior.Version3)
                For Each part As XmlNode In parts.ChildNodes
                    Dim id As XmlAttribute = part.Attributes("ID")
                    If id Is Nothing Then Continue For
                    Dim zone As String = String.Empty, index As Integer = 0, title As String = String.Empty
                    For Each child As XmlNode In part.ChildNodes
                        Select Case child.LocalName
                            Case "ZoneID" : zone = child.InnerText
                            Case "PartOrder" : Integer.TryParse(child.InnerText, index)
                            Case "Title" : title = child.InnerText
                        End Select
                    Next
                    Dim partId As Guid = New Guid(id.Value.Replace("g_", "").Replace("_", "-"))
                    details.Add(New WebPartZoneDetails(partId, zone, index, title, partId))
                Next
            End Using
            Return details
        End Function

    End Class

End Namespace
