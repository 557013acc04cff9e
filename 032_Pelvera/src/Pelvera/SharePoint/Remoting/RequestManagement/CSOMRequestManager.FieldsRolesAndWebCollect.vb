' Runs SharePoint client object model operations: reading one column value from a list item,
' adding site or list columns from XML schemas, returning the web's field schemas, replacing a
' list field's schema, attaching site columns to a list, counting file versions, reading, adding
' and updating role definitions, and listing subwebs. Each method opens its own ClientContext,
' queues requests on it, sends them with ExecuteQuery and disposes it at the end of a Using block,
' so no client objects pass between calls. Contexts come either from the SPWeb's RequestManager or
' from the _contextManager field. Most failures are logged through ErrorLog and turned into return
' values, while CollectWebs rethrows.
Imports System.Collections.Generic
Imports System.Linq
Imports Pelvera.Windows.Application.Logging

Imports Pelvera.SharePoint.Remoting.ServiceSecurity
Imports Pelvera.SharePoint.Remoting.DiagnosticLogger
Imports Pelvera.SharePoint.Remoting

Imports System.Net
Imports System.ServiceModel
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.Utilities
Imports System.Web
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class CSOMRequestManager

        ''' <summary>
        ''' Context source for the role-definition and web-collection methods; CollectSubWebs also
        ''' reads its Provider and calls RefreshContext on it before retrying.
        ''' </summary>
        Private _contextManager As HttpRequestManager

#Region "UpdateDisplayColumn"

        ''' <summary>
        ''' Returns the text of columnName for the item whose ID equals itemId in the list
        ''' identified by listId, or an empty string when no matching item has a non-null value.
        ''' listId must parse as a Guid, or the constructor throws before any request is sent;
        ''' server errors also propagate, since nothing here catches them.
        ''' </summary>
        Friend Function GetDisplayColumnValue(itemId As String, spWeb As SPWeb, listId As String, columnName As String) As String
            Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Dim columnValue As String = String.Empty
                Dim currentWeb As Web = context.Web
                Dim lists As ListCollection = currentWeb.Lists
                Dim listGuid As New Guid(listId)
                Dim targetList As List = lists.GetById(listGuid)
                Dim query As New CamlQuery()
                ' itemId is XML-escaped before it is embedded, so characters such as < or & cannot
                ' break the CAML; an ID match returns at most one row, and RowLimit only caps the
                ' result.
                query.ViewXml = "<View><Query><Where><Eq><FieldRef Name=""ID"" /><Value Type=""Text"">" + System.Security.SecurityElement.Escape(itemId) + "</Value></Eq></Where></Query><RowLimit>100</RowLimit></View>"
                Dim items As ListItemCollection = targetList.GetItems(query)
                context.Load(items)
                context.ExecuteQuery()
                ' Each returned item is loaded again in its own round trip before its field is
                ' read; the loop stops at the first item whose value is non-null.
                For Each item As ListItem In items
                    context.Load(item)
                    context.ExecuteQuery()
                    If item(columnName) IsNot Nothing Then
                        columnValue = item(columnName).ToString()
                        Exit For
                    End If
                Next
                Return columnValue
            End Using
        End Function

#End Region

