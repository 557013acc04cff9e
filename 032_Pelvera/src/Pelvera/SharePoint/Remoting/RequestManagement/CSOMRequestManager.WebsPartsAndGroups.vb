' Provisions and inspects SharePoint sites through the client object model. Each routine builds
' its own client context from an SPWeb's RequestManager (two take a context from elsewhere),
' queues requests and sends them with ExecuteQuery. The routines create subsites, break a site's
' permission inheritance, read or close a page's web parts, read a list's default content type,
' add content types to a list, create groups with roles and members, and find a list item by a
' field value. Most failures are caught and written to the shared error log instead of being
' raised.
Imports System.Xml
Imports Microsoft.SharePoint.Client.WebParts
Imports System.Collections.Generic
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Taxonomy
Imports System.Security.Claims
Imports Microsoft.SharePoint.Client.Utilities
Imports Microsoft.SharePoint
Imports System.Runtime.InteropServices

Imports Pelvera.SharePoint.Remoting.Common
Imports Pelvera.SharePoint.Remoting.Serialization
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Providers
Namespace Pelvera.SharePoint.Remoting.RequestManagement
Partial Public Class CSOMRequestManager

#Region "CSOM CreateWeb"

    ''' <summary>
    ''' Returns the new site's full URL on success; on any failure the Title passed in is returned
    ''' instead, so callers cannot tell success from failure by the result's shape alone.
    ''' </summary>
    Friend Function CreateWeb(ByVal ParentWeb As SPWeb, ByVal Title As String, ByVal Description As String, ByVal SiteRelativeUrl As String, ByVal Template As String, ByVal Language As Integer, ByVal UseSamePermissionsAsParentSite As Boolean, ByVal strError As String) As String

        Dim WebUrl As String = String.Empty

        WebUrl = Title

        Using spClientContext As ClientContext = ParentWeb.RequestManager.CreateClientContext(ParentWeb.Url)
            Dim spWeb As Web = spClientContext.Web
            Dim spWebCreationInfo As New WebCreationInformation
            spWebCreationInfo.Title = Title
            spWebCreationInfo.Description = Description
            spWebCreationInfo.Url = SiteRelativeUrl
            spWebCreationInfo.WebTemplate = Template
            spWebCreationInfo.Language = Language
            spWebCreationInfo.UseSamePermissionsAsParentSite = UseSamePermissionsAsParentSite
            Dim subweb As Web
            Try
                subweb = spWeb.Webs.Add(spWebCreationInfo)

                ' Loading ServerRelativeUrl gives the queued Add something to bring back, so the
                ' single ExecuteQuery below creates the site and confirms it in one round trip.
                spClientContext.Load(subweb, Function(w) w.ServerRelativeUrl)

                spClientContext.ExecuteQuery()

                ' The URL is built from its parts, not read from the server: ParentWeb.Url
                ' "/sites/a" with SiteRelativeUrl "team" gives "/sites/a/team".
                WebUrl = ParentWeb.Url & "/" & SiteRelativeUrl
            Catch ex As System.Exception
                strError = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateWeb", ex.Message)
            End Try
        End Using

        Return WebUrl

    End Function

#End Region

