' Wraps SharePoint client object model calls for reading list content types, creating, updating,
' reading and deleting list views, and resolving webs from URLs. Each method opens its own client
' context, queues loads or changes, sends them with ExecuteQuery and turns the result into the
' program's SP wrapper objects or a view's schema XML element. Most failures are logged through
' ErrorLog and come back as Nothing or False; GetWeb and GetWebWithUrl throw instead.
' CreateListView depends on UpdateListView to apply view settings that creation does not take,
' passing the view Name read from the new schema. GetWeb walks a URL upward until GetWebWithUrl
' resolves a web.
Imports System.DirectoryServices.AccountManagement
Imports System.Security
Imports System.Web
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Relication
Imports Pelvera.SharePoint.Remoting.Utilties
Imports Pelvera.SharePoint.Remoting.Utilties.SharePointAccessUtility
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Style
Imports Pelvera.Windows.Controls
Imports Microsoft.SharePoint.Client
Imports System.Linq
Imports System.Net
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Text.RegularExpressions

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class CSOMRequestManager
        ''' <summary>
        ''' Request manager used by GetWebWithUrl and GetRootWeb to open client contexts; the other
        ''' methods here take their context from the passed web's own RequestManager instead.
        ''' </summary>
        Private _parentHttpRequestManager As HttpRequestManager

        'DW-6230
        Friend Sub GetListContentTypesCSOM(ByVal spWeb As SPWeb, ByVal listId As Guid, ByRef contentTypes As ArrayList)
            ' The outer Try logs any failure, so contentTypes can be left partly filled; items are
            ' appended to whatever the caller's list already holds and the list is never cleared.
            Try
                Using clientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                    Dim targetList As List
                    Dim parentWeb As Web
                    parentWeb = clientContext.Web
                    targetList = parentWeb.Lists.GetById(listId)

                    ' Only a 403 under the federated provider triggers one refresh and retry; any
                    ' other WebException is absorbed here, so the collection stays unloaded and
                    ' the loop below fails into the outer log.
                    Try
                        clientContext.Load(targetList,
                           Function(c) c.ContentTypes)
                        clientContext.ExecuteQuery()
                    Catch ex As WebException
                        If DirectCast(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                            If spWeb.RequestManager.Provider = StsProvider.Federated Then
                                'still not receiving client object collection, try to refresh context and retry once
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetListContentTypesCSOM", "Retry", DateTime.Now)
                                spWeb.RequestManager.RefreshContext()
                                clientContext.Load(targetList,
                                Function(c) c.ContentTypes)
                                clientContext.ExecuteQuery()
                            End If
                        End If
                    End Try

                    ' Each content type is loaded in its own round trip, so a list with five
                    ' content types costs five extra ExecuteQuery calls after the collection load.
                    For Each listContentType As ContentType In targetList.ContentTypes
                        Try
                            clientContext.Load(listContentType,
                                Function(s) s.SchemaXml,
                                Function(s) s.Name,
                                Function(s) s.Id)
                            clientContext.ExecuteQuery()
                        Catch ex As WebException
                            ' Same single retry as for the collection: a 403 under the federated
                            ' provider refreshes the context once, and a second failure propagates
                            ' to the outer catch.
                            If DirectCast(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.Forbidden Then
                                If spWeb.RequestManager.Provider = StsProvider.Federated Then
                                    'still not receiving client object collection, try to refresh context and retry once
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetListContentTypesCSOM - inner", "Retry", DateTime.Now)
                                    spWeb.RequestManager.RefreshContext()
                                    clientContext.Load(listContentType,
                                    Function(s) s.SchemaXml,
                                    Function(s) s.Name,
                                    Function(s) s.Id)
                                    clientContext.ExecuteQuery()
                                End If
                            End If
                        End Try
                        Dim name As String = listContentType.Name
                        Dim id As String = listContentType.Id.ToString()
                        ' A schema that fails to parse skips only this content type; the loop goes
                        ' on and the remaining types are still added.
                        Try
                            Dim propertiesNode As XmlDocument = New XmlDocument()
                            propertiesNode.LoadXml(listContentType.SchemaXml)
                            contentTypes.Add(New SPContentType(name, id, propertiesNode.DocumentElement, spWeb))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetListContentTypesCSOM (details)", ex.Message)
                        End Try

                    Next
                End Using

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetListContentTypesCSOM", ex.Message)
            End Try
        End Sub
        'DW-6230 End

        Friend Function CreateListView(ByVal listId As Guid, ByVal spList As SPList, ByVal spView As SPView) As XmlElement
            ' Stays Nothing unless the view is created and its schema read; any failure inside the
            ' Try returns Nothing directly.
            Dim viewNode As XmlElement = Nothing
            Dim viewFields As New List(Of String)
            Dim viewName As String = String.Empty
            Using clientContext = spList.ParentWeb.RequestManager.CreateClientContext(spList.ParentWeb.Url)
                Try
                    Dim list1 = clientContext.Web.Lists.GetById(listId)
                    Dim viewCreationInfo As New ViewCreationInformation()
                    viewCreationInfo.Title = spView.Title

                    'view field
                    For Each viewField As SPField In spView.ViewFields
                        ' Get field in list.
                        Dim field1 As SPField = spList.Fields(viewField.InternalName)

                        ' A field found by internal name is kept, except that _ModerationStatus is
                        ' kept only when the list has moderation enabled, so a view copied from a
                        ' moderated list drops that column on an unmoderated one.
                        If field1 IsNot Nothing Then
                            ' DW-2283
                            ' Retrives the internal name of the moderation system field.
                            If String.Equals(viewField.InternalName, "_ModerationStatus", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Add the field, if list has Moderation.
                                If spList.EnableModeration = True Then
                                    viewFields.Add(viewField.InternalName)
                                End If
                            Else
                                ' Add the field.
                                viewFields.Add(viewField.InternalName)
                            End If
                        Else
                            ' If view field not found in list, look it up by display name.
                            If spList.Fields.GetByDisplayName(viewField.DisplayName) IsNot Nothing Then
                                ' Fallback when the internal name differs between source and
                                ' target: the display name picks the target's field, its internal
                                ' name is used, and the mismatch is logged.
                                Dim field2 As SPField = spList.Fields.GetByDisplayName(viewField.DisplayName)
                                viewFields.Add(field2.InternalName)
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateListView", "View field not found in internal name", viewField.DisplayName, viewField.InternalName, field2.DisplayName, field2.InternalName)
                            End If
                        End If
                    Next

                    Try
                        ' Strips xmlns and xsi attribute declarations from the CAML query; for
                        ' example <Where xmlns:q="urn:a"> becomes <Where >, and a query without
                        ' such attributes passes unchanged.
                        viewCreationInfo.Query = Regex.Replace(spView.Query.Query, "xmlns(:\w+)?=""([^""]+)""|xsi(:\w+)?=""([^""]+)""", "")
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateListView", "Addview-parsing xml namespace", ex.Message)
                        viewCreationInfo.Query = spView.Query.Query
                    End Try
                    viewCreationInfo.ViewFields = viewFields.ToArray()
                    ' Convert.ToUInt32 throws on a negative row limit, and Enum.Parse below throws
                    ' on a type name that is not a ViewType member (matching ignores case, so
                    ' "html" gives ViewType.Html); either ends in the outer catch returning
                    ' Nothing.
                    viewCreationInfo.RowLimit = Convert.ToUInt32(spView.RowLimit)
                    viewCreationInfo.Paged = spView.Paged
                    viewCreationInfo.ViewTypeKind = CType([Enum].Parse(GetType(ViewType), spView.Type, True), ViewType)
                    viewCreationInfo.SetAsDefaultView = spView.IsDefaultView
                    viewCreationInfo.PersonalView = spView.PersonalView


                    ' Add only queues the creation; nothing reaches the server until the
                    ' ExecuteQuery that follows.
                    list1.Views.Add(viewCreationInfo)
                    clientContext.Load(list1.Views)
                    clientContext.ExecuteQuery()
                    ' The new view is looked up again by title to read its HtmlSchemaXml, so this
                    ' relies on the title identifying the view just added.
                    Dim currentView = list1.Views.GetByTitle(spView.Title)
                    clientContext.Load(currentView)
                    clientContext.ExecuteQuery()
                    Dim schemaXml As XmlDocument = New XmlDocument()
                    schemaXml.LoadXml(currentView.HtmlSchemaXml)
                    viewNode = schemaXml.DocumentElement
                    ' UpdateListView parses this Name with Guid.Parse, so the schema's Name
                    ' attribute must hold the view ID.
                    viewName = viewNode.Attributes("Name").Value
                    ' Second round trip applies aggregations, view data, mobile flags and scope,
                    ' which creation does not set; create is True so source aggregations are kept.
                    ' The returned element is the schema read before this update.
                    Dim updatedViewNode As XmlElement = UpdateListView(listId, spList.ParentWeb, spView, viewName, True)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CreateListView", ex.Message)
                    Return Nothing
                End Try

            End Using
            Return viewNode
        End Function

        Friend Function UpdateListView(ByVal listId As Guid, ByVal spWeb As SPWeb, ByVal spView As SPView, ByVal viewName As String, Optional ByVal create As Boolean = False) As XmlElement
            Dim viewNode As XmlElement = Nothing
            Dim oderModifiedViewNode As XmlElement
            oderModifiedViewNode = Nothing
            Using clientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Try

                    Dim targetList = clientContext.Web.Lists.GetById(listId)
                    ' Guid.Parse throws on a viewName that is not a GUID, which the catch turns
                    ' into a Nothing result.
                    Dim currentView = targetList.Views.GetById(Guid.Parse(viewName))
                    clientContext.Load(currentView)
                    clientContext.ExecuteQuery()
                    Try
                        currentView.ViewQuery = Regex.Replace(spView.Query.Query, "xmlns(:\w+)?=""([^""]+)""|xsi(:\w+)?=""([^""]+)""", "")
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateListView", "Update view-parsing xml namespace", ex.Message)
                        currentView.ViewQuery = spView.Query.Query
                    End Try

                    ' Aggregations are copied only when called from creation with non-empty source
                    ' data; an ordinary update always clears them.
                    If create = True Then
                        If spView.AggregationData IsNot Nothing AndAlso String.IsNullOrEmpty(spView.AggregationData) = False Then
                            currentView.Aggregations = spView.AggregationData
                        Else
                            currentView.Aggregations = Nothing
                        End If
                    Else
                        currentView.Aggregations = Nothing
                    End If
                    currentView.RowLimit = Convert.ToUInt32(spView.RowLimit)
                    currentView.Paged = spView.Paged

                    'DW-4712
                    currentView.ViewData = spView.ViewData
                    Dim viewKind As ViewType = CType([Enum].Parse(GetType(ViewType), spView.Type, True), ViewType)

                    ' Mobile flags are set only on public Html, Calendar or Recurrence views; for
                    ' personal views or other kinds they keep their current values.
                    If spView.PersonalView = False And (viewKind = ViewType.Html Or
                        viewKind = ViewType.Calendar Or
                        viewKind = ViewType.Recurrence) Then

                        currentView.MobileDefaultView = spView.IsMobileDefaultView
                        currentView.MobileView = spView.IsMobileView
                    End If
                    ' Scope is switched to Recursive only when the source view is recursive;
                    ' otherwise the existing scope is left as it is.
                    If spView.IsRecursiveAll = True Then
                        currentView.Scope = ViewScope.Recursive
                    End If
                    ' Update queues the changed properties, and the ExecuteQuery after it sends
                    ' them; reading HtmlSchemaXml must follow that call.
                    currentView.Update()

                    clientContext.ExecuteQuery()
                    Dim schemaXml As New XmlDocument()
                    schemaXml.LoadXml(currentView.HtmlSchemaXml)
                    viewNode = schemaXml.DocumentElement
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateListView", ex.Message)
                    Return Nothing
                End Try
            End Using
            Return viewNode
        End Function

        Friend Function DeleteListView(ByVal spWeb As SPWeb, ByVal listId As Guid, ByVal viewId As String) As Boolean
            Dim isDeleted As Boolean = False
            Using clientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Try
                    Dim targetList = clientContext.Web.Lists.GetById(listId)
                    'Load view and delete
                    Dim currentView = targetList.Views.GetById(Guid.Parse(viewId))
                    clientContext.Load(currentView)
                    clientContext.ExecuteQuery()
                    currentView.DeleteObject()
                    clientContext.ExecuteQuery()
                    isDeleted = True
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "DeleteListView", ex.Message)
                    isDeleted = False
                End Try
            End Using
            Return isDeleted
        End Function

        ''' <summary>
        ''' Returns the root element of the view's HtmlSchemaXml, or Nothing after logging when the
        ''' view can't be read.
        ''' </summary>
        Friend Function GetViewXmlResult(ByVal spWeb As SPWeb, ByVal listId As Guid, ByVal viewId As String) As XmlElement
            Using clientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Try
                    Dim targetList = clientContext.Web.Lists.GetById(listId)
                    'Load view and close
                    Dim currentView As View = targetList.Views.GetById(Guid.Parse(viewId))
                    clientContext.Load(currentView)
                    clientContext.ExecuteQuery()
                    Dim schemaXml As XmlDocument = New XmlDocument()
                    schemaXml.LoadXml(currentView.HtmlSchemaXml)
                    Return schemaXml.DocumentElement
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetViewXmlResult", ex.Message)
                End Try
            End Using
            Return Nothing
        End Function

        Friend Function GetWeb(ByVal url As String) As SPWeb
            Dim lastException As String
            Dim www As SPWeb = Nothing
            lastException = String.Empty
            Try
                If url.EndsWith("/start.aspx#") Then
                    url = url.Substring(0, url.IndexOf("/start.aspx#"))
                End If
                If url.EndsWith("/_layouts/15") Then
                    url = url.Substring(0, url.IndexOf("/_layouts/15"))
                End If
                www = GetWebWithUrl(url)
            Catch ex As Exception
                lastException = ex.Message
            End Try
            If (www Is Nothing) Then
                If (url.LastIndexOf("/") > 7) Then
                    url = url.Substring(0, url.LastIndexOf("/"))
                    www = GetWeb(url)
                Else
                    Throw New Exception(lastException)
                End If
            End If
            Return www
        End Function

        Friend Function GetWebWithUrl(ByVal url As String) As SPWeb
            ' The context is not in a Using block; the Finally below disposes it on both the
            ' success and the failure path.
            Dim clientContext = _parentHttpRequestManager.CreateClientContext(url)
            Dim www As Web = Nothing
            Try
                www = clientContext.Web
                clientContext.Load(www)
                clientContext.Load(www, Function(currentWeb) currentWeb.HasUniqueRoleAssignments)
                clientContext.ExecuteQuery()
                Dim decodedUrl As String = url
                decodedUrl = HttpUtility.UrlDecode(url)
                Dim soriginalUri = New System.Uri(decodedUrl)
                Dim siteUrl As String = soriginalUri.GetLeftPart(UriPartial.Authority)
                Return New SPWeb(www, _parentHttpRequestManager, siteUrl & www.ServerRelativeUrl)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetWeb", ex.Message)
                ' Logged and rethrown with only the message, which GetWeb catches to decide
                ' whether to try a shorter URL.
                Throw New Exception(ex.Message)
            Finally
                If www IsNot Nothing Then
                    www = Nothing
                End If
                clientContext.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Builds the wrapper for the site collection's root web, taking its URL from Site.Url
        ''' rather than from webUrl; any failure is logged and gives Nothing.
        ''' </summary>
        Friend Function GetRootWeb(ByVal webUrl As String)
            Try
                Using clientContext = _parentHttpRequestManager.CreateClientContext(webUrl)
                    Dim rootWeb As Web = clientContext.Site.RootWeb
                    clientContext.Load(rootWeb)
                    clientContext.Load(rootWeb, Function(rootWebb) rootWebb.HasUniqueRoleAssignments)
                    clientContext.Load(clientContext.Site)
                    clientContext.ExecuteQuery()
                    Dim url As String = clientContext.Site.Url

                    Return New SPWeb(rootWeb, _parentHttpRequestManager, url)
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetRootWeb", ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Requests only the site URL in one round trip and discards it; every exception is
        ''' swallowed without logging, and the result is Nothing in every case.
        ''' </summary>
        Friend Function SetCorrectWeb(ByVal spWeb As SPWeb)
            Try
                Using clientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                    clientContext.Load(clientContext.Site, Function(currentSite) currentSite.Url)
                    clientContext.ExecuteQuery()
                End Using
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

    End Class
End Namespace