#Region "Add Field"

        ''' <summary>
        ''' Adds each column's schema as a site column on the web when listTitle is empty, or as a
        ''' column of the named list otherwise, and returns failure messages; an empty array means
        ''' no error was seen. With no columns, no context is opened and the array is empty.
        ''' </summary>
        Friend Function AddFields(columns As List(Of ColumnDetails), spWeb As SPWeb, Optional listTitle As String = "") As String()
            Dim messages As New List(Of String)()
            Dim canAdd As Boolean = True

            If columns.Count > 0 Then
                Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                    Dim currentWeb As Web = context.Web
                    Dim targetList As List = Nothing
                    ' When a list title is given, the list is fetched first so a missing list
                    ' stops everything before any column is queued. In that case the result holds
                    ' a single message.
                    If Not String.IsNullOrEmpty(listTitle) Then
                        Try
                            targetList = currentWeb.Lists.GetByTitle(listTitle)
                            context.ExecuteQuery()
                        Catch ex As Exception
                            canAdd = False
                            messages.Add("Unable to get the List " & listTitle & "- [" & ex.Message & "]")
                        End Try
                    End If
                    If canAdd Then
                        For Each column As ColumnDetails In columns
                            Dim schema As XmlElement = column.Schema
                            ' Both flags are strings compared case-sensitively with exactly
                            ' "True", so "true" or "TRUE" counts as false.
                            Dim addToDefaultView As String = column.DefaultView
                            Dim addToContentTypes As String = column.ContentType
                            If String.IsNullOrEmpty(listTitle) Then
                                Try
                                    ' DefaultView "True" sets the addToDefaultView argument to
                                    ' True, and ContentType "True" picks AddToAllContentTypes over
                                    ' AddFieldToDefaultView; for example, DefaultView "True" with
                                    ' ContentType "False" gives AddFieldAsXml(xml, True,
                                    ' AddFieldToDefaultView).
                                    If String.Equals(addToDefaultView, "True") Then
                                        If String.Equals(addToContentTypes, "True") Then
                                            currentWeb.Fields.AddFieldAsXml(schema.OuterXml, True, AddFieldOptions.AddToAllContentTypes)
                                        Else
                                            currentWeb.Fields.AddFieldAsXml(schema.OuterXml, True, AddFieldOptions.AddFieldToDefaultView)
                                        End If
                                    Else
                                        If String.Equals(addToContentTypes, "True") Then
                                            currentWeb.Fields.AddFieldAsXml(schema.OuterXml, False, AddFieldOptions.AddToAllContentTypes)
                                        Else
                                            currentWeb.Fields.AddFieldAsXml(schema.OuterXml, False, AddFieldOptions.AddFieldToDefaultView)
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' AddFieldAsXml only queues work, so this catch sees errors
                                    ' raised while queuing; the message is built from the schema's
                                    ' DisplayName attribute.
                                    messages.Add("Unable to create a Site Column " & schema.Attributes("DisplayName").Value & "- [" & ex.Message & "]")
                                End Try

                            Else
                                ' Same decision table as the site-column branch, applied to the
                                ' list fetched above.
                                Try
                                    If String.Equals(addToDefaultView, "True") Then
                                        If String.Equals(addToContentTypes, "True") Then
                                            targetList.Fields.AddFieldAsXml(schema.OuterXml, True, AddFieldOptions.AddToAllContentTypes)
                                        Else
                                            targetList.Fields.AddFieldAsXml(schema.OuterXml, True, AddFieldOptions.AddFieldToDefaultView)
                                        End If
                                    Else
                                        If String.Equals(addToContentTypes, "True") Then
                                            targetList.Fields.AddFieldAsXml(schema.OuterXml, False, AddFieldOptions.AddToAllContentTypes)
                                        Else
                                            targetList.Fields.AddFieldAsXml(schema.OuterXml, False, AddFieldOptions.AddFieldToDefaultView)
                                        End If
                                    End If
                                Catch ex As Exception
                                    messages.Add("Unable to create a List Column " & schema.Attributes("DisplayName").Value & "- [" & ex.Message & "]")
                                End Try
                            End If

                        Next
                        ' One round trip sends every queued field; a server rejection produces a
                        ' single batch-level message instead of one per column.
                        Try
                            context.ExecuteQuery()
                        Catch ex As Exception
                            If String.IsNullOrEmpty(listTitle) Then
                                messages.Add("Unable to create Site Columns - [" + ex.Message + "]")
                            Else
                                messages.Add("Unable to create List Columns - [" + ex.Message + "]")
                            End If
                        End Try
                    End If
                End Using
            End If
            Return messages.ToArray()
        End Function
#End Region

#Region "Field Xml Definition"

        ''' <summary>
        ''' Returns the root element of the schema XML of the web's AvailableFields, or Nothing
        ''' after logging any failure. Only the collection's SchemaXml property is requested,
        ''' through the lambda passed to Load.
        ''' </summary>
        Friend Function GetAvailableFieldsSchema(spWeb As SPWeb) As System.Xml.XmlNode
            Try
                Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                    Dim currentWeb As Web = context.Web
                    context.Load(currentWeb)
                    context.Load(currentWeb.AvailableFields, Function(fields) fields.SchemaXml)
                    context.ExecuteQuery()
                    Dim document As New XmlDocument()
                    ' The returned element belongs to this new XmlDocument, which stays reachable
                    ' through the element's OwnerDocument after the method returns.
                    document.LoadXml(currentWeb.AvailableFields.SchemaXml)
                    Dim root As XmlElement = document.DocumentElement
                    Return root
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CSOMList - fields xml", ex.Message)
            End Try
            Return Nothing
        End Function

