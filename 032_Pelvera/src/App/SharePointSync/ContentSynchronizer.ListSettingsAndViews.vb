' Deletes SharePoint web trees, switches list versioning, reads list properties and the list root
' URL, and builds list views whose columns and CAML query are mapped from a source list onto a
' target list by display name. Each method opens its own ClientContext, queues loads or updates
' and sends them with ExecuteQuery, so no client state is shared between calls. Most failures are
' written to ErrorLog and turned into False or Nothing for the caller. CreateListView maps query
' field names through MapCamlFieldNames or MapCamlFieldNamesBack, and RemapFieldAttributes
' rewrites FieldRef attributes in a CAML node tree by the same display-name rule.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging
Imports SharePointDefinition.ResourceStrings

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

#Region "Site Deletion"

    ''' <summary>
    ''' Deletes depth first: each child web is deleted by a recursive call with its own context
    ''' before the parent is deleted, because a web that still has subwebs cannot be deleted. The
    ''' recursive result is ignored, so a failed child is only logged; the parent delete then still
    ''' runs, and if it fails, this call logs the error and returns False.
    ''' </summary>
    Friend Function DeleteWebTree(ByVal siteWeb As SiteManagement.SharePointWeb) As Boolean
        Dim deleted As Boolean = False
        Try
            Using context As ClientContext = siteWeb.Connection.GetClientContext(siteWeb.SiteUrl)

                Dim currentWeb As Web = context.Web
                ' Webs must be loaded before Count is meaningful; the other properties are fetched
                ' in the same round trip.
                context.Load(currentWeb, Function(w) w.Webs, Function(w) w.Title, Function(w) w.HasUniqueRoleAssignments)
                context.ExecuteQuery()
                If currentWeb.Webs.Count = 0 Then
                    currentWeb.DeleteObject()
                    context.ExecuteQuery()
                Else
                    For Each subWeb As Web In currentWeb.Webs
                        context.Load(subWeb, Function(s) s.Webs, Function(s) s.Title, Function(s) s.HasUniqueRoleAssignments)
                        context.ExecuteQuery()
                        Dim siteUri As New Uri(siteWeb.SiteUrl)
                        Dim authority As String = siteUri.GetLeftPart(UriPartial.Authority)
                        Dim childWeb As New SiteManagement.SharePointWeb(subWeb, Me._contextProvider, authority.TrimEnd("/"c) & Url_Separator() & subWeb.ServerRelativeUrl.TrimStart("/"c))

                        DeleteWebTree(childWeb)
                    Next

                    currentWeb.DeleteObject()
                    context.ExecuteQuery()
                End If
                deleted = True
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), Site_Accessibility_Get_Error(), ex.Message)
            deleted = False
        End Try
        Return deleted
    End Function

#End Region

#Region "List Versioning"

    ''' <summary>
    ''' Checks the cached EffectivePermissions of the definition, not the live list: when they are
    ''' Nothing or lack ManageLists, it returns False without contacting the server. GetById needs
    ''' no load because the update is queued and sent in a single ExecuteQuery.
    ''' </summary>
    Friend Function DisableListVersioning(ByVal siteWeb As SiteManagement.SharePointWeb, ByVal listDef As SiteManagement.ListDefinition) As Boolean
        Dim succeeded As Boolean = True
        Dim permissions As BasePermissions = listDef.EffectivePermissions
        Try
            If Not (permissions Is Nothing) AndAlso (permissions.Has(PermissionKind.ManageLists)) Then
                Using context As ClientContext = siteWeb.Connection.GetClientContext(siteWeb.SiteUrl)
                    Dim targetList As List = context.Web.Lists.GetById(listDef.ListId)
                    targetList.EnableVersioning = False
                    targetList.Update()
                    context.ExecuteQuery()
                End Using
            Else
                succeeded = False
            End If
        Catch ex As Exception
            succeeded = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), List_Versioning_Set_Error(), ex.Message)
        End Try
        Return succeeded

    End Function

    ''' <summary>
    ''' Same permission gate as DisableListVersioning, but writes back the EnableVersioning flag
    ''' held by the definition, so calling it after DisableListVersioning restores the list's
    ''' configured setting.
    ''' </summary>
    Friend Function SetListVersioning(ByVal siteWeb As SiteManagement.SharePointWeb, ByVal listDef As SiteManagement.ListDefinition) As Boolean
        Dim succeeded As Boolean = True
        Dim permissions As BasePermissions = listDef.EffectivePermissions

        Try
            If Not (permissions Is Nothing) AndAlso (permissions.Has(PermissionKind.ManageLists)) Then
                Using context As ClientContext = siteWeb.Connection.GetClientContext(siteWeb.SiteUrl)
                    Dim targetList As List = context.Web.Lists.GetById(listDef.ListId)
                    targetList.EnableVersioning = listDef.EnableVersioning
                    targetList.Update()
                    context.ExecuteQuery()
                End Using
            Else
                succeeded = False
            End If
        Catch ex As Exception
            succeeded = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), List_Versioning_Set_Error(), ex.Message)
        End Try
        Return succeeded
    End Function

