' Wraps a set of SharePoint SOAP web services: it detects search, reads search metadata and
' scopes, starts membership sync, manages role definitions and groups, reads permissions, and
' lists members and principals. Each method builds a new proxy, points it at a base URL plus a
' service path, assigns Credentials, and has the shared _serviceContext apply its SOAP
' authentication before making one or a few calls. The proxy is disposed in a Finally block.
' _serviceContext is set only by the constructor, so the constructor must run before any other
' method. Search and collection methods log failures and swallow them, while role, group and
' permission methods log a SoapException and rethrow it as a SharePointException. Results reach
' the caller mostly through OnCollect callbacks on the request object rather than through return
' values.
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Xml
Imports SearchQueries
Imports SharePointDefinition
Imports SiteManagement
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync

   Partial Public Class ListCollector

      ' Private fields
      Private _settings As ClientContext2
      Friend CachedElement As Xml.XmlElement = Nothing
      Friend _cachedListId As Guid = Guid.Empty
      Friend _cachedAt As DateTime = DateTime.Now
      ''' <summary>
      ''' Taken from the connection's Credentials when the constructor runs.
      ''' </summary>
      Private _credentials As System.Net.ICredentials
      ''' <summary>
      ''' The connection given to the constructor; every method reads its authentication, version or
      ''' busy flag.
      ''' </summary>
      Private _serviceContext As SharePointConnection
      Private _activeContext As ListItemCollector
      ''' <summary>
      ''' Holds the last MembershipLoader that StartMembershipSync created, even when that loader
      ''' was not run because the connection was busy.
      ''' </summary>
      Private _currentLoader As MembershipLoader
      Private _activeJobs As Generic.Dictionary(Of Guid, ListItemCollector) = New Generic.Dictionary(Of Guid, ListItemCollector)
      Private _pendingRequests As Integer = 0
      Private _messages As Generic.List(Of String)
      Private _progress As ICollectListener
      Private _successCount As Integer = 0
      Private _failureCount As Integer = 0
      Private _pendingNodes As BlockingCollection(Of Xml.XmlNode)
      Private _startSignal As AutoResetEvent
      Private _completeSignal As AutoResetEvent
      Private _listsClient As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
      Private _viewsService As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing
      Private _siteDataService As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
      Private _requestDocument As Xml.XmlDocument
      Private _responseDocument As Xml.XmlDocument
      Private _templateDocument As Xml.XmlDocument
      Private _rootElement As Xml.XmlElement
      Private _groupElement As Xml.XmlElement
      Private _cachedElement As Xml.XmlElement
      Private _memberElement As Xml.XmlElement
      Private _contextElement As Xml.XmlElement = Nothing

#Region "Search Methods"
      ''' <summary>
      ''' Probes the enterprise query service first and falls back to the standard search path on
      ''' the same proxy. It returns a SearchServiceClient that carries the detected type, whether
      ''' the status reads as online, and any error message. For example, if the enterprise probe
      ''' throws and the standard probe succeeds, the result has StandardSearch with msg still
      ''' Nothing.
      ''' </summary>
      Friend Function DetectSearchService(ByVal request As SearchRequest) As SearchResult
         Dim msg As String = Nothing
         Dim sqs As Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService = Nothing
         Dim searchContext As ISearchRequest
         Dim spType As Pelvera.SharePoint.Remoting.Search.SearchServiceType
         Dim strStatus As String = String.Empty
         ' Stays None only if both probes throw, because each assignment of a type follows a
         ' Status call that succeeded.
         spType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.None
         searchContext = CType(request, ISearchRequest)
         Try
            sqs = New Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService()
            sqs.Url = String.Concat(searchContext.Url, ResourceStrings.QueryServicePath())
            sqs.Credentials = Credentials

            ' Lets the connection add its own authentication to the proxy for this site URL before
            ' the first call goes out.
            Me._serviceContext.ApplySoapAuthentication(CType(sqs, Web.Services.Protocols.SoapHttpClientProtocol), searchContext.Url)

            ' Status is the actual probe; any exception here sends control to the fallback in the
            ' Catch block.
            strStatus = sqs.Status()
            spType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.EnterpriseSearch
            'Continue probing for Standard Search (Index Server)
         Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.DetectSearchServiceFailed(), ResourceStrings.EnterpriseSearchProbe(), ex.Message)
            Try
               ' Reuses the same proxy and changes only its URL, so the Credentials and
               ' authentication already applied carry over to the second probe.
               sqs.Url = String.Concat(searchContext.Url, ResourceStrings.StandardQueryServicePath())
               strStatus = sqs.Status()
               spType = Pelvera.SharePoint.Remoting.Search.SearchServiceType.StandardSearch
            Catch ee As Exception
               ' msg is set only when both probes fail, so a successful detection passes Nothing
               ' as the message.
               msg = ee.Message
               ' Swaps the license error text for the replacement text in the message returned to
               ' the caller.
               If ee.Message.Contains(ResourceStrings.LicenseErrorText()) Then
                  msg = ee.Message.Replace(ResourceStrings.LicenseErrorText(), ResourceStrings.LicenseErrorReplacement())
               End If
               ' Logs the raw exception message, not the rewritten msg.
               ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.DetectSearchServiceFailed(), ResourceStrings.StandardSearchProbe(), ee.Message)
            End Try
         Finally
            If sqs IsNot Nothing Then
               sqs.Dispose()
               sqs = Nothing
            End If
         End Try
         ' The online flag is a case-insensitive comparison (ignoreCase True) of the last status
         ' string that was read against the online status text.
         Return New SearchServiceClient(Me._serviceContext, searchContext.Url, spType, String.Compare(strStatus, ResourceStrings.OnlineStatus(), True) = 0, msg)
      End Function

      ''' <summary>
      ''' Reads the first table of GetSearchMetadata and turns each row into a ResultItem. Columns 0
      ''' to 2 are read as strings and columns 3 and 4 as booleans. Each item is pushed to
      ''' request.OnCollect one row at a time.
      ''' </summary>
      Friend Sub CollectSearchMetadata(ByVal request As SearchMetadataRequest)
         Dim prxyQueryService As Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService = Nothing
         Dim dtConsolidatedProps As Data.DataTable
         Dim toCollect As ResultItem
         Try
            prxyQueryService = New Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService()
            prxyQueryService.Url = String.Concat(request.Url, ResourceStrings.QueryServicePath())
            prxyQueryService.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(prxyQueryService, Web.Services.Protocols.SoapHttpClientProtocol), request.Url)

            ' Table 0 holds the properties; CollectSearchScopes reads table 1 from the same call,
            ' so each method makes its own full round trip.
            dtConsolidatedProps = prxyQueryService.GetSearchMetadata().Tables(0)
            If ((dtConsolidatedProps IsNot Nothing) And (dtConsolidatedProps.Rows.Count > 0)) Then
               For Each row As DataRow In dtConsolidatedProps.Rows
                  ' A cast fails on a column that is not of the expected type, which ends the
                  ' loop. The items already delivered to OnCollect stay delivered.
                  toCollect = New ResultItem(CType(row.Item(0), String), CType(row.Item(1), String), CType(row.Item(2), String), CType(row.Item(3), Boolean), CType(row.Item(4), Boolean))
                  request.OnCollect(toCollect)
               Next
            End If
         Catch spe As Web.Services.Protocols.SoapException
            ' Catch order matters: a SoapException logs its Detail text, then the WCF fault, then
            ' anything else. None is rethrown, so the caller cannot tell an empty result from a
            ' failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectSearchMetadataFailed(), spe.Message, spe.Detail.InnerText)
         Catch fe As ServiceModel.FaultException(Of ServiceModel.ExceptionDetail)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectSearchMetadataFailed(), fe.Message)
         Catch e As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectSearchMetadataFailed(), e.Message)
         Finally
            If prxyQueryService IsNot Nothing Then
               prxyQueryService.Dispose()
               prxyQueryService = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Reads the second table of GetSearchMetadata as scopes. Columns 0 and 1 become a
      ''' SimpleResultItem with an empty third value, and each item goes to collector.OnCollect.
      ''' </summary>
      Friend Sub CollectSearchScopes(ByVal collector As ItemCollector)
         Dim prxyQueryService As Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService = Nothing
         Dim dtConsolidatedScopes As Data.DataTable = Nothing
         Dim toCollect As SimpleResultItem
         Try
            prxyQueryService = New Pelvera.SharePoint.Remoting.EnterpriseSearchManagement.QueryService()
            prxyQueryService.Url = String.Concat(collector.Url, ResourceStrings.QueryServicePath())
            prxyQueryService.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(prxyQueryService, Web.Services.Protocols.SoapHttpClientProtocol), collector.Url)

            dtConsolidatedScopes = prxyQueryService.GetSearchMetadata().Tables.Item(1)
            If ((dtConsolidatedScopes IsNot Nothing) And (dtConsolidatedScopes.Rows.Count > 0)) Then
               For Each row As DataRow In dtConsolidatedScopes.Rows
                  toCollect = New SimpleResultItem(CType(row.Item(0), String), CType(row.Item(1), String), String.Empty)
                  collector.OnCollect(toCollect)
               Next
            End If
         Catch ae As Exception
            ' Every exception is logged and swallowed, so a failure partway through leaves the
            ' collector with only the scopes read so far.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectSearchScopesFailed(), ae.Message)
         Finally
            If prxyQueryService IsNot Nothing Then
               prxyQueryService.Dispose()
               prxyQueryService = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Picks the sync engine by server version. The 2010 family and earlier use a
      ''' MembershipLoader, which is also kept in _currentLoader. Later versions use a
      ''' SharePointRemoteClient. In both cases the search starts only when the connection is not
      ''' busy; otherwise the object is built but never run.
      ''' </summary>
      Friend Sub StartMembershipSync(ByVal collector As IResultCollector, Optional ByVal is3LayerDelegate As Boolean = False)
         Dim loader As MembershipLoader = Nothing
         Dim remoteClient As SharePointRemoteClient = Nothing
         Try
            ' Compares the numeric order of the version family enum, so any family ordered at or
            ' below SharePoint2010 takes the loader path.
            If CType(Me._serviceContext.SharePointVersion, Pelvera.SharePoint.Remoting.SPVersionFamily) <= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2010 Then
               loader = New MembershipLoader(Me._serviceContext, collector, is3LayerDelegate)
               _currentLoader = loader
               If Not Me._serviceContext.IsCollectionBusy Then
                  loader.RunSearch()
               End If
            Else
               remoteClient = New SharePointRemoteClient(Me._serviceContext, collector, is3LayerDelegate)
               If (Not Me._serviceContext.IsCollectionBusy) Then
                  remoteClient.ExecuteSearch()
               End If
            End If
         Catch ex As Exception
            ' Failures to build or start either engine are logged and not rethrown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.MembershipSyncFailed(), ex.Message)
         Finally
            ' Clearing the locals drops only these references; _currentLoader still refers to the
            ' loader.
            If loader IsNot Nothing Then
               loader = Nothing
            End If
            If remoteClient IsNot Nothing Then
               remoteClient = Nothing
            End If
         End Try
      End Sub
#End Region

#Region "Role and Group Methods"
      ''' <summary>
      ''' Creates a role definition only when a lookup by name returns nothing. Any exception from
      ''' GetRoleInfo counts as not found and is logged, and then AddRoleDef is attempted. Only a
      ''' SoapException outside the lookup becomes a SharePointException; other exception types pass
      ''' through unchanged.
      ''' </summary>
      Friend Sub EnsureRoleDefinition(ByVal siteUrl As String, ByVal roleName As String, ByVal description As String, ByVal permissionMask As UInt64)
         Dim roleInfo As Xml.XmlNode = Nothing
         Dim groupProxy As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
         Try
            groupProxy = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            groupProxy.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.UserGroup)
            groupProxy.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(groupProxy, Web.Services.Protocols.SoapHttpClientProtocol), siteUrl)

            ' The inner Try keeps a lookup failure from reaching the outer handler, so that
            ' failure leads to creation rather than an error.
            Try
               roleInfo = groupProxy.GetRoleInfo(roleName)
            Catch lookupEx As Exception
               roleInfo = Nothing
               ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.RoleInfoLogSource(), ResourceStrings.EnsureRoleDefinitionFailed(), roleName, lookupEx.Message)
            End Try
            If roleInfo Is Nothing Then
               groupProxy.AddRoleDef(roleName, description, permissionMask)
            End If
         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.EnsureRoleDefinitionFailed(), roleName, ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If groupProxy IsNot Nothing Then
               groupProxy.Dispose()
               groupProxy = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Removes a role by name in a single call. A SoapException is logged with its Detail text
      ''' and rethrown as a SharePointException that carries the same text.
      ''' </summary>
      Friend Sub RemoveRoleDefinition(ByVal siteUrl As String, ByVal roleName As String)
         Dim groupProxy As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
         Try
            groupProxy = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            groupProxy.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.UserGroup)
            groupProxy.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(groupProxy, Web.Services.Protocols.SoapHttpClientProtocol), siteUrl)

            groupProxy.RemoveRole(roleName)
         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.RemoveRoleDefinitionFailed(), ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If groupProxy IsNot Nothing Then
               groupProxy.Dispose()
               groupProxy = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Passes name, description, permission list and mask straight to UpdateRoleDefInfo.
      ''' permissionMap is declared ByRef, but this method never assigns it.
      ''' </summary>
      Friend Sub UpdateRoleDefinition(ByVal curl As String, ByVal dName As String, ByVal xDesc As String, ByVal xPList As String, ByRef permissionMap As UInt64)
         Dim groupProxy As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing

         Try
            groupProxy = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            groupProxy.Url = SharePointConnection.BuildServiceUrl(curl, SharePointConnection.ManagementType.UserGroup)
            groupProxy.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(groupProxy, Web.Services.Protocols.SoapHttpClientProtocol), curl)

            groupProxy.UpdateRoleDefInfo(dName, xDesc, xPList, permissionMap)

         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.RoleDefinitionFailed(), ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If groupProxy IsNot Nothing Then
               groupProxy.Dispose()
               groupProxy = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Returns the raw role XML for a web. A SharePoint2003 web uses GetRoleCollectionFromWeb,
      ''' and every other version family uses GetRolesAndPermissionsForSite.
      ''' </summary>
      Friend Function GetRoleAssignments(ByVal webUrl As String, ByVal web As SharePointWeb) As Xml.XmlNode
         Dim hierarchyNode As Xml.XmlNode = Nothing
         Dim roleHandler As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing

         Try
            roleHandler = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            roleHandler.Url = SharePointConnection.BuildServiceUrl(webUrl, SharePointConnection.ManagementType.UserGroup)
            roleHandler.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(roleHandler, Web.Services.Protocols.SoapHttpClientProtocol), webUrl)

            If web.Version.VersionFamily = Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2003 Then
               hierarchyNode = CType(roleHandler.GetRoleCollectionFromWeb(), Xml.XmlNode)
            Else
               hierarchyNode = CType(roleHandler.GetRolesAndPermissionsForSite(), Xml.XmlNode)
            End If
         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.RoleDefinitionFailed(), ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If roleHandler IsNot Nothing Then
               roleHandler.Dispose()
               roleHandler = Nothing
            End If
         End Try
         Return hierarchyNode
      End Function

      ''' <summary>
      ''' Calls the Permissions service for the named object, with the object type taken from a
      ''' resource string, and returns the response node without changes.
      ''' </summary>
      Friend Function GetPermissions(ByVal siteUrl As String, ByVal objectName As String) As Xml.XmlNode
         Dim conf As Pelvera.SharePoint.Remoting.PermissionManagement.Permissions = Nothing
         Dim hfcY As Xml.XmlNode = Nothing
         Try
            conf = New Pelvera.SharePoint.Remoting.PermissionManagement.Permissions()
            conf.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.Permission)
            conf.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(conf, Web.Services.Protocols.SoapHttpClientProtocol), siteUrl)

            hfcY = CType(conf.GetPermissionCollection(objectName, ResourceStrings.PermissionObjectType()), Xml.XmlNode)
         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.GetPermissionsFailed(), ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If conf IsNot Nothing Then
               conf.Dispose()
               conf = Nothing
            End If
         End Try
         Return hfcY
      End Function

      ''' <summary>
      ''' Serializes the descriptor to an XmlElement under the configured root name, then sends it
      ''' to the group or role call based on defType.
      ''' </summary>
      Friend Sub AddUsersToPrincipal(ByVal siteUrl As String, ByVal principalName As String, ByVal defType As DefinitionType, ByVal descriptor As Pelvera.SharePoint.Remoting.Schema.AddUserDescriptor)
         Dim userHandler As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
         Dim xmlNode As Xml.XmlElement = Nothing

         Try
            userHandler = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            userHandler.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.UserGroup)
            userHandler.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(userHandler, Web.Services.Protocols.SoapHttpClientProtocol), siteUrl)

            xmlNode = CType(Pelvera.Windows.Application.Data.XmlSerializationManager(Of Pelvera.SharePoint.Remoting.Schema.AddUserDescriptor).GetXmlNode(descriptor, _
                        ResourceStrings.AddUsersRootName()), Xml.XmlElement)

            ' A defType that is neither SharePointGroup nor RoleDefinition makes no remote call
            ' and raises no error.
            If (defType = DefinitionType.SharePointGroup) Then
               userHandler.AddUserCollectionToGroup(principalName, xmlNode)
            ElseIf (defType = DefinitionType.RoleDefinition) Then
               userHandler.AddUserCollectionToRole(principalName, xmlNode)
            End If
         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddUsersFailed(), ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If userHandler IsNot Nothing Then
               userHandler.Dispose()
               userHandler = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Creates a SharePoint group. The owner id is sent as a string, and the owner type text is
      ''' chosen by OwnerIsUser.
      ''' </summary>
      Friend Sub CreateGroup(ByVal siteUrl As String, ByVal groupInfo As Pelvera.SharePoint.Remoting.Schema.XGroupAdd)
         Dim userHandler As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
         Try
            userHandler = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            userHandler.Url = SharePointConnection.BuildServiceUrl(siteUrl, SharePointConnection.ManagementType.UserGroup)
            userHandler.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(userHandler, Web.Services.Protocols.SoapHttpClientProtocol), siteUrl)

            ' IIf evaluates both resource calls before choosing one; only the chosen string is
            ' sent.
            userHandler.AddGroup(groupInfo.Name, CStr(groupInfo.OwnerId), CStr(IIf(groupInfo.OwnerIsUser, ResourceStrings.UserOwnerType(), ResourceStrings.GroupOwnerType())), groupInfo.DefaultUserLoginName, groupInfo.Description)
         Catch ex As Web.Services.Protocols.SoapException
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.GroupUpdateFailed(), ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If userHandler IsNot Nothing Then
               userHandler.Dispose()
               userHandler = Nothing
            End If
         End Try
      End Sub

      ''' <summary>
      ''' Despite the overload name, this calls AddGroupToRole, which binds the principal tUID to
      ''' the role roleName.
      ''' </summary>
      Friend Sub CreateGroup(ByVal sPath As String, ByVal tUID As String, ByVal roleName As String)
         Dim groupProxy As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
         Try
            groupProxy = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            groupProxy.Url = SharePointConnection.BuildServiceUrl(sPath, SharePointConnection.ManagementType.UserGroup)
            groupProxy.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(groupProxy, Web.Services.Protocols.SoapHttpClientProtocol), sPath)

            groupProxy.AddGroupToRole(roleName, tUID)
         Catch ex As Web.Services.Protocols.SoapException
            ' This log entry uses its own source and includes both tUID and roleName, so a failed
            ' binding can be traced.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.AddGroupToRoleLogSource(), ResourceStrings.GroupUpdateFailed(), tUID, roleName, ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If groupProxy IsNot Nothing Then
               groupProxy.Dispose()
               groupProxy = Nothing
            End If
         End Try
      End Sub
#End Region

#Region "Member Methods"
      ''' <summary>
      ''' Works in two stages. First it makes every remote call while the proxy is open: users,
      ''' optionally groups, and for a web also the users of each group. Then, after the proxy is
      ''' disposed, it parses the XML and reports users, then groups, then each group's users
      ''' through request.OnCollect. Users are not de-duplicated, so someone who is in both the web
      ''' list and a group list is reported twice.
      ''' </summary>
      Friend Sub CollectMembers(ByVal request As MembersRequest, ByVal includeGroups As Boolean)
         Dim groupHandler As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
         Dim hierarchyCollection As Xml.XmlElement = Nothing
         Dim groupMembers As Xml.XmlElement = Nothing
         Dim userCollection As Xml.XmlElement = Nothing
         Dim del As New Generic.List(Of Xml.XmlElement)

         Try
            groupHandler = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
            groupHandler.Url = SharePointConnection.BuildServiceUrl(request.Url, SharePointConnection.ManagementType.UserGroup)
            groupHandler.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(groupHandler, Web.Services.Protocols.SoapHttpClientProtocol), request.Url)

            ' SharePointGroup ignores includeGroups. Any type not listed fetches nothing, so
            ' nothing is reported.
            Select Case request.Type
               Case DefinitionType.Web
                  hierarchyCollection = CType(groupHandler.GetUserCollectionFromWeb(), Xml.XmlElement)
                  If includeGroups Then
                     groupMembers = CType(groupHandler.GetGroupCollectionFromWeb(), Xml.XmlElement)

                     ' Guards against an empty group response before walking the child nodes.
                     If (groupMembers IsNot Nothing) AndAlso (groupMembers.FirstChild IsNot Nothing) AndAlso (groupMembers.FirstChild.ChildNodes IsNot Nothing) Then
                        Dim groupNodeEnumerator As Xml.XmlNode
                        For Each groupNodeEnumerator In groupMembers.FirstChild.ChildNodes
                           ' Fetches each group's users by its title attribute, which means one
                           ' extra round trip per group. For example, 4 groups make 6 calls in
                           ' total.
                           userCollection = CType(groupHandler.GetUserCollectionFromGroup(groupNodeEnumerator.Attributes(ResourceStrings.TitleAttribute()).Value), Xml.XmlElement)
                           If userCollection IsNot Nothing Then
                              del.Add(userCollection)
                           End If
                        Next
                     End If
                  End If
               Case DefinitionType.RoleDefinition
                  hierarchyCollection = CType(groupHandler.GetUserCollectionFromRole(request.Name), Xml.XmlElement)
                  If includeGroups Then
                     groupMembers = CType(groupHandler.GetGroupCollectionFromRole(request.Name), Xml.XmlElement)
                  End If
               Case DefinitionType.SharePointGroup
                  hierarchyCollection = CType(groupHandler.GetUserCollectionFromGroup(request.Name), Xml.XmlElement)
            End Select
         Catch ex As Web.Services.Protocols.SoapException
            ' Rethrowing here skips all the parsing below, so nothing is reported if any remote
            ' call fails.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectMembersFailed(), request.Name, request.Type, ex.Detail.InnerText)
            Throw New SharePointException(ex.Detail.InnerText)
         Finally
            If groupHandler IsNot Nothing Then
               groupHandler.Dispose()
               groupHandler = Nothing
            End If
         End Try

         If hierarchyCollection IsNot Nothing Then
            Try
               ' Each response wraps its user elements in its first child element.
               Dim users As Xml.XmlElement = CType(hierarchyCollection.FirstChild, Xml.XmlElement)
               For Each _user As Xml.XmlElement In users.ChildNodes
                  ' A user whose account type attribute matches the AD sync type is reported as
                  ' ADGroup. A missing attribute or any other value is reported as User.
                  If (_user.Attributes(ResourceStrings.AccountTypeAttribute()) IsNot Nothing) AndAlso _user.Attributes(ResourceStrings.AccountTypeAttribute()).Value = ResourceStrings.AdSyncAccountType() Then
                     request.OnCollect(New MemberInfo(CInt(_user.Attributes(ResourceStrings.IdAttribute()).Value), CStr(_user.Attributes(ResourceStrings.LoginNameAttribute()).Value), MemberInfo.MemberType.ADGroup))
                  Else
                     request.OnCollect(New MemberInfo(CInt(_user.Attributes(ResourceStrings.IdAttribute()).Value), CStr(_user.Attributes(ResourceStrings.LoginNameAttribute()).Value), MemberInfo.MemberType.User))
                  End If
               Next
            Catch ex As Exception
               ' A parse error stops the remaining users and is logged only; users reported before
               ' it stay reported.
               ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectMembersFailed(), ResourceStrings.UserCollectionContext(), request.Name, request.Type, ex.Message)
            End Try
         End If

         If groupMembers IsNot Nothing Then
            Try
               Dim groups As Xml.XmlElement = CType(groupMembers.FirstChild, Xml.XmlElement)
               For Each groupInfo As Xml.XmlElement In groups.ChildNodes
                  ' Groups are identified by id and title and reported as SPgroup.
                  Dim groupMember As MemberInfo = New MemberInfo(CInt(groupInfo.Attributes(ResourceStrings.IdAttribute()).Value), groupInfo.Attributes(ResourceStrings.TitleAttribute()).Value, MemberInfo.MemberType.SPgroup)
                  request.OnCollect(groupMember)
               Next
            Catch ex As Exception
               ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectMembersFailed(), ResourceStrings.GroupCollectionContext(), request.Type, ex.Message)
            End Try
         End If

         ' del is created when declared, so it is empty rather than Nothing when no groups were
         ' fetched, and the loop then does nothing.
         If del IsNot Nothing Then
            For Each userCollection In del
               ' Skips group responses that have no wrapper child.
               If userCollection.FirstChild IsNot Nothing Then
                  Dim users As Xml.XmlElement = CType(userCollection.FirstChild, Xml.XmlElement)
                  ' Unlike the two blocks above, this loop has no Try, so a parse error here
                  ' reaches the caller.
                  For Each _user As Xml.XmlElement In users.ChildNodes
                     If (_user.Attributes(ResourceStrings.AccountTypeAttribute()) IsNot Nothing) AndAlso _user.Attributes(ResourceStrings.AccountTypeAttribute()).Value = ResourceStrings.AdSyncAccountType() Then
                        request.OnCollect(New MemberInfo(CInt(_user.Attributes(ResourceStrings.IdAttribute()).Value), CStr(_user.Attributes(ResourceStrings.LoginNameAttribute()).Value), MemberInfo.MemberType.ADGroup))
                     Else
                        request.OnCollect(New MemberInfo(CInt(_user.Attributes(ResourceStrings.IdAttribute()).Value), CStr(_user.Attributes(ResourceStrings.LoginNameAttribute()).Value), MemberInfo.MemberType.User))
                     End If
                  Next
               End If
            Next
         End If
      End Sub

      ''' <summary>
      ''' Searches for principals by text, result limit and principal type. Each match is wrapped in
      ''' a PrincipalResult that carries the total number of matches, and is then sent to OnCollect.
      ''' For example, 3 matches produce three callbacks, each with TotalPrincipals set to 3. All
      ''' exceptions are logged and swallowed.
      ''' </summary>
      Friend Sub FindPrincipals(ByVal request As PrincipalSearchRequest)
         Dim peopleProxy As Pelvera.SharePoint.Remoting.PeopleManagement.People = Nothing
         Dim retvalarr As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo() = Nothing
         Try
            Dim retvalarrlen As Integer
            Dim available As PrincipalResult

            peopleProxy = New Pelvera.SharePoint.Remoting.PeopleManagement.People()
            peopleProxy.Url = SharePointConnection.BuildServiceUrl(request.Url, SharePointConnection.ManagementType.People)
            peopleProxy.Credentials = Credentials

            Me._serviceContext.ApplySoapAuthentication(CType(peopleProxy, Web.Services.Protocols.SoapHttpClientProtocol), request.Url)

            retvalarr = peopleProxy.SearchPrincipals(request.SearchText, request.MaxSearchResult, request.PrincipalType)
            retvalarrlen = retvalarr.Length

            Dim ce As Integer
            For ce = 0 To retvalarr.Length - 1
               available = New PrincipalResult(retvalarr(ce))
               available.TotalPrincipals = retvalarrlen
               request.OnCollect(available)
            Next ce
         Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.FindPrincipalsFailed(), ex.Message)
         Finally
            If peopleProxy IsNot Nothing Then
               peopleProxy.Dispose()
               peopleProxy = Nothing
            End If
         End Try
      End Sub
#End Region

#Region "Constructor"
      ''' <summary>
      ''' Reads connection.Credentials right away, so the connection must not be Nothing. Both
      ''' fields are set before any service method can use them.
      ''' </summary>
      Friend Sub New(ByVal connection As SharePointConnection)
         MyBase.New()
         Me._serviceContext = connection
         Me._credentials = Me._serviceContext.Credentials
      End Sub
#End Region

   End Class

End Namespace