#End Region

#Region "Update Field"

        ''' <summary>
        ''' Replaces the whole schema of one field in the list identified by listId. The field is
        ''' loaded first, so a wrong listId or fieldId fails at the first ExecuteQuery. Any failure
        ''' is logged and gives False; otherwise the result is True.
        ''' </summary>
        Friend Function UpdateField(spWeb As SPWeb, schemaXml As String, fieldId As Guid, listId As Guid) As Boolean
            Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Try
                    Dim targetList As List = context.Web.Lists.GetById(listId)
                    Dim targetField As Field = targetList.Fields.GetById(fieldId)
                    context.Load(targetField)
                    context.ExecuteQuery()
                    ' Update must follow the SchemaXml assignment, and the second ExecuteQuery is
                    ' what sends the change to the server.
                    targetField.SchemaXml = schemaXml
                    targetField.Update()
                    context.ExecuteQuery()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateField", ex.Message)
                    Return False
                End Try
            End Using
            Return True
        End Function

#End Region

#Region "Associate SiteColumn"


        ''' <summary>
        ''' For each title, finds a site column in the web's AvailableFields by display title and
        ''' adds it to spList if it is not already there, also adding it to the list's default view.
        ''' Returns an empty string when no exception occurs, or the title in progress when one
        ''' stops the loop; later titles are skipped, while earlier additions stay committed because
        ''' each one runs its own ExecuteQuery.
        ''' </summary>
        Friend Function AssociateSiteColumns(spList As SPList, columnTitles As List(Of String)) As String
            Dim failedColumn As String = String.Empty
            Using context As ClientContext = spList.ParentWeb.RequestManager.CreateClientContext(spList.ParentWeb.Url)

                Dim currentWeb As Web = context.Web
                Dim addColumn As Boolean = False
                Dim columnTitle As String = String.Empty
                ' The list is looked up by spList.Title in a context opened on the URL of spList's
                ' parent web.
                Dim targetList As List = currentWeb.Lists.GetByTitle(spList.Title)

                Try
                    context.Load(currentWeb.AvailableFields)
                    ' Fields and views load together in one round trip. listFields is a snapshot
                    ' taken after this query and is not refreshed as columns are added in the
                    ' loop.
                    context.Load(targetList, Function(l) l.Fields, Function(l) l.Views)
                    context.ExecuteQuery()
                    Dim siteFields As List(Of Field) = currentWeb.AvailableFields.ToList()
                    Dim listFields As List(Of Field) = targetList.Fields.ToList()

                    For Each title As String In columnTitles
                        columnTitle = title
                        ' The first site field whose Title matches exactly is used; titles with no
                        ' matching site column are skipped without any message.
                        Dim siteField As Field = siteFields.Where(Function(f) f.Title = columnTitle).FirstOrDefault()
                        If siteField IsNot Nothing Then
                            ' A column is treated as already present only when the list has a
                            ' field with the same title and also a field with the same internal
                            ' name. For example, a list column titled Status with internal name
                            ' Status0, checked against a site column named Status, still leads to
                            ' an addition.
                            Dim listField As Field = listFields.Where(Function(f) f.Title = siteField.Title).FirstOrDefault()
                            If listField Is Nothing Then
                                addColumn = True
                            Else

                                Dim sameField As Field = listFields.Where(Function(f) f.InternalName = siteField.InternalName).FirstOrDefault()
                                If sameField IsNot Nothing Then
                                    addColumn = False
                                Else
                                    addColumn = True
                                End If

                            End If

                            If addColumn Then
                                targetList.Fields.Add(siteField)

                                ' Only the first view flagged as default gets the new field, which
                                ' is added by its title.
                                For Each listView As View In targetList.Views
                                    If listView.DefaultView Then
                                        listView.ViewFields.Add(siteField.Title)
                                        listView.Update()
                                        Exit For
                                    End If
                                Next
                                ' Committing after each column keeps earlier additions in place if
                                ' a later one fails.
                                context.ExecuteQuery()
                            End If

                        End If
                    Next


                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "AssociateSiteColumns", ex.Message)
                    ' columnTitle is assigned at the top of each pass, so it names the title being
                    ' processed; if the initial load fails, it is still empty and an empty string
                    ' is returned.
                    failedColumn = columnTitle
                End Try
            End Using
            Return failedColumn
        End Function