#End Region

#Region "List Properties"

    ''' <summary>
    ''' Results come back through the ByRef arguments. If ExecuteQuery fails, the error is logged
    ''' and the arguments keep whatever values the caller passed in. Errors from GetClientContext or
    ''' Load are outside the Try and reach the caller.
    ''' </summary>
    Friend Sub ReadListState(ByVal siteWeb As SiteManagement.SharePointWeb, ByVal listId As System.Guid, ByRef contentTypesEnabled As Boolean, ByRef onQuickLaunch As Boolean, ByRef lastItemModified As Date)
        Using context As ClientContext = siteWeb.Connection.GetClientContext(siteWeb.SiteUrl)
            Dim spList As List = context.Web.Lists.GetById(listId)
            context.Load(spList, Function(l) l.ContentTypesEnabled, Function(l) l.OnQuickLaunch, Function(l) l.LastItemModifiedDate)
            Try

                context.ExecuteQuery()
                lastItemModified = spList.LastItemModifiedDate
                contentTypesEnabled = spList.ContentTypesEnabled
                onQuickLaunch = spList.OnQuickLaunch
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), List_Properties_Get_Error(), listId, ex.Message)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Unlike the other methods, this one takes a plain URL and uses _contextProvider directly. It
    ''' returns the root folder's server-relative URL, or Nothing when the list cannot be read.
    ''' </summary>
    Friend Function GetListRootUrl(ByVal siteUrl As String, ByVal listId As System.Guid) As String
        Dim rootUrl As String = Nothing
        Using context As ClientContext = _contextProvider.GetClientContext(siteUrl)
            Try

                Dim spList As List = context.Web.Lists.GetById(listId)
                context.Load(spList, Function(l) l.RootFolder)
                context.ExecuteQuery()
                rootUrl = spList.RootFolder.ServerRelativeUrl
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), Folder_Get_Error(), ex.Message)
            End Try
        End Using
        Return rootUrl

    End Function

#End Region

#Region "Create View Xml"

    ''' <summary>
    ''' Creates a view on the target list from viewDef. It keeps only columns that exist in the
    ''' target list, maps the query's field names, adds the view, reads its schema back, and passes
    ''' that schema to UpdateViewAndGetSchema. Any failure after the query-mapping step is logged
    ''' and yields Nothing.
    ''' </summary>
    Friend Function CreateListView(ByVal listId As System.Guid, ByVal listDef As SiteManagement.ListDefinition, ByVal viewDef As SiteManagement.ListView2, ByVal sourceListDef As SiteManagement.ListDefinition) As System.Xml.XmlElement
        Dim schemaElement As XmlElement = Nothing
        Dim fieldNames As New List(Of String)
        Dim viewName As String = String.Empty
        Using context As ClientContext = listDef.Context.Connection.GetClientContext(listDef.Context.SiteUrl)
            Try

                Dim targetList As List = context.Web.Lists.GetById(listId)
                Dim viewInfo As New ViewCreationInformation
                viewInfo.Title = viewDef.Title
                For Each viewField As SiteManagement.FieldDefinition In viewDef.ViewFields
                    Dim matchedField As SiteManagement.FieldDefinition = Nothing
                    ' A column is considered only when its display name exists in the target list.
                    ' The stricter display-name-plus-name match then chooses the field. For a 2003
                    ' source, two special names are first swapped for their 2003 equivalents.
                    If Not (listDef.Fields.FindByDisplayName(viewField.DisplayName2) Is Nothing) Then
                        matchedField = listDef.Fields.FindByDisplayNameAndName(viewField.DisplayName2, viewField.Name)
                        If sourceListDef.Context.Version.VersionFamily = Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2003 Then
                            If String.Equals(viewField.Name, SharePoint_Item_Display_Aspx(), StringComparison.InvariantCultureIgnoreCase) Then
                                matchedField = listDef.Fields.FindByDisplayNameAndName(viewField.DisplayName2, SharePoint_2003_Item_Display())
                            ElseIf String.Equals(viewField.Name, SharePoint_ListForms_List_New_aspx(), StringComparison.InvariantCultureIgnoreCase) Then
                                matchedField = listDef.Fields.FindByDisplayNameAndName(viewField.DisplayName2, SharePoint_2003_Item_Form())
                            End If
                        End If
                        ' Columns with no exact match are dropped silently, so the created view
                        ' can have fewer columns than the source.
                        If matchedField Is Nothing Then Continue For
                        ' The display-template column is added only when the target list uses
                        ' moderation; every other matched column is always added.
                        If String.Equals(matchedField.Name, Document_Library_Display_Template(), StringComparison.InvariantCultureIgnoreCase) Then
                            If listDef.EnableModeration Then
                                fieldNames.Add(matchedField.Name)
                            End If
                        Else
                            fieldNames.Add(matchedField.Name)
                        End If
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), View_Creation_Message(), View_Column_Get_Success(), viewField.DisplayName2, viewField.Name, matchedField.DisplayName2, matchedField.Name)
                    End If
                Next

                Try

                    Dim camlQuery As String = viewDef.Query.Text
                    If Not (sourceListDef Is Nothing) Then
                        ' The query is wrapped so it can be processed as one XML fragment. The
                        ' wrapper is then stripped by the regex below, which also runs when
                        ' sourceListDef is Nothing and the raw query passes through.
                        camlQuery = Query_Wrapper_Start() & viewDef.Query.Text & Query_Wrapper_End()
                        ' The version family's numeric value selects the direction of mapping:
                        ' families above 1 go through MapCamlFieldNamesBack, and the rest go
                        ' through MapCamlFieldNames.
                        If CInt(sourceListDef.Context.Version.VersionFamily) > 1 Then
                            camlQuery = MapCamlFieldNamesBack(camlQuery, sourceListDef, listDef)
                        Else
                            camlQuery = MapCamlFieldNames(camlQuery, sourceListDef, listDef)
                        End If
                    End If
                    viewInfo.Query = Regex.Replace(camlQuery, Query_Wrapper_Pattern(), "")
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), View_Creation_Message(), CAML_Inject_Name_Generate_Error(), ex.Message)
                    ' If mapping fails, the view falls back to the unmapped query text rather than
                    ' aborting the creation.
                    viewInfo.Query = viewDef.Query.Text
                End Try


                viewInfo.ViewFields = fieldNames.ToArray
                ' A negative or out-of-range limit makes the conversion throw. The outer Catch
                ' then logs it and returns Nothing.
                viewInfo.RowLimit = Convert.ToUInt32(viewDef.RowLimit)
                viewInfo.Paged = viewDef.IsPaged
                ' The calendar-recurrence type string becomes the combined Calendar Or Recurrence
                ' flags. Any other string is parsed case-insensitively as a ViewType name, and an
                ' unknown name throws and ends in Nothing.
                viewInfo.ViewTypeKind = CType(If(String.Equals(viewDef.ViewType, Calendar_Recurrence_View_Type(), StringComparison.InvariantCultureIgnoreCase), ViewType.Calendar Or ViewType.Recurrence, CType(System.Enum.Parse(GetType(ViewType), viewDef.ViewType, True), ViewType)), ViewType)
                viewInfo.SetAsDefaultView = viewDef.IsDefault
                viewInfo.PersonalView = viewDef.IsPersonalOnly
                targetList.Views.Add(viewInfo)
                context.Load(targetList.Views)
                context.ExecuteQuery()
                ' The new view is looked up again by title and loaded so that its HtmlSchemaXml is
                ' available.
                Dim createdView As Microsoft.SharePoint.Client.View = targetList.Views.GetByTitle(viewDef.Title)
                context.Load(createdView)
                context.ExecuteQuery()
                Dim schemaDocument As New XmlDocument
                schemaDocument.LoadXml(createdView.HtmlSchemaXml)

                schemaElement = schemaDocument.DocumentElement
                ' The schema root's display-name attribute gives the name under which
                ' UpdateViewAndGetSchema finds the view.
                viewName = schemaElement.Attributes(View_Display_Name_Attribute()).Value

                Dim createdViewDef As New SiteManagement.ListView2(schemaElement, listDef)
                Dim updatedSchema As XmlElement
                updatedSchema = UpdateViewAndGetSchema(listDef, listDef.Context, createdViewDef, viewName, Nothing, True)
                ' The element returned is the schema as first read, not the one produced by
                ' UpdateViewAndGetSchema.
                Return schemaElement

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), View_Creation_Message(), ex.Message)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Walks the node tree recursively. Each FieldRef attribute is read as a source internal name,
    ''' turned into the source field's display name, and replaced by the target field's internal
    ''' name with that display name. For example, source "Due_x0020_Date" shown as "Due Date"
    ''' becomes target "DueDate" if that target field is also shown as "Due Date". Names with no
    ''' match in either list are left unchanged.
    ''' </summary>
    Friend Sub RemapFieldAttributes(ByRef node As XmlNode, ByVal sourceListDef As SiteManagement.ListDefinition, ByVal targetListDef As SiteManagement.ListDefinition)
        Try
            ' The message is logged once per call, so once for every element that has child nodes.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), CAML_Inject_Name_Change_Message())

            For Each childNode As XmlNode In node.ChildNodes
                If childNode.NodeType = XmlNodeType.Element Then
                    Dim childElement As XmlElement = CType(childNode, XmlElement)
                    If String.Equals(childElement.Name, View_FieldRef_Node(), StringComparison.InvariantCultureIgnoreCase) Then
                        Dim originalName As String = childElement.GetAttribute(View_Display_Name_Attribute())

                        Dim displayName As String = originalName
                        Dim mappedName As String = originalName
                        For Each field As SiteManagement.FieldDefinition In sourceListDef.Fields
                            If String.Equals(originalName, field.Name, StringComparison.InvariantCultureIgnoreCase) Then
                                displayName = field.DisplayName2
                                Exit For
                            End If

                        Next
                        For Each field As SiteManagement.FieldDefinition In targetListDef.Fields
                            If String.Equals(displayName, field.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                                mappedName = field.Name
                                Exit For
                            End If

                        Next
                        childElement.SetAttribute(View_Display_Name_Attribute(), mappedName)

                    End If

                End If
                ' Every recursive call has its own Try, so an error inside one subtree stops only
                ' that subtree, and the loop here goes on with the next sibling.
                If (childNode.NodeType = XmlNodeType.Element AndAlso childNode.HasChildNodes) Then
                    RemapFieldAttributes(childNode, sourceListDef, targetListDef)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Guid_List_Library_Column_Destination_Folder(), CAML_Inject_Name_Change_Message(), ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