#Region "Break Web Inheritance"
    ''' <summary>
    ''' Returns True when the site already had unique role assignments and False after breaking
    ''' inheritance; if anything throws, nothing is returned explicitly, so the result is the
    ''' Boolean default False.
    ''' </summary>
    Friend Function BreakInheritance(ByVal parentWeb As SPWeb) As Boolean
        Try
            Dim clientContext As ClientContext = parentWeb.RequestManager.CreateClientContext(parentWeb.Url)
            Try
                Dim spWeb As Web = clientContext.Web

                clientContext.Load(spWeb)
                ' HasUniqueRoleAssignments must be loaded and the query run before the If below
                ' can read it.
                clientContext.Load(spWeb, Function(webtoload) webtoload.HasUniqueRoleAssignments)

                clientContext.ExecuteQuery()
                If Not (spWeb.HasUniqueRoleAssignments) Then
                    ' The first argument False starts the site with no role assignments copied
                    ' from the parent; the second, True, clears unique assignments on child
                    ' scopes.
                    spWeb.BreakRoleInheritance(False, True)
                    clientContext.ExecuteQuery()

                    Return False
                Else

                    Return True
                End If
            Finally
                If (Not (clientContext) Is Nothing) Then
                    CType(clientContext, IDisposable).Dispose()
                End If
            End Try
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "BreakInheritance", ex.Message)
        End Try
    End Function
#End Region

#Region "Webparts in the page"

    ''' <summary>
    ''' Uses the page's server-relative URL as given, unlike CloseWebPartsInPage, which prefixes the
    ''' site's own path. On any exception the error is swallowed and the result is Nothing.
    ''' </summary>
    Friend Function GetWebPartsInPage(ByVal ServerRelativeUrl As String, ByVal web As SPWeb) As WebPartDefinitionCollection
        Try
            Dim pageFile As File = Nothing

            Dim webpartManager As LimitedWebPartManager = Nothing

            Dim wpColl As WebPartDefinitionCollection = Nothing

            Using spclientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)

                pageFile = spclientContext.Web.GetFileByServerRelativeUrl(ServerRelativeUrl)
                ' The Shared scope gives the web parts every user sees, not a user's personal
                ' view.
                webpartManager = pageFile.GetLimitedWebPartManager(PersonalizationScope.Shared)
                wpColl = webpartManager.WebParts
                spclientContext.Load(webpartManager)
                spclientContext.Load(wpColl)

                spclientContext.ExecuteQuery()

            End Using
            ' The collection is returned after its context has been disposed, so only values
            ' loaded by the query above are available to the caller.
            Return wpColl
        Catch ex As System.Exception
        End Try
    End Function

    Friend Function CloseWebPartsInPage(ByVal ServerRelativeUrl As String, ByVal web As SPWeb)
        Try
            Dim pageFile As File = Nothing
            Dim webpartManager As LimitedWebPartManager = Nothing
            Dim wpColl As WebPartDefinitionCollection = Nothing
            Dim spClientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)

            Try
                ' The site's ServerRelativeUrl is fetched first because the page path is built
                ' from it below.
                spClientContext.Load(spClientContext.Web, Function(w) w.ServerRelativeUrl)
                spClientContext.ExecuteQuery()

                ' ServerRelativeUrl here is relative to the site: a site at "/sites/a" and
                ' "/Pages/home.aspx" give "/sites/a/Pages/home.aspx", so the argument must start
                ' with a slash.
                pageFile = spClientContext.Web.GetFileByServerRelativeUrl(spClientContext.Web.ServerRelativeUrl & ServerRelativeUrl)
                webpartManager = pageFile.GetLimitedWebPartManager(PersonalizationScope.Shared)
                wpColl = webpartManager.WebParts
                spClientContext.Load(webpartManager)
                spClientContext.Load(wpColl)
                spClientContext.ExecuteQuery()
                ' Close and save requests for every web part are only queued here and sent
                ' together by the ExecuteQuery after the loop.
                For Each wp As WebPartDefinition In wpColl
                    wp.CloseWebPart()
                    wp.SaveWebPartChanges()
                Next
                spClientContext.ExecuteQuery()
            Finally
                If Not (spClientContext Is Nothing) Then
                    CType(spClientContext, IDisposable).Dispose()
                End If
            End Try
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CloseWebPartsInPage", ex.Message)
        End Try
    End Function

#End Region

#Region "Get DefaultContentTypeID"

    ''' <summary>
    ''' The Using block disposes the caller's clientContext when this returns, so the caller must
    ''' not reuse it. It takes three round trips: the lists, the list's root folder, then the
    ''' folder's content type order.
    ''' </summary>
    Friend Function GetDefaultContentTypeID(clientContext As ClientContext, listId As Guid) As String
        Dim DefaultContentTypeID As String
        Try
            Using ctx As ClientContext = clientContext
                Dim lstcollection As ListCollection = ctx.Web.Lists

                ctx.Load(lstcollection)
                ctx.ExecuteQuery()

                Dim lst As List = lstcollection.GetById(listId)

                ctx.Load(lst, Function(s) s.RootFolder)
                ctx.ExecuteQuery()
                Dim root As Folder = lst.RootFolder

                ctx.Load(root, Function(r) r.ContentTypeOrder)
                ctx.ExecuteQuery()

                Dim cTypeIds As List(Of ContentTypeId) = root.ContentTypeOrder
                ' The first entry in the root folder's ContentTypeOrder is the list's default
                ' content type. An empty order throws here, which is logged, and the function then
                ' returns Nothing.
                DefaultContentTypeID = cTypeIds.Item(0).ToString()

                Return DefaultContentTypeID

            End Using

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetDefaultContentTypeID - fields xml", ex.Message)
        End Try

    End Function

#End Region

