' Wraps SharePoint SOAP web services that return XML and turns their answers into results or XML
' nodes for the rest of the SoapRequestManager class. The service-calling methods share one
' pattern: build a fresh proxy, point it at HttpRequestManager.GetManagementUrl for the service,
' set credentials, let _manager apply its credential configuration, make the calls, and dispose
' the proxy in Finally. Failures are logged through ErrorLog; some methods rethrow SOAP faults as
' RemotingException, while others log them and return Nothing or False. GetListXmlResult keeps one
' list's XML in instance fields for up to 30 minutes, and ResetListXmlResultCache invalidates that
' cache.
Imports System.Diagnostics.CodeAnalysis
Imports System.Threading
Imports System.Xml
Imports System.Web.Services.Protocols
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class SoapRequestManager

#Region "GatherPermission for sharePoint 2003 "

        ''' <summary>
        ''' Works in two phases. Phase one finds the role whose Name equals roleName and stores it
        ''' with empty masks. Phase two finds a permission entry with that role name, looks its
        ''' MemberID up among the stored role IDs, and fills in Rights and Permissions. If phase one
        ''' fails it is only logged, so phase two finds an empty dictionary, every lookup fails and
        ''' the result is Nothing.
        ''' </summary>
        Public Function GatherPermissionFor2003(ByVal url As String, ByVal roleName As String, ByVal web As SPWeb) As RoleDefinitionRequestResult
            ' Keyed by the role ID string; it holds at most one entry because the loop below stops
            ' after the first name match.
            Dim roleDefinitions As New Dictionary(Of String, RoleDefinitionRequestResult)
            Dim userGroupService As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
            Try
                userGroupService = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup()
                userGroupService.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
                userGroupService.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(userGroupService, url)
                Dim xmlResult As XmlNode = userGroupService.GetRoleCollectionFromWeb()
                ' Role elements are the children of the first child of the returned node.
                Dim outerNode As XmlNode = xmlResult.FirstChild

                ' Each child is cast to XmlElement, so a child of another node type throws and
                ' ends phase one through the handler below.
                For Each cNode As XmlElement In outerNode.ChildNodes
                    ' String.Equals compares ordinally and is case-sensitive, so "Reader" does not
                    ' match "reader".
                    If String.Equals(roleName, cNode.GetAttribute("Name")) Then
                        ' Both masks start empty and are only set in phase two. Exit For means Add
                        ' runs at most once, so a duplicate key cannot occur.
                        roleDefinitions.Add(cNode.GetAttribute("ID"), New RoleDefinitionRequestResult(cNode.GetAttribute("ID"), cNode.GetAttribute("Name"), cNode.GetAttribute("Description"), cNode.GetAttribute("Type"), SPBasePermission.EmptyMask, SPRights.EmptyMask))
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition", ex.Message)
            Finally
                If Not userGroupService Is Nothing Then
                    userGroupService.Dispose()
                    userGroupService = Nothing
                End If
            End Try

            ' Created outside the Try, so an exception from the constructor reaches the caller
            ' rather than the log.
            Dim permissionService As New Pelvera.SharePoint.Remoting.PermissionManagement.Permissions()

            Try
                permissionService.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.Permission)
                permissionService.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(permissionService, url)

                ' Portal subsites read permission entries from XML the web object already holds
                ' instead of calling the service. The proxy is still configured and disposed
                ' either way.
                If web.IsPortalSubsite = True Then

                    Dim xmlDoc As XmlDocument = web.PermissionXMlDocument
                    For Each permissionNode As XmlNode In xmlDoc.GetElementsByTagName("Permission")
                        Try
                            ' A missing RoleName attribute makes .Value throw. The inner handler
                            ' logs it and moves on to the next entry.
                            If String.Equals(permissionNode.Attributes("RoleName").Value, roleName) Then
                                ' MemberID and Mask go through implicit conversions from attribute
                                ' text, so both must be numeric text. Otherwise the conversion
                                ' throws and the inner handler skips the entry.
                                Dim Id As Long = permissionNode.Attributes("MemberID").Value
                                Dim text As SPRights = permissionNode.Attributes("Mask").Value
                                Dim base As SPBasePermission = SPUtility.ConvertRightsToBasePermission(text)

                                ' The ID round-trips through Long, so a MemberID of "007" becomes
                                ' the key "7". A key that is not in the dictionary throws
                                ' KeyNotFoundException, and the loop goes on to the next entry
                                ' with the same role name.
                                Dim roleResult As RoleDefinitionRequestResult = roleDefinitions(CType(Id, String))
                                roleResult.Rights = text
                                roleResult.Permissions = base
                                ' Returning from inside the Try still runs the Finally below,
                                ' which disposes the proxy and clears the dictionary after the
                                ' result has been taken out of it.
                                Return roleResult

                            End If
                        Catch permissionEx As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition-portal sub site", "", permissionEx.Message)
                        End Try
                    Next
                Else
                    ' Asks for the permissions of the current web itself; the entries are the
                    ' children of the returned node's first child.
                    Dim outerxmlResult As XmlNode = permissionService.GetPermissionCollection(".", "web")
                    Dim houterNode As XmlNode = outerxmlResult.FirstChild
                    For Each cNode As XmlElement In houterNode.ChildNodes
                        Try
                            If String.Equals(roleName, cNode.GetAttribute("RoleName")) Then
                                Dim Id As Long = cNode.GetAttribute("MemberID")
                                Dim text As SPRights = cNode.GetAttribute("Mask")
                                Dim base As SPBasePermission = SPUtility.ConvertRightsToBasePermission(text)

                                Dim roleResult As RoleDefinitionRequestResult = roleDefinitions(CType(Id, String))
                                roleResult.Rights = text
                                roleResult.Permissions = base
                                Return roleResult
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition", "", ex.Message)
                        End Try
                    Next
                End If

            Catch ex As Exception

                ' Catches failures in proxy setup and in the service call; after it the method
                ' falls through to return Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CollectRoleDefinition - GetRoleCollectionFromWeb", ex.Message)

            Finally
                If Not permissionService Is Nothing Then
                    permissionService.Dispose()
                    permissionService = Nothing
                End If
                If Not roleDefinitions Is Nothing Then
                    roleDefinitions.Clear()
                    roleDefinitions = Nothing
                End If

            End Try

            ' Reached when no entry matched, when every match failed its lookup, or after a logged
            ' failure.
            Return Nothing

        End Function

#End Region

#Region "Get View SOAP"

        ''' <summary>
        ''' Returns the XmlElement from Views.GetView, typed as Object. A SOAP fault is logged with
        ''' its detail text and rethrown as RemotingException. Any other failure is only logged, and
        ''' Nothing is returned because lresult is never assigned.
        ''' </summary>
        <SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")>
        Friend Function GetViewXmlResult(ByVal url As String,
                              ByVal listId As Guid,
                              ByVal viewId As Guid) As Object

            Dim lresult As XmlElement
            Dim obj As Pelvera.SharePoint.Remoting.ViewManagement.Views = Nothing

            Try
                obj = New Pelvera.SharePoint.Remoting.ViewManagement.Views()
                obj.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.View)
                obj.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(obj, url)
                lresult = obj.GetView(listId.ToString, viewId.ToString)
            Catch exs As SoapException
                ' Detail can be Nothing, in which case the message is logged twice.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetViewXmlResult", exs.Message, If(exs.Detail IsNot Nothing, exs.Detail.InnerText, exs.Message), url, listId, viewId)
                Throw New RemotingException("View details retrieval failed", exs)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetViewXmlResult", ex.Message, url, listId, viewId)
            Finally
                If Not obj Is Nothing Then
                    obj.Dispose()
                    obj = Nothing
                End If
            End Try
            Return lresult

        End Function