#End Region

#Region "Get Version Count"

        ''' <summary>
        ''' Returns the number of entries in the Versions collection of the file at the
        ''' server-relative fileUrl, or 0 after logging any failure.
        ''' </summary>
        Friend Function GetVersionCount(fileUrl As String, spWeb As SPWeb) As Integer
            Dim versionCount As Integer = 0
            Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)
                Try
                    Dim currentWeb As Web = context.Web
                    Dim targetFile As File = currentWeb.GetFileByServerRelativeUrl(fileUrl)
                    context.Load(targetFile)
                    context.Load(targetFile.Versions)

                    context.ExecuteQuery()
                    ' Count is read only after ExecuteQuery has filled the collection that Load
                    ' requested.
                    versionCount = targetFile.Versions.Count


                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "GetversionCount", ex.Message)
                    Return 0
                Finally
                    If context IsNot Nothing Then
                        context.Dispose()
                    End If
                End Try
            End Using
            Return versionCount
        End Function

#End Region

#Region "Collect Role Definition"

        ''' <summary>
        ''' Loads the current web's role definitions in one round trip and returns the collection,
        ''' or Nothing after logging a failure.
        ''' </summary>
        Friend Function GetRoleDefinitions(spWeb As SPWeb) As RoleDefinitionCollection
            Try
                Using context As ClientContext = spWeb.RequestManager.CreateClientContext(spWeb.Url)

                    Dim definitions As RoleDefinitionCollection = context.Web.RoleDefinitions
                    context.Load(definitions)
                    context.ExecuteQuery()
                    Return definitions

                End Using
            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectListItem", ex.Message)

            End Try
            Return Nothing
        End Function

#End Region

#Region "AddRoleDefinition"

        ''' <summary>
        ''' Creates a role definition on the site collection's root web, not necessarily on spWeb,
        ''' from the name, description and base permissions of spRoleDefinition. The result is
        ''' always Nothing; a failure is reported only by setting errorMessage to the exception
        ''' message, and otherwise errorMessage keeps the value passed in.
        ''' </summary>
        Friend Function AddRoleDefinition(spWeb As SPWeb, spRoleDefinition As SPRoleDefinition, ByRef errorMessage As String) As Object
            Try
                Using context As ClientContext = _contextManager.CreateClientContext(spWeb.Url)

                    Dim creationInfo As New RoleDefinitionCreationInformation()

                    creationInfo.BasePermissions = spRoleDefinition.BasePermissionsCSOM

                    creationInfo.Description = spRoleDefinition.Description

                    creationInfo.Name = spRoleDefinition.Name
                    context.Site.RootWeb.RoleDefinitions.Add(creationInfo)
                    context.ExecuteQuery()

                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "AddRoleDefinition", ex.Message, spRoleDefinition.Name)
                errorMessage = ex.Message
            End Try
            Return Nothing
        End Function

#End Region

