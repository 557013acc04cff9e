' Reads the site and list templates of this web, passes inventory collection to the request
' manager, and loads the users and groups that hold role assignments on the web. Each step picks a
' path by server version: SharePoint 2010 and later go through the client object model
' (ClientContext), and older servers go through the SOAP web service proxies, whose XML is handed
' to other loaders of the class. The template methods log failures and return whatever they have
' gathered, so a caller may get an empty or partial list instead of an exception. The two private
' loaders rebuild m_siteUserGroups and m_siteUsers from RoleAssignmentsCSOM, and they run one
' server query per role assignment.
Option Compare Text

Imports System.Collections.Generic
Imports System.Xml

Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Utilities

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Web.Services.Protocols
Imports System.ServiceModel
Imports System.Collections.ObjectModel
Namespace Pelvera.SharePoint.Remoting
    Partial Public Class SPWeb
        Implements IDisposable, Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject, ICopyable(Of SPWeb, Schema.XWebCreate, Schema.XWebUpdate)

#Region "Public methods"

        ''' <summary>
        ''' Listing the avaialble templates for the specified LCID value.
        ''' </summary>
        ''' <returns>Array of templates</returns>
        ''' <remarks></remarks>
        Public Function GetAvailableTemplateProperties() As List(Of Templates)
            ' The Sites proxy is created for every call, but it is only configured and called in
            ' the pre-2010 SOAP branch below.
            Dim sites As New Pelvera.SharePoint.Remoting.SiteManagement.Sites
            Dim templatesProperties() As Pelvera.SharePoint.Remoting.SiteManagement.Template = Nothing
            ' This result list is returned on every path, including after a logged failure, so a
            ' caller sees an empty or partial list rather than an exception.
            Dim templatePropertiesArray As New List(Of Templates)

            ' The version family picks the transport: 2010 and later use the client object model,
            ' and older servers use the SOAP Sites service.
            If (Me.Version.Family >= SPVersionFamily.SharePoint2010) Then
                Try
                    ' This inner Try only guards the logging and the LCID reset, so a failing log
                    ' writer cannot stop the template query that follows.
                    Try
                        ' A zero or negative LCID resets the field m_lcid to 1033 before the
                        ' query. A positive value leaves the field unchanged and logs only the
                        ' starting values.
                        If LCID <= 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates less", m_lcid, Url)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates less", LCID)
                            m_lcid = 1033
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Begin", m_lcid, Url)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates Begin", LCID)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates exception", ex.Message)
                    End Try
                    ' The template collection must be loaded and ExecuteQuery run before it is
                    ' enumerated, because client object model collections are empty proxies until
                    ' the query returns. The Using block disposes the context once enumeration
                    ' ends.
                    Using ctx As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                        Dim web As Web = ctx.Web
                        ' The second argument, False, asks only for templates in the given
                        ' language and not for cross-language ones. CUInt throws an
                        ' OverflowException for a negative LCID, and the outer Catch then returns
                        ' an empty list.
                        Dim templates As WebTemplateCollection = web.GetAvailableWebTemplates(CUInt(LCID), False)
                        ctx.Load(templates)
                        ctx.ExecuteQuery()
                        Using aTemplates As IEnumerator(Of Microsoft.SharePoint.Client.WebTemplate) = templates.GetEnumerator()
                            Dim t As Microsoft.SharePoint.Client.WebTemplate
                            While aTemplates.MoveNext()
                                t = DirectCast(aTemplates.Current, Microsoft.SharePoint.Client.WebTemplate)
                                ' Hidden templates are dropped, and each visible one becomes a
                                ' Templates built from Name, Title and Description. For example,
                                ' six templates with two hidden give a list of four.
                                If Not t.IsHidden Then
                                    templatePropertiesArray.Add(New Templates(t.Name, t.Title, t.Description))
                                End If
                            End While
                        End Using
                    End Using
                Catch ex As Exception
                    ' Connection, query and conversion errors all end here. Templates added before
                    ' the failure stay in the returned list.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTempltes1", LCID, ex.Message)
                End Try
            Else
                Try

                    ' The SOAP endpoint URL is derived from this web's URL. Credentials and their
                    ' configuration must be attached before the first call is made on the proxy.
                    sites.Url = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.GetManagementUrl(Me.Url, RequestManagement.HttpRequestManager.SPWebServiceManagementName.Site)
                    sites.Credentials = Me.RequestManager.Credentials
                    Me.RequestManager.AssociateCredentialConfiguration(sites, Me.Url)
                    Try
                        If LCID <= 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties less", m_lcid, Url)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties less", LCID)
                            m_lcid = 1033
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties Begin", m_lcid, Url)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties Begin", LCID)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates exception", ex.Message)
                    End Try
                    ' GetSiteTemplates fills templatesProperties through its ByRef array argument,
                    ' and that array is what the code below reads.
                    Dim returnTemplate As UInt32 = sites.GetSiteTemplates(CUInt(LCID), templatesProperties)

                    ' A missing or empty array for the requested locale triggers a second request
                    ' for locale 1033 instead of returning nothing.
                    If Not templatesProperties Is Nothing AndAlso templatesProperties.Length > 0 Then
                        For Each templateProperty As SiteManagement.Template In templatesProperties
                            If Not templateProperty.IsHidden Then
                                templatePropertiesArray.Add(New Templates(templateProperty.Name, templateProperty.Title, templateProperty.Description))
                            End If
                        Next
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties Lcid fails", LCID, Url)
                        ' If this retry also yields Nothing, the For Each raises an exception, and
                        ' the outer Catch logs it and returns the empty list.
                        returnTemplate = sites.GetSiteTemplates(1033, templatesProperties)
                        For Each templateProperty As SiteManagement.Template In templatesProperties
                            If Not templateProperty.IsHidden Then
                                templatePropertiesArray.Add(New Templates(templateProperty.Name, templateProperty.Title, templateProperty.Description))
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' SOAP faults carry the server's explanation in their Detail node, so it is
                    ' logged as well. The nested Try keeps an error from reading Detail inside
                    ' this method.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplates-properties", ex.Message)
                    Try
                        If TypeOf ex Is SoapException Then
                            Dim se As SoapException = CType(ex, SoapException)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties -inner", ex.Message, CType(se, SoapException).Detail.InnerText)
                        End If
                    Catch ex1 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetAvailableTemplateProperties-outer", ex1.Message)
                    End Try
                End Try
            End If

            Return templatePropertiesArray
        End Function
        ''' <summary>
        ''' Returns one ListTemplate per list template of this web, built from its type number,
        ''' display name, internal name, base type code and feature id. In the CSOM branch a bad
        ''' template is logged and skipped, but a failed context or query reaches the caller. In the
        ''' SOAP branch any error ends the loop and is logged.
        ''' </summary>
        Public Function GetListTemplates() As List(Of ListTemplate)

            Dim templatelist As New List(Of ListTemplate)
            Dim templatetype As String = String.Empty
            Dim objWebs As WebManagement.Webs = Nothing

            Dim listTemplates As XmlNode = Nothing
            Dim displayName As String = String.Empty
            Dim internalName As String = String.Empty
            Dim strLibType As String = String.Empty
            Dim strFeatureId As String = String.Empty
            If (Me.Version.Family >= SPVersionFamily.SharePoint2010) Then
                Using ctx As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                    Dim web As Web = ctx.Web
                    Dim templates As ListTemplateCollection = web.ListTemplates
                    ctx.Load(templates)
                    ctx.ExecuteQuery()
                    Using aTemplates As IEnumerator(Of Microsoft.SharePoint.Client.ListTemplate) = templates.GetEnumerator()
                        Dim t As Microsoft.SharePoint.Client.ListTemplate
                        While aTemplates.MoveNext()
                            t = DirectCast(aTemplates.Current, Microsoft.SharePoint.Client.ListTemplate)
                            ' The base type is turned into a numeric string equal to the enum's
                            ' own value, for example DocumentLibrary gives "1" and GenericList
                            ' gives "0". A base type outside these cases keeps the previous
                            ' template's string, because strLibType is declared outside the loop.
                            Try
                                'Listtemplate.BaseType is an enum
                                'Listtemplate.BaseType.ToString() will return enum name like "DocumentLibrary"
                                Select Case t.BaseType
                                    Case BaseType.DocumentLibrary
                                        strLibType = "1"
                                    Case BaseType.DiscussionBoard
                                        strLibType = "3"
                                    Case BaseType.GenericList
                                        strLibType = "0"
                                    Case BaseType.Issue
                                        strLibType = "5"
                                    Case BaseType.Survey
                                        strLibType = "4"
                                    Case BaseType.Unused
                                        strLibType = "2"
                                    Case BaseType.Invalid
                                        strLibType = "-1"
                                End Select
                                'Fetching as per SP2007
                                displayName = t.Name
                                internalName = t.InternalName
                                ' The template kind is turned into a string here and back into an
                                ' Integer by CInt below. For example, kind 101 becomes "101" and
                                ' then 101, which matches the Type attribute used by the SOAP
                                ' branch.
                                Dim listTemplateTypeEnumValue As Integer = t.ListTemplateTypeKind
                                templatetype = listTemplateTypeEnumValue.ToString()
                                ' The Guid is formatted in its default hyphenated form, so both
                                ' branches pass the feature id as a string.
                                Dim featureId As Guid = t.FeatureId
                                strFeatureId = featureId.ToString()
                                templatelist.Add(New ListTemplate(CInt(templatetype), displayName, internalName, strLibType, strFeatureId))
                            Catch ex As Exception
                                ' A failure on one template is logged, and enumeration goes on
                                ' with the next one.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListTemplates-CSOm", ex.Message)
                            End Try
                        End While
                    End Using
                End Using
            Else
                Try

                    ' The Webs proxy is built, pointed at the web management endpoint, and given
                    ' credentials. The Finally block below disposes it on both the success and the
                    ' failure path.
                    objWebs = New WebManagement.Webs
                    objWebs.Url = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.GetManagementUrl(Me.Url, RequestManagement.HttpRequestManager.SPWebServiceManagementName.Web)

                    objWebs.Credentials = Me.RequestManager.Credentials
                    Me.RequestManager.AssociateCredentialConfiguration(objWebs, Me.Url)

                    ' Each child node of the returned XML describes one template through its
                    ' attributes. A Nothing result makes the For Each throw, and the Catch then
                    ' returns an empty list.
                    listTemplates = objWebs.GetListTemplates()
                    For Each listTemplate As XmlNode In listTemplates.ChildNodes
                        ' A missing Type keeps the value read from the previous node, because
                        ' templatetype lives outside the loop; other attributes start empty for
                        ' each node. A missing or non-numeric Type on
                        ' the first node makes CInt throw, and the outer Catch then ends the whole
                        ' loop, returning only the templates gathered so far.
                        displayName = String.Empty
                        internalName = String.Empty
                        strLibType = String.Empty
                        strFeatureId = String.Empty
                        If Not (listTemplate.Attributes("Type") Is Nothing) Then
                            templatetype = listTemplate.Attributes("Type").Value
                        End If
                        If Not (listTemplate.Attributes("DisplayName") Is Nothing) Then
                            displayName = listTemplate.Attributes("DisplayName").Value
                        End If
                        If Not (listTemplate.Attributes("Name") Is Nothing) Then
                            internalName = listTemplate.Attributes("Name").Value
                        End If
                        If Not (listTemplate.Attributes("BaseType") Is Nothing) Then
                            strLibType = CType(listTemplate.Attributes("BaseType").Value, String)
                        End If
                        If Not (listTemplate.Attributes("FeatureId") Is Nothing) Then
                            strFeatureId = CType(listTemplate.Attributes("FeatureId").Value, String)
                        End If
                        ' CInt parses the Type text, for example "104" gives 104. A non-numeric
                        ' value throws and ends the loop through the Catch below.
                        templatelist.Add(New ListTemplate(CInt(templatetype), displayName, internalName, strLibType, strFeatureId))
                    Next
                Catch ex As Exception
                    ' The proxy is still disposed after this log entry, because the Finally block
                    ' runs on every exit.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListTemplates", ex.Message)
                Finally
                    If objWebs IsNot Nothing Then
                        objWebs.Dispose()
                    End If
                End Try
            End If

            Return templatelist
        End Function
        ''' <summary>
        ''' Collecting the list caml inventory using iterator.
        ''' </summary>
        ''' <param name="request"></param>
        ''' <remarks></remarks>
        Public Sub GetListInventory(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.ICollectInventoryRequest, ByVal isLibOnlyNeeded As Boolean)
            Try
                ' Collection is delegated to the CSOM collector with this web and the library-only
                ' flag. Errors are logged and not rethrown, so the caller cannot tell a failed
                ' collection from a finished one.
                Me.RequestManager.CSOM.CollectListInventory(request, Me, isLibOnlyNeeded)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListInventory", ex.Message)
            End Try
        End Sub

        Public Sub GetSoapListInventory(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.ICollectInventoryRequest, ByVal isLibOnlyNeeded As Boolean)
            Try
                ' This is the SOAP counterpart of GetListInventory. It passes False and an empty
                ' string as fixed arguments together with this web and the library-only flag.
                Me.RequestManager.Soap.CollectListInventory(request, False, Me, isLibOnlyNeeded, "")
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListInventory", ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Collecting the web inventory object using Iterator
        ''' </summary>
        ''' <param name="request"></param>
        ''' <remarks></remarks>
        Public Sub GetWebInventory(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.ICollectInventoryRequest)
            Try
                ' The CSOM collector receives this web along with the request. Its errors are
                ' logged and swallowed.
                Me.RequestManager.CSOM.CollectWebInventory(request, Me)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetWebInventory", ex.Message)
            End Try
        End Sub

        Public Sub GetSoapWebInventory(ByVal request As Pelvera.SharePoint.Remoting.RequestManagement.ICollectInventoryRequest)
            Try
                ' Only the request is passed to the SOAP collector, not this web. Failures are
                ' logged with the same GetListInventory label that the list inventory methods use.
                Me.RequestManager.Soap.CollectWebInventory(request)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetListInventory", ex.Message)
            End Try
        End Sub
#End Region

#Region "Private methods"
        ''' <summary>
        ''' Loading site user group collection.
        ''' </summary>
        ''' <remarks></remarks>

        Private Sub LoadSiteUserGroupTable()
            ' The 2010-and-later branch replaces m_siteUserGroups with a new empty collection
            ' first, so a missing RoleAssignmentsCSOM leaves it empty rather than stale.
            If (Me.Version.Family >= SPVersionFamily.SharePoint2010) Then
                Me.m_siteUserGroups = New SPUserGroupCollection(Me)
                Dim sGroup As SPUserGroup = Nothing
                If Not (Me.RoleAssignmentsCSOM Is Nothing) Then
                    Dim RoleAssignemnstDetails As List(Of RoleAssignment) = Me.RoleAssignmentsCSOM
                    Dim userGroupName As String
                    Dim ug As SPUserGroup = Nothing
                    ' A single context serves every role assignment. The site groups are loaded
                    ' once before the loop.
                    Using ctx As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                    ctx.Load(ctx.Web.SiteGroups)
                    ctx.ExecuteQuery()
                    For Each roleassignment As RoleAssignment In RoleAssignemnstDetails
                        userGroupName = String.Empty
                        Try
                            ' Only principals that are not users are handled here, and user
                            ' principals are left to LoadSiteUserTable. Each handled member costs
                            ' its own ExecuteQuery round trip.
                            If (roleassignment.Member.PrincipalType <> PrincipalType.User) Then
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteGroupsAvailable", "Before Load")
                                ctx.Load(roleassignment.Member)
                                ctx.ExecuteQuery()
                                userGroupName = roleassignment.Member.LoginName
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteGroupsAvailable", "After Load")
                                ' The group is matched by login name in AllUserGroups. If the
                                ' member is not a Group at runtime, the DirectCast throws, and the
                                ' Catch logs it and moves on to the next assignment.
                                ug = Me.AllUserGroups.Item(userGroupName)
                                sGroup = New SPUserGroup(Me, ug, DirectCast(roleassignment.Member, Microsoft.SharePoint.Client.Group), True)
                                Me.m_siteUserGroups.AddToCollection(sGroup)
                            Else
                                Continue For
                            End If
                        Catch ex As Exception
                            ' userGroupName is still empty when the failure happens before the
                            ' member is loaded, so the log entry then has no name.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteGroupsAvailable", ex.Message, userGroupName)
                        End Try
                    Next
                    End Using
                End If
            Else
                ' The SOAP branch does not reset m_siteUserGroups here. It hands the XML of all
                ' users and groups to LoadAllUserGroups.
                Dim objUserGroupWS As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim listUserGroups As System.Xml.XmlNode = Nothing
                Dim errorMessage As String = String.Empty
                Try
                    objUserGroupWS = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    objUserGroupWS.Url = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.GetManagementUrl(Me.Url, RequestManagement.HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    objUserGroupWS.Credentials = Me.RequestManager.Credentials
                    Me.RequestManager.AssociateCredentialConfiguration(objUserGroupWS, Me.Url)
                    listUserGroups = objUserGroupWS.GetAllUserCollectionFromWeb()
                    Me.LoadAllUserGroups(listUserGroups)

                Catch ex As Exception
                    ' The web URL is put into the message so that failures from several webs can
                    ' be told apart in the log.
                    errorMessage = "Could not load user and group collection [" & Me.Url & "]"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUserGroupTable", errorMessage, ex.Message)
                Finally
                    ' The proxy is disposed on both paths, and the reference is cleared after
                    ' disposal.
                    If Not objUserGroupWS Is Nothing Then
                        objUserGroupWS.Dispose()
                        objUserGroupWS = Nothing
                    End If
                End Try
            End If


        End Sub
        ''' <summary>
        ''' Loading the site users collection.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadSiteUserTable()
            If (Me.Version.Family >= SPVersionFamily.SharePoint2010) Then
                ' m_siteUsers is replaced on every call, so the users loaded below are the only
                ' content of the collection.
                Me.m_siteUsers = New SharePointUserCollection(Me)
                Dim spUser As SharePointUser = Nothing
                If Not (Me.RoleAssignmentsCSOM Is Nothing) Then
                    Dim RoleAssignemnstDetails As List(Of RoleAssignment) = Me.RoleAssignmentsCSOM
                    Using ctx As ClientContext = Me.RequestManager.CreateClientContext(Me.Url)
                        ' These are declared once outside the loop and cleared for each user, so a
                        ' user whose item has no Name, Notes, EMail or IsSiteAdmin value gets an
                        ' empty value for that field.
                        Dim name As String
                        Dim loginName As String
                        Dim siteAdmin As Boolean
                        Dim notes As String
                        Dim email As String
                        For Each roleassignment As RoleAssignment In RoleAssignemnstDetails
                            loginName = String.Empty
                            Try

                                ' Each user principal needs two round trips: its item in the site
                                ' user information list, then the member itself for its login
                                ' name.
                                If roleassignment.Member.PrincipalType = PrincipalType.User Then
                                    name = Nothing
                                    siteAdmin = False
                                    notes = Nothing
                                    email = Nothing
                                    ' The item is looked up with the principal's Id, so the list
                                    ' item id and the member id are expected to match.
                                    Dim spListUserItem As ListItem = ctx.Web.SiteUserInfoList.GetItemById(roleassignment.Member.Id)
                                    ctx.Load(spListUserItem)
                                    ctx.ExecuteQuery()
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUsersPermissionsAvailable", "Loaded")
                                    If Not spListUserItem("Name") Is Nothing Then
                                        name = spListUserItem("Name").ToString()
                                    End If
                                    Try
                                        If Not spListUserItem("IsSiteAdmin") Is Nothing Then
                                            ' The flag is read as text and compared without regard
                                            ' to case. For example, "True" or "YES" gives True,
                                            ' while "1" or "no" gives False.
                                            If (String.Equals(spListUserItem("IsSiteAdmin").ToString(), "yes", StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(spListUserItem("IsSiteAdmin").ToString(), "true", StringComparison.InvariantCultureIgnoreCase)) Then
                                                siteAdmin = True
                                            Else
                                                siteAdmin = False
                                            End If
                                        End If
                                    Catch ae As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUsersPermissionsAvailable-SiteAdmin", ae.Message)
                                        siteAdmin = False
                                    End Try
                                    If Not spListUserItem("Notes") Is Nothing Then
                                        notes = spListUserItem("Notes").ToString()
                                    End If
                                    If Not spListUserItem("EMail") Is Nothing Then
                                        email = spListUserItem("EMail").ToString()
                                    End If
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUsersPermissionsAvailable", "Loaded - 1")
                                    ctx.Load(roleassignment.Member)
                                    ctx.ExecuteQuery()
                                    loginName = roleassignment.Member.LoginName
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUsersPermissionsAvailable", "Loaded - 2")
                                    ' The numeric Id is stored as text, for example 17 becomes
                                    ' "17".
                                    spUser = New SharePointUser(Me, CStr(roleassignment.Member.Id), name, loginName, siteAdmin, notes, email, True)
                                    Me.m_siteUsers.AddToCollection(spUser)
                                End If
                            Catch ex As Exception
                                ' A failure on one user is logged with its login name, which is
                                ' empty if the failure came before the member load, and the loop
                                ' goes on.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUserPermission", ex.Message, loginName)
                            End Try
                        Next
                    End Using
                End If

            Else

                Dim objUserGroupWS As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim listSiteGroups As System.Xml.XmlNode = Nothing
                Dim errorMessage As String = String.Empty
                Try
                    objUserGroupWS = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    objUserGroupWS.Url = Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager.GetManagementUrl(Me.Url, RequestManagement.HttpRequestManager.SPWebServiceManagementName.UserGroup)
                    objUserGroupWS.Credentials = Me.RequestManager.Credentials
                    Me.RequestManager.AssociateCredentialConfiguration(objUserGroupWS, Me.Url)
                    ' The users of the web come back as XML and are parsed by
                    ' LoadSiteUserPermissions. The proxy is disposed in Finally on both paths.
                    listSiteGroups = objUserGroupWS.GetUserCollectionFromWeb()
                    Me.LoadSiteUserPermissions(listSiteGroups)
                Catch ex As Exception
                    errorMessage = "Could not load user and group collection [" & Me.Url & "]"
                    ' This log entry reuses the LoadSiteUserGroupTable label, so entries from both
                    ' loaders appear under that name.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "LoadSiteUserGroupTable", errorMessage, ex.Message)
                Finally
                    If Not objUserGroupWS Is Nothing Then
                        objUserGroupWS.Dispose()
                        objUserGroupWS = Nothing
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Getting the permission root.
        ''' </summary>
        ''' <param name="web"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetPermissionRoot(ByVal web As SPWeb) As SPWeb
            ' Walks up ParentWeb from the given web until a web with unique security is found. For
            ' example, for a subsite that inherits, whose parent inherits and whose grandparent is
            ' unique, the call recurses twice and returns the grandparent. It returns Nothing when
            ' the top is reached without a unique web, or when an error occurs.
            Dim root As SPWeb = Nothing
            Try
                Dim unique As Boolean = web.HasUniqueSecurity
                If unique Then
                    root = web
                Else
                    Dim parent As SPWeb = web.ParentWeb
                    If Not parent Is Nothing Then
                        root = Me.GetPermissionRoot(parent)
                    End If
                End If
            Catch ex As Exception
                'If object is not sent then no problems
                root = Nothing
                ' The error is logged, and Nothing is returned instead of being thrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetPermissionRoot", ex.Message)
            End Try
            Return root
        End Function

#End Region

#Region "private fields"

        ''' <summary>
        ''' This is the locale field that GetAvailableTemplateProperties sets to 1033 when LCID is
        ''' not positive.
        ''' </summary>
        Private m_lcid As Integer
        ''' <summary>
        ''' Filled by LoadSiteUserGroupTable, which replaces it with a new collection on each
        ''' 2010-and-later load.
        ''' </summary>
        Private m_siteUserGroups As SPUserGroupCollection
#End Region

#Region "properties"

        ''' <summary>
        ''' Returns the stored document reference itself, so callers share one XmlDocument instance.
        ''' </summary>
        Public ReadOnly Property UserCollectionDocument() As System.Xml.XmlDocument
            Get
                Return Me.m_userCollectionDocument
            End Get
        End Property


#End Region

#Region "private fields"
        ''' <summary>
        ''' This is the XML document exposed by UserCollectionDocument.
        ''' </summary>
        Private m_userCollectionDocument As System.Xml.XmlDocument

#End Region

    End Class
End Namespace
