' Builds the users, groups, role assignments and root web of a SharePoint web for the remoting
' layer, and lists the web templates it can use. Users and groups are parsed from XML nodes into
' collections owned by this web, but a portal subsite builds its users from the root web's user
' document and its own permission document. Calls split on Version.Family: SharePoint 2010 and
' later go through CSOM, older versions walk ParentWeb or call the site web service. Most failures
' are logged through ErrorLog and swallowed, so callers get empty, partial or cached results
' instead of exceptions. Option Compare Text makes the = string tests here case-insensitive.
Option Compare Text

Imports System.Xml
Imports System.Collections.Specialized
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPWeb
    Implements System.IDisposable
    Implements RequestManagement.IRemoteObject
    Implements RequestManagement.ICopyable(Of SPWeb, Schema.XWebCreate, Schema.XWebUpdate)

    ''' <summary>
    ''' Filled by PrepareUserGroups; a Nothing node leaves the previous collection in place.
    ''' </summary>
    Private _groups As SPUserGroupCollection
    ''' <summary>
    ''' Filled by PrepareUsers from either the passed node or, for a portal subsite, the root web's
    ''' documents.
    ''' </summary>
    Private _users As SharePointUserCollection
    ''' <summary>
    ''' Appended to by LoadAllGroups, so it must exist before that method is called.
    ''' </summary>
    Private myAllGrousp As SPUserGroupCollection
    ''' <summary>
    ''' Appended to by LoadAllUsers, so it must exist before that method is called.
    ''' </summary>
    Private myAllUsers As SharePointUserCollection
    ''' <summary>
    ''' Holds the Boolean returned by the last BreakInheritance call.
    ''' </summary>
    Private _hadsecurityinheritance As Boolean
    ''' <summary>
    ''' Cache behind RoleAssignmentsCSOM; only a successful query fills it.
    ''' </summary>
    Private _roleAssignements As List(Of Microsoft.SharePoint.Client.RoleAssignment)
    ''' <summary>
    ''' Created lazily by InitializeSiteUserGroupTable.
    ''' </summary>
    Private _SiteGroup As Schema.SiteUserGroup.UserGroupDataTable
    ''' <summary>
    ''' Created lazily by InitializeSiteUserInformationTable.
    ''' </summary>
    Private _SiteUserInformation As Schema.SiteUsersInformation.SiteUserInformationDataTable

    ''' <summary>
    ''' Each Group element under the node becomes an SPUserGroup built with True. A bad element is
    ''' logged with its XML and skipped, so the rest are still added.
    ''' </summary>
    Private Sub PrepareUserGroups(ByVal a As System.Xml.XmlNode)
        Try
            If Not a Is Nothing Then
                _groups = New SPUserGroupCollection(Me)
                Dim w As SPUserGroup = Nothing
                Dim xRoot As XmlDocument = New XmlDocument()
                ' The node's XML is reloaded into a new document, so the search below runs on a
                ' copy and cannot change the caller's node.
                xRoot.LoadXml(a.OuterXml)
                For Each x As XmlElement In xRoot.GetElementsByTagName("Group")
                    Try
                        w = New SPUserGroup(Me, x, True)
                        _groups.AddToCollection(w)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPweb", "LoadUserGroupCollection", "Preparing SPuserGroupCollection from xmlelements", ex.Message, x.OuterXml)
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadUserGroupCollection", "Preparing SPuserGroupCollection from xmlelements", ex.Message)
        Finally
            a = Nothing
        End Try
    End Sub

    Private Sub PrepareUsers(ByVal a As System.Xml.XmlNode)
        Try
            ' In this branch the passed node is not read at all; users come from the root web's
            ' user document and this web's permission document.
            If IsPortalSubsite Then

                '*****************************************
                'Remoting user collection preparation

                Dim xntab As New NameValueCollection

                Dim xSubPermissionDoc As XmlDocument = PermissionXMlDocument
                Dim xRoot As SPWeb = GetRootWeb(Me)
                xRoot.PrepareSiteGroups()
                Dim siteUseraccount As SharePointUserCollection = xRoot.AllUsers

                Dim xSubUserTempDoc As XmlDocument = xRoot.UserCollectionDocument
                ' The collection is replaced before any parsing, so an exception part-way leaves
                ' _users holding only the users added so far.
                Me._users = New SharePointUserCollection(Me)

                Dim xpermissionList As New List(Of String)

                Dim xpermissionUserList As New List(Of String)

                ' A Permission element without UserLogin grants a role by RoleName; one with
                ' UserLogin grants rights to one user directly.
                For Each xPermission As XmlNode In xSubPermissionDoc.GetElementsByTagName("Permission")
                    If xPermission.Attributes("UserLogin") Is Nothing Then
                        xpermissionList.Add(xPermission.Attributes("RoleName").Value)
                    Else
                        xpermissionUserList.Add(xPermission.Attributes("UserLogin").Value)
                    End If
                Next

                ' Only root-web roles named by a role permission are used, and a member counts
                ' only if the root user document has a User with that ID.
                For Each sprdef As SPRoleDefinition In xRoot.RoleDefinitions
                    If xpermissionList.Contains(sprdef.Name) Then
                        For Each rmember As RequestManagement.MemberCollectRequestResult In sprdef.RoleDefinitionMembers
                            For Each xuser As XmlNode In xSubUserTempDoc.GetElementsByTagName("User")
                                ' CDbl needs a numeric ID attribute; a non-numeric one throws and
                                ' ends the whole method through the outer Catch.
                                If CDbl(xuser.Attributes("ID").Value) = rmember.ID Then
                                    ' NameValueCollection.Add appends to an existing key, so
                                    ' member 7 in roles Read and Contribute gives xntab("7") =
                                    ' "Read,Contribute".
                                    xntab.Add(CStr(rmember.ID), sprdef.Name)
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                Next


                For Each sKey As String In xntab.AllKeys
                    For Each xuser As XmlNode In xSubUserTempDoc.GetElementsByTagName("User")
                        If xuser.Attributes("ID").Value = sKey Then
                            Dim userPermission As New SharePointUser(Me, CType(xuser, XmlElement), False)
                            _users.AddToCollection(userPermission)
                            userPermission.AssociatedRoles = New SPRoleDefinitionCollection(Me)
                            ' The comma-joined value is split back into role names, so
                            ' "Read,Contribute" yields two entries looked up by name in the root
                            ' web's role definitions.
                            Dim xAssRoles() As String = xntab(sKey).Split(CChar(","))
                            For Each strRole As String In xAssRoles
                                userPermission.AssociatedRoles.AddToCollection(xRoot.RoleDefinitions(strRole))
                            Next
                        End If
                    Next
                Next

                ' Users granted rights directly are matched to the user document by login,
                ' ignoring case under the invariant culture.
                For Each sUser As String In xpermissionUserList
                    For Each xuser As XmlNode In xSubUserTempDoc.GetElementsByTagName("User")
                        If String.Equals(sUser, xuser.Attributes("LoginName").Value, StringComparison.InvariantCultureIgnoreCase) Then
                            ' Every Permission element scanned here, role permissions included,
                            ' needs a MemberID attribute, or the exception ends the whole method.
                            ' Each Permission whose MemberID matches adds its own SharePointUser.
                            For Each xpermissionUser As XmlNode In xSubPermissionDoc.GetElementsByTagName("Permission")
                                If xpermissionUser.Attributes("MemberID").Value = xuser.Attributes("ID").Value Then
                                    Dim userPermission As New SharePointUser(Me, CType(xuser, XmlElement), False)
                                    _users.AddToCollection(userPermission)
                                    Dim userId As Long = CLng(xpermissionUser.Attributes("MemberID").Value)
                                    ' Mask is read as an Integer, cast to SPRights, and converted
                                    ' to a base permission; both forms are stored on the user.
                                    Dim myUserRights As SPRights = CType(CInt(xpermissionUser.Attributes("Mask").Value), SPRights)
                                    Dim userBasePermission As SPBasePermission = SPUtility.ConvertRightsToBasePermission(myUserRights)
                                    userPermission.AssocitedPermissions = userBasePermission
                                    userPermission.AssociatedRights = myUserRights
                                End If

                            Next
                        End If
                    Next
                Next

            Else

                ' In this branch a Nothing node leaves _users unchanged. Otherwise each User
                ' element becomes a SharePointUser built with True, and bad elements are logged
                ' and skipped.
                If Not a Is Nothing Then
                    Me._users = New SharePointUserCollection(Me)
                    Dim col As SharePointUser = Nothing
                    Dim xRoot As New XmlDocument()
                    xRoot.LoadXml(a.OuterXml)
                    For Each x As XmlElement In xRoot.GetElementsByTagName("User")
                        Try
                            col = New SharePointUser(Me, x, True)
                            _users.AddToCollection(col)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPweb", "LoadUserCollection", "Preparing UserCollection from xmlelements-inner", ex.Message, x.OuterXml)
                        End Try
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadUserCollection", "Preparing UserCollection from xmlelements-outer", ex.Message)
        Finally
            a = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' BreakInheritance method
    ''' </summary>
    Public Sub BreakInheritance()
        ' The flag returned by the CSOM call is stored in _hadsecurityinheritance.
        Me._hadsecurityinheritance = RequestManager.CSOM.BreakWebInheritance(Me)
    End Sub


    ''' <summary>
    ''' InitializeSiteUserGroupTable method
    ''' </summary>
    Public Sub InitializeSiteUserGroupTable()
        Try
            ' Repeated calls keep the existing table and its rows.
            If _SiteGroup Is Nothing Then
                _SiteGroup = New Schema.SiteUserGroup.UserGroupDataTable()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "InitializeSiteUserGroupTable", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' InitializeSiteUserInformationTable method
    ''' </summary>
    Private Sub InitializeSiteUserInformationTable()
        Try
            ' Repeated calls keep the existing table and its rows.
            If _SiteUserInformation Is Nothing Then
                _SiteUserInformation = New Schema.SiteUsersInformation.SiteUserInformationDataTable
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "InitializeSiteUserGroupTable", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The node must be an XmlElement, or the cast fails. Failures are logged and that user is
    ''' dropped.
    ''' </summary>
    Private Sub LoadAllUsers(ByVal ci As System.Xml.XmlNode)
        Try
            Dim sUsers As New SharePointUser(Me, CType(ci, XmlElement), False)
            myAllUsers.AddToCollection(sUsers)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadAllUsers", "User collection", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The node must be an XmlElement, or the cast fails. Failures are logged and that group is
    ''' dropped.
    ''' </summary>
    Private Sub LoadAllGroups(ByVal ci As System.Xml.XmlNode)
        Try
            Dim sUsers As New SPUserGroup(Me, CType(ci, XmlElement), False)
            myAllGrousp.AddToCollection(sUsers)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadAllGroups", "UserGroup collection", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' retrieves the role assignments of the web (sharepoint 2010 feature)
    ''' </summary>
    Public ReadOnly Property RoleAssignmentsCSOM() As List(Of Microsoft.SharePoint.Client.RoleAssignment)
        Get
            ' Below SharePoint 2010 no query is made, and the cached field is returned as it
            ' stands.
            If (Version.Family >= SPVersionFamily.SharePoint2010) Then
                ' The result is cached on first read. A failed query returns an empty list that
                ' is not cached, so the next read queries again.
                If Me._roleAssignements Is Nothing Then
                    Try
                        Me._roleAssignements = RequestManager.CSOM.GetWebPermissions(Me)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAssociatedPermissionForweb", "Preparation", ex.Message)
                        Return New List(Of Microsoft.SharePoint.Client.RoleAssignment)
                    End Try
                End If
            End If
            Return Me._roleAssignements
        End Get
    End Property
    ''' <summary>
    ''' Queries on every call and neither reads nor fills the RoleAssignmentsCSOM cache. A failure
    ''' is logged and returns an empty list.
    ''' </summary>
    Public Function GetAssociatedPermission() As List(Of Microsoft.SharePoint.Client.RoleAssignment)
        Dim _Returnlist As New List(Of Microsoft.SharePoint.Client.RoleAssignment)
        Try
            _Returnlist = RequestManager.CSOM.GetWebPermissions(Me)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAssociatedPermissionForweb", "Preparation", ex.Message)
        End Try
        Return _Returnlist
    End Function

    ''' <summary>
    ''' Gets the root web of current web(sharepoint 2010 feature)
    ''' </summary>
    Public ReadOnly Property TopRoot() As SPWeb
        Get
            ' Inside GetRootWeb, _rootweb is a local variable, so only this getter fills the
            ' cached field. A Nothing result leaves the field empty, and the next read tries
            ' again.
            If _rootweb Is Nothing Then
                _rootweb = GetRootWeb(Me)
            End If
            Return _rootweb
        End Get
    End Property

    ''' <summary>
    ''' On a failure the error is logged and the method returns whatever it held at that point:
    ''' Nothing if the CSOM fetch failed, or the web being examined on the older path.
    ''' </summary>
    Public Function GetRootWeb(ByVal web As SPWeb) As SPWeb
        Dim tweb As SPWeb = Nothing
        Dim _rootweb As SPWeb = Nothing
        Try
            If Version.Family >= SPVersionFamily.SharePoint2010 Then
                ' On 2010 and later the web argument is not used; the root is fetched for this
                ' instance's Url.
                _rootweb = CType(Me.RequestManager.CSOM.FetchRootWeb(Url), SPWeb)
            Else
                _rootweb = web
                ' The older path recurses up ParentWeb until a web has none. For site/a/b, b leads
                ' to a, a leads to site, and site has no parent, so site is returned.
                tweb = web.ParentWeb
                If Not tweb Is Nothing Then
                    _rootweb = GetRootWeb(tweb)
                Else
                    Return _rootweb
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetRootWeb", ex.Message)
        End Try
        Return _rootweb
    End Function

    ''' <summary>
    ''' Get available web templates of a web
    ''' </summary>
    Public Function GetAvailableTemplates() As List(Of String)
        ' Only titles of templates that are not hidden are returned. On an error the list holds
        ' whatever was added before it.
        Dim templateCollection As New SiteManagement.Sites
        Dim templates As New List(Of String)
        Dim myTemplateList() As SiteManagement.Template

        'Sharepoint 2010 object model
        If Version.Family >= SPVersionFamily.SharePoint2010 Then
            Try
                Try
                    ' A non-positive LCID is logged and _LCID is set to 1033 before the query
                    ' reads LCID.
                    If LCID <= 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates less", _LCID, Url)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates less", LCID)
                        _LCID = 1033
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Begin", _LCID, Url)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Begin", LCID)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates exception", ex.Message)
                End Try
                Using xcontext As Microsoft.SharePoint.Client.ClientContext = RequestManager.CreateClientContext(Url)
                    Dim xweb As Microsoft.SharePoint.Client.Web = xcontext.Web
                    ' The False argument leaves out templates for other languages. Load and
                    ' ExecuteQuery must run before the collection can be enumerated.
                    Dim CSom_templates As Microsoft.SharePoint.Client.WebTemplateCollection = xweb.GetAvailableWebTemplates(CUInt(LCID), False)
                    xcontext.Load(CSom_templates)
                    xcontext.ExecuteQuery()
                    For Each xwebtemp As Microsoft.SharePoint.Client.WebTemplate In CSom_templates
                        If xwebtemp.IsHidden = False Then
                            templates.Add(xwebtemp.Title)
                        End If
                    Next
                End Using


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTempltes1", LCID, ex.Message)
            End Try
        Else
            Try
                ' The site web service proxy is pointed at this web's management URL and given the
                ' request manager's credentials and configuration.
                templateCollection.Url = RequestManagement.HttpRequestManager.GetManagementUrl(Me.Url, RequestManagement.HttpRequestManager.SPWebServiceManagementName.Site)
                templateCollection.Credentials = RequestManager.Credentials
                Me.RequestManager.AssociateCredentialConfiguration(templateCollection, Me.Url)
                Try
                    If LCID <= 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates less", _LCID, Url)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates less", LCID)
                        _LCID = 1033
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Begin", _LCID, Url)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Begin", LCID)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates exception", ex.Message)
                End Try

                ' GetSiteTemplates fills myTemplateList through its ByRef argument.
                Dim myObject As UInteger = templateCollection.GetSiteTemplates(CUInt(LCID), myTemplateList)
                ' If nothing came back for LCID, the call is repeated with 1033. If that also
                ' returns Nothing, the loop throws and the Catch below logs it.
                If (Not myTemplateList Is Nothing) AndAlso (myTemplateList.Length > 0) Then
                    For Each staticTemplate As SiteManagement.Template In myTemplateList
                        If staticTemplate.IsHidden = False Then
                            templates.Add(staticTemplate.Title)
                        End If
                    Next
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Lcid fails", LCID, Url)
                    myObject = templateCollection.GetSiteTemplates(1033UI, myTemplateList)
                    For Each staticTemplate As SiteManagement.Template In myTemplateList
                        If staticTemplate.IsHidden = False Then
                            templates.Add(staticTemplate.Title)
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTempltes1", LCID)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates2", ex.Message)
                ' For a SoapException the fault Detail text is logged too. The inner Try keeps a
                ' missing Detail from escaping this handler.
                Try
                    If Not ex Is Nothing Then
                        If TypeOf ex Is System.Web.Services.Protocols.SoapException Then
                            Dim myException As System.Web.Services.Protocols.SoapException
                            myException = CType(ex, System.Web.Services.Protocols.SoapException)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates3", ex.Message, myException.Detail.InnerText)
                        End If
                    End If
                Catch ex2 As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates4", ex2.Message)
                End Try
            End Try
        End If

        ' Both branches return titles only. The list may be empty when every query failed.
        Return templates
    End Function


End Class
End Namespace
