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
        End Sub

        Private Sub LoadSiteUsers()
            LoadSiteUserTable()
        End Sub

        Private Sub LoadSiteUserGroupTable(ByVal reload As Boolean)
            LoadSiteUserGroupTable()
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
            Me._searchService = Me.sEMdWZ
        End Sub

        Friend ReadOnly Property rwLvAZ() As Schema.SiteUserGroup.UserGroupDataTable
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
                bgg = web.Id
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