#Region "Associate Content Type"
    ''' <summary>
    ''' Returns the requested names that match no content type available to the site;
    ''' contentTypeNameList is changed in place, since names already on the list are removed from
    ''' it.
    ''' </summary>
    Friend Function AssociateContentTypes(ByVal list As SPList, ByVal contentTypeNameList As List(Of String)) As String
        Dim contentTypeNames As String = String.Empty
        Using ctx As ClientContext = list.ParentWeb.RequestManager.CreateClientContext(list.ParentWeb.Url)
            Dim spList As List = Nothing
            Dim web As Web = ctx.Web
            ' The list is found by its title on the site built from list.ParentWeb, so two lists
            ' with the same title are not told apart.
            spList = web.Lists.GetByTitle(list.Title)
            ctx.Load(web.AvailableContentTypes)
            ctx.Load(spList.ContentTypes)
            ctx.ExecuteQuery()
            Dim webCollection As List(Of ContentType) = web.AvailableContentTypes.ToList()

            For Each listContentType As ContentType In spList.ContentTypes
                ' Removing names already on the list keeps AddExistingContentType from being asked
                ' to add a duplicate.
                contentTypeNameList.Remove(listContentType.Name)
            Next


            For Each strContentType As String In contentTypeNameList
                ' Matching is by exact name, and only the first match is used.
                Dim contentType As ContentType = webCollection.Where(Function(ct) ct.Name = strContentType).FirstOrDefault()
                If contentType IsNot Nothing Then
                    spList.ContentTypes.AddExistingContentType(contentType)
                Else
                    ' Unmatched names are appended with nothing between them, so missing "A" and
                    ' "B" give "AB".
                    contentTypeNames &= strContentType
                End If

            Next

            Try
                ' All adds go to the server in this one batch; if it fails, the error is logged
                ' and the unmatched names are still returned.
                ctx.ExecuteQuery()
            Catch ex As System.Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "AssociateContentTypes", ex.Message)
            End Try
        End Using
        Return contentTypeNames
    End Function
#End Region

#Region "Get Users from a list"
    ''' <summary>
    ''' Loads every item of the site's user information list. The return value is left at Nothing,
    ''' so only errorMessage carries an outcome back. The context taken from web.ClientContext is
    ''' disposed at the end.
    ''' </summary>
    Friend Function GetUserCollectionFromList(web As SPWeb, ByRef errorMessage As String) As Object
        Try
            Dim clientContext As ClientContext = web.ClientContext
            Try
                Dim list As List = clientContext.Web.SiteUserInfoList
                Dim itemQuery As CamlQuery = CamlQuery.CreateAllItemsQuery()
                Dim itemCollection As ListItemCollection = list.GetItems(itemQuery)
                clientContext.Load(itemCollection)
                clientContext.ExecuteQuery()
                For Each item As ListItem In itemCollection

                Next
            Finally
                If Not (clientContext Is Nothing) Then
                    CType(clientContext, IDisposable).Dispose()
                End If
            End Try
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "Getusercollectionfromlist", ex.Message, web.Url)
            errorMessage = ex.Message
        End Try
    End Function
#End Region