#Region "Update RoleDefinitions"
        ''' <summary>
        ''' Finds the role definition by name on the root web, overwrites its description and base
        ''' permissions, and commits the change. A failure, such as a missing name, is logged and
        ''' placed in errorMessage; the result is always Nothing.
        ''' </summary>
        Friend Function UpdateRoleDefinition(spWeb As SPWeb, spRoleDefinition As SPRoleDefinition, ByRef errorMessage As String) As Object
            Try
                Using context As ClientContext = _contextManager.CreateClientContext(spWeb.Url)
                    ' This first round trip loads the definitions of the context's current web;
                    ' the lookup below goes through Site.RootWeb.
                    context.Load(context.Web.RoleDefinitions)
                    context.ExecuteQuery()
                    Dim definition As RoleDefinition = context.Site.RootWeb.RoleDefinitions.GetByName(spRoleDefinition.Name)
                    definition.Description = spRoleDefinition.Description
                    definition.BasePermissions = spRoleDefinition.BasePermissionsCSOM
                    definition.Update()
                    context.ExecuteQuery()
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "UpdateRoledefinition", ex.Message, spRoleDefinition.Name)
                errorMessage = ex.Message
            End Try
            Return Nothing
        End Function

#End Region

        ''' <summary>
        ''' Reports each direct child web of request.Url through OnCollect, with its title and an
        ''' absolute URL. Any failure, including one thrown by OnCollect, is logged in the loop and
        ''' again by the outer handler, then rethrown as a new Exception that carries only the
        ''' message, so the remaining subwebs are not reported.
        ''' </summary>
        Friend Sub CollectWebs(request As IWebCollectRequest)
            Using context As ClientContext = _contextManager.CreateClientContext(request.Url)
                Try

                    Dim currentWeb As Web = context.Web
                    context.Load(context.Web.Webs)
                    context.ExecuteQuery()
                    For Each subWeb As Web In context.Web.Webs
                        Try
                            Dim siteUrl As String = request.Url
                            ' The request URL is decoded before parsing. GetLeftPart(Authority)
                            ' keeps only the scheme, host and any non-default port, dropping the
                            ' path, so the subweb's server-relative URL, which begins with a
                            ' slash, is appended directly.
                            siteUrl = HttpUtility.UrlDecode(request.Url)
                            Dim siteUri As New Uri(siteUrl)
                            Dim authority As String = siteUri.GetLeftPart(UriPartial.Authority)
                            request.OnCollect(New WebRequestResult(subWeb.Title, authority + subWeb.ServerRelativeUrl))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectWeb-innerloop", ex.Message)
                            Throw New Exception(ex.Message)

                        End Try
                    Next

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectWeb", ex.Message)
                    Throw New Exception(ex.Message)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' Works like CollectWebs, but asks for the subwebs visible to the current user and loads
        ''' each one separately. A failure for one subweb is logged and skipped, and failures later
        ''' in the enumeration are logged and swallowed; only the initial load, including its single
        ''' retry, can throw to the caller.
        ''' </summary>
        Friend Sub CollectSubWebs(request As IWebCollectRequest)

            Using context As ClientContext = _contextManager.CreateClientContext(request.Url)
                Dim currentWeb As Web = context.Web
                ' The SubwebQuery is passed with none of its filter properties set.
                Dim subWebs As WebCollection = currentWeb.GetSubwebsForCurrentUser(New SubwebQuery())
                Try
                    context.Load(subWebs)
                    context.ExecuteQuery()
                Catch webEx As WebException
                    ' A 403 is retried once, only for the federated provider and only after the
                    ' context is refreshed. Other web errors are rethrown.
                    Dim errorResponse As HttpWebResponse = TryCast(webEx.Response, HttpWebResponse)
                    If errorResponse IsNot Nothing AndAlso errorResponse.StatusCode = HttpStatusCode.Forbidden AndAlso _contextManager.Provider = StsProvider.Federated Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", "Retry", System.DateTime.Now)
                        ' After the refresh, the same context and the same queued collection are
                        ' retried once; a second failure propagates out of the method, and the log
                        ' entry records the current time.
                        _contextManager.RefreshContext()
                        context.Load(subWebs)
                        context.ExecuteQuery()
                    Else
                        Throw
                    End If
                End Try
                Try
                    For Each subWeb As Web In subWebs
                        Try
                            ' Each subweb is loaded in its own round trip before its Title and
                            ' ServerRelativeUrl are read.
                            context.Load(subWeb)
                            context.ExecuteQuery()


                            Dim siteUrl As String = request.Url
                            siteUrl = HttpUtility.UrlDecode(request.Url)
                            Dim siteUri As New Uri(siteUrl)
                            Dim authority As String = siteUri.GetLeftPart(UriPartial.Authority)
                            ' Builds the absolute URL the same way as CollectWebs: the decoded
                            ' request URL's authority followed by the subweb's server-relative
                            ' URL.
                            request.OnCollect(New WebRequestResult(subWeb.Title, String.Format("{0}{1}", authority, subWeb.ServerRelativeUrl)))

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", "inner loop", ex.Message)

                        End Try
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("CSOMRequestManager", "CollectSubWeb", ex.Message)
                End Try
            End Using
        End Sub

    End Class


End Namespace