#End Region

#Region "Load Metadata"

        ''' <summary>
        ''' Reads an item's field values through Copy.GetItem. It returns True only when the result
        ''' code is 0; then fieldValues is replaced by a new Hashtable mapping each field's
        ''' InternalName to its Value. On a nonzero code or a SOAP fault, the caller's fieldValues
        ''' is left untouched.
        ''' </summary>
        Friend Function LoadMetadata(ByVal url As String,
                               ByVal itemUrl As String,
                           ByRef fieldValues As Collections.Hashtable) As Boolean
            Dim result As Boolean = False
            Dim obj As Pelvera.SharePoint.Remoting.CopyManagement.Copy = Nothing
            Dim resultInt As UInteger
            Dim fldInfoAry As Pelvera.SharePoint.Remoting.CopyManagement.FieldInformation()
            Try
                obj = New Pelvera.SharePoint.Remoting.CopyManagement.Copy()
                obj.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.Copy)
                obj.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(obj, url)

                resultInt = obj.GetItem(itemUrl, fldInfoAry, Nothing)
                If resultInt = 0 Then
                    ' The new table is assigned before it is filled. If Add throws on a duplicate
                    ' InternalName, or the array is Nothing, the general handler logs it, the
                    ' result stays False, and fieldValues already points to the partly filled
                    ' table.
                    fieldValues = New Collections.Hashtable
                    For Each fldInfo As Pelvera.SharePoint.Remoting.CopyManagement.FieldInformation In fldInfoAry
                        fieldValues.Add(fldInfo.InternalName, fldInfo.Value)
                    Next
                    result = True
                End If

            Catch exs As SoapException
                ' SOAP faults here are logged only, not rethrown, so callers just see False.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager",
                                      "LoadMetadata-Soap",
                                    exs.Message,
                                    If(exs.Detail IsNot Nothing, exs.Detail.InnerText, exs.Message),
                                    url,
                                    itemUrl)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager",
                                      "LoadMetadata",
                                     ex.Message,
                                     url,
                                     itemUrl)
            Finally
                If Not obj Is Nothing Then
                    obj.Dispose()
                    obj = Nothing
                End If
            End Try
            Return result

        End Function

        ''' <summary>
        ''' Looks up one list item through Lists.GetListItems, matching on the ID field when
        ''' byItemId is set and on FileRef otherwise. On success it sets itemNode to the first
        ''' returned row and returns True; no match or any failure returns False with itemNode
        ''' unchanged.
        ''' </summary>
        Friend Function LoadMetadata(ByVal url As String,
                               ByVal listName As String,
                               ByVal itemKey As String,
                               ByVal byItemId As Boolean,
                               ByRef itemNode As XmlNode) As Boolean

            Dim result As Boolean = False
            Dim _lObj As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim xmlResult As XmlNode
            Dim fieldsnode As XmlNode
            Dim viewFieldNode As XmlNode
            Dim queryOptionNode As XmlNode

            Try
                _lObj = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                _lObj.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.List)
                ' Takes credentials from _manager rather than Me.Credentials as the other methods
                ' do.
                _lObj.Credentials = Me._manager.Credentials
                _manager.AssociateCredentialConfiguration(_lObj, url)
                Dim xDoc As New XmlDocument()
                ' CAML query, view fields and query options are built as separate elements;
                ' ViewFields stays empty.
                fieldsnode = xDoc.CreateNode(XmlNodeType.Element, "Query", "")
                viewFieldNode = xDoc.CreateNode(XmlNodeType.Element, "ViewFields", "")
                queryOptionNode = xDoc.CreateNode(XmlNodeType.Element, "QueryOptions", "")
                If byItemId Then
                    ' Escaping keeps characters such as & and < in the key from breaking the CAML.
                    ' The value is compared as Text even for IDs.
                    fieldsnode.InnerXml = "<Where><Eq><FieldRef Name='ID'/><Value Type='Text'>" + System.Security.SecurityElement.Escape(itemKey) + "</Value></Eq></Where>"
                Else
                    ' FileRef values are matched without a leading slash: "/sites/a/Docs/f.txt"
                    ' becomes "sites/a/Docs/f.txt". Because itemKey is ByVal, the caller's string
                    ' is unchanged, but the logs below show the trimmed key.
                    itemKey = itemKey.TrimStart("/"c)
                    fieldsnode.InnerXml = "<Where><Eq><FieldRef Name='FileRef'/><Value Type='Text'>" + System.Security.SecurityElement.Escape(itemKey) + "</Value></Eq></Where>"
                End If
                ' Asks for mandatory columns to be included and for dates to come back in UTC.
                queryOptionNode.InnerXml = "<IncludeMandatoryColumns>TRUE</IncludeMandatoryColumns><DateInUtc>TRUE</DateInUtc>"
                ' The row limit of "1" returns at most one row.
                xmlResult = _lObj.GetListItems(listName, Nothing, fieldsnode, viewFieldNode, "1", queryOptionNode, Nothing)
                ' The first child of the result holds the rows, and its first child is taken as
                ' the item. If that first child is missing, the null access is caught and logged
                ' and False is returned.
                If xmlResult IsNot Nothing AndAlso xmlResult.FirstChild.HasChildNodes Then
                    itemNode = xmlResult.FirstChild.FirstChild
                    result = True

                End If
            Catch exs As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "LoadMetadata", exs.Message, If(exs.Detail IsNot Nothing, exs.Detail.InnerText, exs.Message), url, itemKey)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "LoadMetadata", ex.Message, url, itemKey)
            Finally
                If Not _lObj Is Nothing Then
                    _lObj.Dispose()
                    _lObj = Nothing
                End If
            End Try
            Return result

        End Function

        ''' <summary>
        ''' Clearing only _cachedListXml is enough: the cache check needs it to be non-null, so the next
        ''' GetListXmlResult call fetches again whatever _cachedListId and _cachedListTime hold.
        ''' </summary>
        Friend Sub ResetListXmlResultCache()
            Try
                If Not Me._cachedListXml Is Nothing Then
                    Me._cachedListXml = Nothing
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "RestListXMlResultCache", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the list's schema element, fetched by ID and otherwise by title. For lists whose
        ''' RootFolder is relative, it adds WebFullUrl and ServerSettings/ServerRelativeUrl derived
        ''' from a re-fetch. With retry set, the first failures are retried once after 10 seconds. A
        ''' SOAP fault reaching the outer handler becomes RemotingException; other failures are
        ''' logged and may yield Nothing.
        ''' </summary>
        Friend Function GetListXmlResult(ByVal url As String,
                               ByVal listId As Guid,
                               ByVal listTitle As String,
                               Optional ByVal retry As Boolean = False) As XmlElement

            Dim _lObj As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim listRoot As String = ""
            Dim listResult As XmlElement = Nothing
            Dim rLi As String
            Try

                ' Cache hit only when XML is held, the ID matches and it is under 30 minutes old;
                ' a list fetched 29 minutes ago is reused, at 30 it is fetched again. The cached
                ' clone itself is returned, so a caller who changes it alters what later hits
                ' return.
                If Not (Me._cachedListXml Is Nothing OrElse Not _cachedListId.Equals(listId) OrElse DateTime.Now.Subtract(_cachedListTime).TotalMinutes >= 30) Then
                    Return Me._cachedListXml
                End If

                _lObj = New Pelvera.SharePoint.Remoting.ListManagement.Lists()
                _lObj.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.List)
                _lObj.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(_lObj, url)

                Try
                    ' The first attempt uses the list GUID as the list name.
                    listResult = _lObj.GetList(listId.ToString)
                Catch exs As SoapException
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", exs.Message, If(exs.Detail IsNot Nothing, exs.Detail.InnerText, exs.Message), listTitle, listId.ToString, "Attempt1 failed - SOAP")
                    If retry Then
                        ' With retry, waits 10 seconds and tries once more.
                        Thread.Sleep(10000)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Trying attempt2 of get list")
                        listResult = _lObj.GetList(listId.ToString)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Attempt2 success")
                    End If
                    ' After a first-attempt failure both handlers continue to the by-title
                    ' fallback, the RootFolder fix-up and the cache update below. If the second
                    ' attempt throws, the outer handlers take it.
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", ex.Message, listTitle, listId.ToString, "Attempt1 failed")
                    If Not ex.InnerException Is Nothing Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult - Inner", ex.InnerException.Message, listTitle, listId.ToString, "Attempt1 failed")
                    End If
                    If retry Then
                        Thread.Sleep(10000)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Trying attempt2 of get list")
                        listResult = _lObj.GetList(listId.ToString)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Attempt2 success")
                    End If

                End Try


                ' Runs when GetList by ID gave Nothing, including after a failed first attempt
                ' without retry.
                If (listResult Is Nothing) Then
                    Try
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Start - Get list by title", listTitle)
                        ' A failure here is only logged. If listResult stays Nothing, reading
                        ' RootFolder below throws, the general handler logs it, and the cache is
                        ' cleared.
                        listResult = _lObj.GetList(listTitle)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "End - Get list by title", listTitle)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", ex.Message, listTitle, "Inner GetList by title Attempt1 failed")
                    End Try
                End If

                ' A missing RootFolder attribute also throws here and ends in the general handler.
                listRoot = listResult.Attributes("RootFolder").Value
                ' A RootFolder without a leading "/" triggers a re-fetch by the list's Title to
                ' get a RootFolder from which the web URL can be derived.
                If Not listRoot.StartsWith("/") Then

                    Dim str As String = listResult.Attributes("Title").Value
                    Try
                        ' If this fails without retry, listResult keeps the first result, so rLi
                        ' equals listRoot and the web URL below becomes "/".
                        listResult = _lObj.GetList(str)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", ex.Message, str, "Inner GetList Attempt1 failed")
                        If retry Then
                            Thread.Sleep(10000)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Trying attempt2 of inner get list")
                            listResult = _lObj.GetList(str)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", "Attempt2 inner get list success")
                        End If
                    End Try

                    ' Example: listRoot "Lists/Tasks" and rLi "/sites/team/Lists/Tasks" give
                    ' "/sites/team/", trimmed to "/sites/team". An rLi of "/Lists/Tasks" leaves
                    ' "/".
                    rLi = listResult.Attributes("RootFolder").Value
                    If rLi.EndsWith(listRoot) Then
                        ' EndsWith is case-sensitive while LastIndexOf ignores case, so the
                        ' removal point is found only after an exact-case suffix match.
                        Dim webUrl As String = rLi.Remove(rLi.LastIndexOf(listRoot, StringComparison.InvariantCultureIgnoreCase))
                        If webUrl = String.Empty Then
                            webUrl = "/"
                        ElseIf (webUrl <> "/" And webUrl.EndsWith("/")) Then
                            webUrl = webUrl.Remove(webUrl.Length - 1)
                        End If
                        Dim xdoc As XmlDocument = listResult.OwnerDocument
                        ' Existing WebFullUrl and ServerSettings values from the service are kept;
                        ' only missing ones are added.
                        If Not listResult.HasAttribute("WebFullUrl") Then
                            Dim weburlattr As XmlAttribute = xdoc.CreateAttribute("WebFullUrl")
                            weburlattr.Value = webUrl
                            listResult.Attributes.Append(weburlattr)
                        End If

                        If listResult.Item("ServerSettings") Is Nothing Then
                            Dim el As XmlElement = xdoc.CreateElement("ServerSettings")
                            Dim el2 As XmlElement = xdoc.CreateElement("ServerRelativeUrl")
                            el2.InnerText = webUrl
                            el.AppendChild(el2)
                            listResult.AppendChild(el)
                        End If
                    End If
                End If
            Catch exs As SoapException
                ' Neither rethrowing nor the later cache update runs immediately: with retry set,
                ' the method first waits 10 seconds. It then throws, so the cache keeps its
                ' previous contents.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", exs.Message, If(exs.Detail IsNot Nothing, exs.Detail.InnerText, exs.Message), url, listId)
                If retry Then
                    Thread.Sleep(10000)
                End If
                Throw New RemotingException("ListDetail retrieval failed", exs)
            Catch ex As Exception

                ' Other failures fall through to the cache update with whatever listResult holds
                ' at that point, possibly a result whose fix-up stopped partway.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "GetListXmlResult", ex.Message, url, listId)
                If retry Then
                    Thread.Sleep(10000)
                End If
            Finally
                If Not _lObj Is Nothing Then

                    _lObj.Dispose()
                    _lObj = Nothing
                End If
            End Try

            ' The cache stores a deep clone, so later edits to the returned element do not reach
            ' it. Any failure clears all three fields; Nothing for the DateTime gives
            ' DateTime.MinValue.
            If Not listResult Is Nothing Then
                Me._cachedListId = listId
                Me._cachedListXml = listResult.CloneNode(True)
                Me._cachedListTime = DateTime.Now
            Else
                Me._cachedListId = Guid.Empty
                Me._cachedListXml = Nothing
                Me._cachedListTime = Nothing
            End If

            Return listResult
        End Function

#End Region

#Region "GetListItemID"

        ''' <summary>
        ''' Splits itemUrl through SiteData.GetURLSegments. The web and list URL parts are
        ''' discarded, and listId and itemId are written back through ByRef. It returns True only
        ''' when both IDs are non-null. A SOAP fault becomes RemotingException; other failures are
        ''' logged and give False.
        ''' </summary>
        Friend Function GetListItemID(ByVal url As String,
                             ByVal itemUrl As String,
                             ByRef listId As String,
                             ByRef itemId As String) As Boolean
            Dim result As Boolean = False
            Dim _siteData As Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData = Nothing
            Try
                _siteData = New Pelvera.SharePoint.Remoting.SiteDataManagement.SiteData()
                _siteData.Url = HttpRequestManager.GetManagementUrl(url, HttpRequestManager.SPWebServiceManagementName.SiteData)
                _siteData.Credentials = Me.Credentials
                _manager.AssociateCredentialConfiguration(_siteData, url)
                Dim strweb As String
                Dim strList As String
                ' listId and itemId are ByRef outputs, so after a failure they hold whatever they
                ' held when the exception was thrown.
                _siteData.GetURLSegments(itemUrl, strweb, strList, listId, itemId)
                If (itemId IsNot Nothing AndAlso listId IsNot Nothing) Then
                    result = True
                End If
            Catch exs As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager",
                                      "GetListItemID",
                                      exs.Message,
                                      If(exs.Detail IsNot Nothing, exs.Detail.InnerText, exs.Message),
                                      url,
                                      itemUrl,
                                      listId,
                                      itemId)
                ' The log entry above records listId and itemId as they stood at the moment of
                ' failure.
                Throw New RemotingException("GetListItemID failed", exs)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager",
                                      "GetListItemID",
                                      ex.Message,
                                      url,
                                      itemUrl,
                                      listId,
                                      itemId)
            Finally
                If Not _siteData Is Nothing Then
                    _siteData.Dispose()
                    _siteData = Nothing
                End If
            End Try
            Return result

        End Function

#End Region

    End Class

End Namespace