#Region "Add Group to Web"

    ''' <summary>
    ''' The result is True only when the group itself was created; failures assigning roles or
    ''' members afterwards only set strError.
    ''' </summary>
    Friend Function AddGrouptoWeb(ByVal web As SPWeb, ByVal group As SPUserGroup, ByVal isAssociateRoles As Boolean, ByVal UserMapList As List(Of UserMapped), ByRef strError As String) As Boolean
        Dim success As Boolean = False

        Using clientcontext As ClientContext = web.RequestManager.CreateClientContext(web.Url)
            Try

                Dim spGrpCreationInfo As New GroupCreationInformation()
                spGrpCreationInfo.Description = group.Description
                spGrpCreationInfo.Title = group.Name
                clientcontext.Web.SiteGroups.Add(spGrpCreationInfo)
                clientcontext.ExecuteQuery()

                success = True

            Catch ex As System.Exception
                strError = "Could not add the Group [" & group.Name & "] " & ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddGroup", strError)
            Finally

                ' The Finally block runs after the Catch as well, so this flag is what keeps roles
                ' and members from being added to a group that was never created.
                If success Then

                    Try
                        If isAssociateRoles Then
                            Dim spRoleDefBindColl As New RoleDefinitionBindingCollection(clientcontext)
                            For Each roleDefItem As SPRoleDefinition In group.AssociatedRoles
                                ' Hidden role definitions are skipped, and the rest are looked up
                                ' on the target site by name, so a name the site lacks makes the
                                ' batch below fail.
                                If Not roleDefItem.Hidden Then
                                    spRoleDefBindColl.Add(clientcontext.Web.RoleDefinitions.GetByName(roleDefItem.Name))
                                End If
                            Next
                            ' The new group is found again by name because the result of
                            ' SiteGroups.Add above was not kept.
                            clientcontext.Web.RoleAssignments.Add(clientcontext.Web.SiteGroups.GetByName(group.Name), spRoleDefBindColl)
                            clientcontext.ExecuteQuery()
                        End If
                        AddAssociatedUserToGroup_csom(group.Members, group.CSOMGroup, clientcontext, UserMapList, strError)
                    Catch exp As System.Exception
                        strError = "Could not associate role to the Group [" & group.Name & "]"
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedRolesToGroup-csom", strError, exp.Message)
                    End Try
                End If

            End Try


        End Using

        Return success
    End Function

    ''' <summary>
    ''' Each member is sent in its own ExecuteQuery inside its own Try, so one failed user is logged
    ''' and the loop goes on; strError keeps only the most recent failure message.
    ''' </summary>
    Friend Sub AddAssociatedUserToGroup_csom(ByVal userCollection As SharePointUserCollection, ByVal spGroup As Group, ByVal clientContext As ClientContext, ByVal UserMapList As List(Of UserMapped), Optional ByRef strError As String = "")
        Try
            For Each strUserAndGroup As SharePointUser In userCollection
                Try
                    Dim strLogin As String = strUserAndGroup.LoginName
                    ' A member's login is swapped for the TargetUser of the first mapping whose
                    ' SourceUser equals it exactly; members with no mapping keep their own login.
                    Dim matchedUsers = (From usermap In UserMapList Where usermap.SourceUser = strUserAndGroup.LoginName Select usermap)
                    If matchedUsers.Count > 0 Then
                        Dim user = matchedUsers.First()
                        strLogin = user.TargetUser
                    End If
                    Dim _user As User = clientContext.Web.EnsureUser(strLogin)
                    If _user IsNot Nothing Then
                        ' The group is looked up by spGroup.LoginName, not by the name used when
                        ' it was created.
                        Dim groupName As String = spGroup.LoginName
                        clientContext.Web.SiteGroups.GetByName(groupName).Users.AddUser(_user)
                        clientContext.ExecuteQuery()
                    Else
                        strError = strUserAndGroup.Name & " is not found"
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup-csom", strError)
                    End If
                Catch exp As System.Exception
                    strError = "Could not associate role to the Group [" & spGroup.LoginName & "]"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup-csom", strError, exp.Message)
                End Try
            Next
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPUserGroupCollection", "AddAssociatedUserToGroup-csom-outer", strError, ex.Message)
        End Try
    End Sub

#End Region

#Region "Helper function to get item id for a value in list"

    ''' <summary>
    ''' webUrl is the value searched for in the field named by strInternalName; the context itself
    ''' is built from web.Url. Returns the first matching item's Id as text, or "-1" when nothing
    ''' matches.
    ''' </summary>
    Friend Function GetListItemId(ByVal webUrl As String, ByVal web As SPWeb, ByVal lstGuid As String, ByVal strInternalName As String) As String
        Using clientContext As ClientContext = web.RequestManager.CreateClientContext(web.Url)

            Dim returnId As String = "-1"
            Dim currentWeb As Web = clientContext.Web
            Dim objList As List = currentWeb.Lists.GetById(New Guid(lstGuid))
            Dim camlQuery As New CamlQuery()
            ' SecurityElement.Escape turns characters such as <, >, &, " and ' into XML entities,
            ' so both the field name and the value stay well-formed inside the CAML.
            camlQuery.ViewXml = "<View><Query><Where><Eq><FieldRef Name=""" & System.Security.SecurityElement.Escape(strInternalName) & """ /><Value Type=""Text"">" & System.Security.SecurityElement.Escape(webUrl) & "</Value></Eq></Where></Query><RowLimit>100</RowLimit></View>"
            Dim collListItem As ListItemCollection = objList.GetItems(camlQuery)

            clientContext.Load(collListItem)
            clientContext.ExecuteQuery()
            For Each oListItem As ListItem In collListItem
                ' Only the first of up to 100 returned items is used; its integer Id is converted
                ' to a string on assignment.
                returnId = oListItem.Id
                Exit For
            Next

            Return returnId

        End Using
    End Function


#End Region

End Class
End Namespace
