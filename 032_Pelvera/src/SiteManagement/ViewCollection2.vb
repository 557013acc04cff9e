' Holds the views of one SharePoint list, filled through the collect-sink callbacks, and copies
' views from another list into that list. OnCollect wraps each collected result in a ListView2 and
' records the default view. The indexers, FindMatch and GetMissingViews compare views by id and
' then by title. BuildViewXml and ConvertToView build a ViewDescriptor and pass it to the owner
' list's site services, choosing the object model service or the client object service by
' SharePointMode. The remap methods rewrite FieldRef names in view XML by mapping a source
' internal name to its display name, then to the target field with that display name.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Web
Imports App.SharePointSync
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports SiteManagement.Resources2

Namespace SiteManagement

''' <summary>
''' A view collection bound to one list URL and list id, and optionally to its ListDefinition, that
''' receives views from a list collector.
''' </summary>
Public Class ViewCollection2
    Inherits System.Collections.CollectionBase
    Implements IListCollectSink

    ''' <summary>
    ''' Set only by the constructor that takes a ListDefinition. With the Guid constructor it stays
    ''' Nothing, so OnCollect passes Nothing to each ListView2, and BuildViewXml and ConvertToView
    ''' fail when they dereference it.
    ''' </summary>
    Private ownerList As ListDefinition

    ''' <summary>
    ''' Leaves ownerList unset; suitable only for collecting and looking up views.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal listID As Guid)
        Me.m_url = url
        Me.m_listGuid = listID
    End Sub

    ''' <summary>
    ''' The list id is read from the given list, so the list must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal list As ListDefinition)
        Me.m_url = url
        Me.m_listGuid = list.ListId
        Me.ownerList = list
    End Sub

    ''' <summary>
    ''' Needs no setup: the collection grows one view at a time in OnCollect, so the expected total
    ''' is not used.
    ''' </summary>
    Public Sub OnPrepareCollect(total As Integer) Implements IListCollectSink.OnPrepareCollect

    End Sub

    ''' <summary>
    ''' Called when all list views has been collected.
    ''' </summary>
    Public Sub OnEndCollect() Implements IListCollectSink.OnEndCollect

    End Sub

    ''' <summary>
    ''' Called every time a new list view is collected.
    ''' </summary>
    ''' <param name="result">The result being collected.</param>
    Public Sub OnCollect(ByVal result As CollectResult2) _
        Implements IListCollectSink.OnCollect

        ' Stays Nothing for any result that is neither a ListItemResult nor a ListResult, and such
        ' results are dropped without being logged.
        Dim view As ListView2 = Nothing

        If TypeOf result Is ListItemResult Then

            ' Create and add an item.
            Dim currentView As ListItemResult = CType(result, ListItemResult)
            ' Builds the view from separate name, id, title and base view id values, with the id
            ' passed as a string.
            view = New ListView2(currentView.Name, currentView.Id.ToString(), currentView.Title, ownerList, currentView.BaseViewId)

        ElseIf TypeOf result Is ListResult Then
            Dim currentView As ListResult = CType(result, ListResult)
            ' A ListResult carries a client view object, which ListView2 reads directly.
            view = New ListView2(currentView.ClientView, ownerList)
        End If

        If Not view Is Nothing Then
            ' If several collected views are flagged as default, the last one collected becomes
            ' DefaultView. Views are appended in arrival order, so integer indexes follow the
            ' collection order.
            If view.IsDefault Then
                m_defaultView = view
            End If

            InnerList.Add(view)
        End If

    End Sub

#Region " Properties "

    Private m_url As String
    Public ReadOnly Property Url() As String
        Get
            Return Me.m_url
        End Get
    End Property


    Private m_listGuid As Guid
    Public ReadOnly Property ListGuid() As Guid
        Get
            Return Me.m_listGuid
        End Get
    End Property

    ''' <summary>
    ''' An out-of-range index throws from the inner list. The stored Object is converted to
    ''' ListView2 on return.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As ListView2
        Get
            Return InnerList(index)
        End Get
    End Property
    ''' <summary>
    ''' Title match is case-sensitive and culture-invariant. The first match wins when titles
    ''' repeat, and Nothing is returned when no title matches.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As ListView2
        Get
            Dim view As ListView2 = Nothing

            For Each existingView As ListView2 In InnerList
                If String.Equals(existingView.Title, name, StringComparison.InvariantCulture) Then
                    view = existingView
                    Exit For
                End If
            Next

            Return view
        End Get
    End Property
    ''' <summary>
    ''' Returns the first view whose Id equals the given Guid, or Nothing when none does.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal id As Guid) As ListView2
        Get
            Dim view As ListView2 = Nothing

            For Each existingView As ListView2 In InnerList
                If existingView.Id.Equals(id) Then
                    view = existingView
                    Exit For
                End If
            Next

            Return view
        End Get
    End Property
    ''' <summary>
    ''' Uses the same scan as the Guid indexer but reports only whether a match exists.
    ''' </summary>
    Public Function ContainsGuid(ByVal viewId As Guid) As Boolean
        Dim result As Boolean = False

        For Each view As ListView2 In InnerList
            If view.Id.Equals(viewId) Then
                result = True
                Exit For
            End If
        Next

        Return result
    End Function
    ''' <summary>
    ''' Gets <see cref="ListView2"/> flagged as the default view.
    ''' </summary>
    ''' <value><see cref="ListView2"/> flagged as the default view.</value>
    Public ReadOnly Property DefaultView() As ListView2
        Get
            Return Me.m_defaultView
        End Get
    End Property


    ''' <summary>
    ''' Set only by OnCollect and never cleared, so it is Nothing until a default view is collected.
    ''' </summary>
    Private m_defaultView As ListView2

#End Region
    ''' <summary>
    ''' Finds the view matching the given view by id, or else by title.
    ''' </summary>
    ''' <param name="view">The view to look for.</param>
    ''' <returns>The matching view, or Nothing when there is none.</returns>
    Public Function FindMatch(ByVal view As ListView2) As ListView2
        ' Title and id are set before the Try so the error log has values even when reading the
        ' view fails. If view is Nothing, the log shows an empty title and Guid.Empty.
        Dim viewTitle As String
        Dim viewId As Guid
        Dim match As ListView2 = Nothing

        viewTitle = String.Empty
        viewId = Guid.Empty

        Try
            viewTitle = view.Title
            viewId = view.Id
            ' Id is tried first and title second. For example, a source view with a different Guid
            ' but the title "All Items" still matches a target view titled "All Items".
            match = Me(viewId)

            If match Is Nothing Then
                match = Me(viewTitle)
            End If

        Catch ex As Exception
            ' Any failure is logged, and match is still Nothing at that point, so callers see it
            ' as no match. GetMissingViews then counts the view as missing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.FindMatchOperation(), viewTitle, viewId, ex.Message)
        End Try

        Return match
    End Function
    ''' <summary>
    ''' Returns source views that have no match in the target, by id or title, in source order. An
    ''' empty source gives an empty list. If the source is Nothing, the outer Catch logs the error
    ''' and the empty list created below is returned. If the target is Nothing, each view fails in
    ''' the inner Catch and none is added.
    ''' </summary>
    Public Shared Function GetMissingViews(ByVal sourceViewInfo As ViewCollection2, ByVal targetViewInfo As ViewCollection2) As List(Of ListView2)

        Dim views As List(Of ListView2) = Nothing

        Try

            ' Created first inside the Try so a failure later in the loop still returns a list,
            ' not Nothing.
            views = New List(Of ListView2)

            For Each sView As ListView2 In sourceViewInfo

                Dim tView As ListView2 = Nothing

                Try

                    tView = targetViewInfo.FindMatch(sView)

                    If tView Is Nothing Then
                        views.Add(sView)
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.GetMissingViewsOperation(), MessageStrings.GetMissingViewsMessage(), ex.Message)
                End Try

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.GetMissingViewsOperation(), ex.Message)
        End Try

        Return views
    End Function
    ''' <summary>
    ''' For each view, builds a descriptor and then adds the view to the owner list. Only the
    ''' element from the last add is returned, because each add overwrites the previous one. A
    ''' Nothing or empty list returns Nothing.
    ''' </summary>
    Public Function BuildViewXml(ByVal views As List(Of ListView2)) As XmlElement
        Dim viewDescriptor As ViewDescriptor
        Dim xmlElement As XmlElement = Nothing
        If Not views Is Nothing Then

            Dim status As Boolean = True
            Try
                ' Add views.
                For Each view As ListView2 In views
                    ' Reset for every view, so a failure building one descriptor only skips that
                    ' view's add.
                    status = True
                    Try
                        viewDescriptor = New ViewDescriptor
                        For Each field As FieldDefinition In view.ViewFields
                            viewDescriptor.ViewFields.Add(New ViewLinkFieldSchema(field.Name))
                        Next

                        viewDescriptor.RowLimit.Paged = view.IsPaged
                        viewDescriptor.MakeViewDefault = view.IsDefault
                        viewDescriptor.Type = view.ViewType


                    Catch ex As Exception
                        status = False
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.BuildViewXmlOperation(), ex.Message)
                    Finally
                        ' The add runs in Finally and only when the descriptor was built. An
                        ' exception thrown by the add escapes to the outer Catch, which ends the
                        ' loop for the remaining views.
                        If status Then

                            ' Modes up to 1 send the descriptor to the object model service.
                            ' Higher modes call the client object service with the view and its
                            ' source list, and do not use the descriptor.
                            If (CInt(ownerList.Context.Credentials.SharePointMode) <= 1) Then
                                xmlElement = ownerList.SiteContext.ObjectModelService.addList(ownerList.Context.WebId, ownerList.ListId.ToString(), view.Title, viewDescriptor, ownerList)
                            Else
                                xmlElement = ownerList.SiteContext.ClientObjectService.addView(ownerList.ListId, ownerList, view, view.List)
                            End If

                        End If

                    End Try
                Next

            Catch ex As Exception
                status = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.BuildViewXmlOperation(), ex.Message)
            End Try

        End If
        Return xmlElement
    End Function
    ''' <summary>
    ''' Walks the children of fieldNode recursively and rewrites each FieldRef Name attribute to the
    ''' matching target internal name. Example: source field "Col1" has display name "Due", and the
    ''' target field with display name "Due" is "Col7", so Name becomes "Col7". If the source has no
    ''' "Col1", the name itself is used as the display name. If no target display name matches, the
    ''' name stays unchanged. Errors are logged and the walk stops.
    ''' </summary>
    Friend Sub RemapFieldIds(ByRef fieldNode As XmlNode, ByVal sourceList As ListDefinition, ByVal targetList As ListDefinition)
        Try

            ' Logged on every call, including each recursive call.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.RemapFieldIdsOperation())

            For Each fieldInfoNode As XmlNode In fieldNode.ChildNodes
                If (fieldInfoNode.NodeType = XmlNodeType.Element) Then
                    Dim fieldInfoElement As XmlElement = DirectCast(fieldInfoNode, XmlElement)
                    If String.Equals(fieldInfoElement.Name, MessageStrings.FieldRefElement(), StringComparison.InvariantCultureIgnoreCase) Then
                        ' A missing Name attribute gives an empty string, which then matches no
                        ' field and is written back unchanged.
                        Dim sourceInernalName As String = fieldInfoElement.GetAttribute(MessageStrings.NameAttribute())
                        Dim sourceDisplayName As String = sourceInernalName
                        Dim targetInernalName As String = sourceInernalName
                        For Each sourceFieldInfo As FieldDefinition In sourceList.Fields
                            If String.Equals(sourceInernalName, sourceFieldInfo.Name, StringComparison.InvariantCultureIgnoreCase) Then
                                sourceDisplayName = sourceFieldInfo.DisplayName2
                                Exit For
                            End If
                        Next
                        For Each targetFieldInfo As FieldDefinition In targetList.Fields
                            If String.Equals(sourceDisplayName, targetFieldInfo.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                                targetInernalName = targetFieldInfo.Name
                                Exit For
                            End If
                        Next
                        fieldInfoElement.SetAttribute(MessageStrings.NameAttribute(), targetInernalName)
                    End If
                End If
                ' Recurses into any element with children, FieldRef elements included, so nested
                ' FieldRefs at any depth are remapped.
                If fieldInfoNode.NodeType = XmlNodeType.Element AndAlso fieldInfoNode.HasChildNodes Then
                    RemapFieldIds(fieldInfoNode, sourceList, targetList)
                End If
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.RemapFieldIdsOperation(), ex.Message)
        End Try

    End Sub


#Region "Methods to update missing views GUID"
    ''' <summary>
    ''' Parses the wrapped query XML, remaps FieldRef names found by the FieldRef path, inside Query
    ''' elements and under OrderBy, then strips the wrapper tags. On any exception it logs and
    ''' leaves the function without a Return, so the result is Nothing.
    ''' </summary>
    Friend Function RemapQueryXml(ByVal viewxml As String, ByVal sourceList As ListDefinition, ByVal targetList As ListDefinition) As String

        Try
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.RemapQueryXmlOperation())
            Dim resultXml As String = viewxml
            Dim viewsDocument As New XmlDocument
            ' With no resolver, external DTDs and entities are not fetched while loading.
            viewsDocument.XmlResolver = Nothing
            viewsDocument.LoadXml(viewxml)
            Dim vNs As New XmlNamespaceManager(viewsDocument.NameTable)
            ' Reads the namespace from the xmlns attribute of the document element's first child
            ' and registers it under the prefix used by the namespaced paths. With no child, or a
            ' first child that is not an element, this line throws and the error is caught below.
            If viewsDocument.DocumentElement.ChildNodes(0).Attributes(MessageStrings.XmlnsAttribute()) IsNot Nothing Then
                vNs.AddNamespace(MessageStrings.NamespacePrefix(), viewsDocument.DocumentElement.ChildNodes(0).Attributes(MessageStrings.XmlnsAttribute()).Value)
            End If
            ' The result is enumerated with each node cast to XmlElement, so a match that is not
            ' an element throws and ends the whole remap.
            Dim fields As Object = viewsDocument.SelectNodes(MessageStrings.FieldRefNamespacedPath(), vNs)
            For Each fieldInfoElement As XmlElement In DirectCast(fields, IEnumerable)
                Dim fieldInternalName As String = fieldInfoElement.GetAttribute(MessageStrings.NameAttribute())
                Dim fielddisplayName As String = fieldInternalName
                Dim fieldinternalNameI As String = fieldInternalName
                For Each sourceFieldInfo As FieldDefinition In sourceList.Fields
                    ' Only this pass also compares the HTML-decoded name, so an encoded name such
                    ' as "A&amp;B" matches a source field named "A&B". The OrderBy pass compares
                    ' raw names only.
                    If String.Equals(fieldInternalName, sourceFieldInfo.Name, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(System.Web.HttpUtility.HtmlDecode(fieldInternalName), sourceFieldInfo.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fielddisplayName = sourceFieldInfo.DisplayName2
                        Exit For
                    End If
                Next
                For Each targetFieldInfo As FieldDefinition In targetList.Fields
                    If String.Equals(fielddisplayName, targetFieldInfo.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldinternalNameI = targetFieldInfo.Name
                        Exit For
                    End If
                Next
                fieldInfoElement.SetAttribute(MessageStrings.NameAttribute(), fieldinternalNameI)
            Next

            Dim queryNodes As Object = viewsDocument.SelectNodes(MessageStrings.QueryNamespacedPath(), vNs)
            For Each queryNode As XmlElement In DirectCast(queryNodes, IEnumerable)
                RemapFieldIds(queryNode, sourceList, targetList)
            Next
            Dim orderbyDescendant As Object = viewsDocument.SelectNodes(MessageStrings.OrderByNamespacedPath(), vNs)

            For Each fieldInfoElement As XmlElement In DirectCast(orderbyDescendant, IEnumerable)
                Dim fieldInternalName As String = fieldInfoElement.GetAttribute(MessageStrings.NameAttribute())
                Dim fielddisplayName As String = fieldInternalName
                Dim fieldinternalNameI As String = fieldInternalName
                For Each sourceFieldInfo As FieldDefinition In sourceList.Fields
                    If String.Equals(fieldInternalName, sourceFieldInfo.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fielddisplayName = sourceFieldInfo.DisplayName2
                        Exit For
                    End If
                Next
                For Each targetFieldInfo As FieldDefinition In targetList.Fields
                    If String.Equals(fielddisplayName, targetFieldInfo.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldinternalNameI = targetFieldInfo.Name
                        Exit For
                    End If
                Next
                fieldInfoElement.SetAttribute(MessageStrings.NameAttribute(), fieldinternalNameI)
            Next
            ' Replace removes every occurrence of the wrapper tags, not just the outer pair, and
            ' then trims the surrounding whitespace.
            resultXml = viewsDocument.DocumentElement.OuterXml.Replace(MessageStrings.WrapperStartTag(), "").Replace(MessageStrings.WrapperEndTag(), "").Trim
            Return resultXml
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.RemapQueryXmlOperation(), ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Does the same three passes as RemapQueryXml with paths that have no namespace prefix.
    ''' ConvertToView uses it when the source list's connection mode is 2 or higher. It also returns
    ''' Nothing after logging any failure.
    ''' </summary>
    Friend Function RemapQueryXmlAlt(ByVal viewxml As String, ByVal sourceList As ListDefinition, ByVal targetList As ListDefinition) As String

        Try
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.RemapQueryXmlAltOperation())
            Dim resultXml As String = viewxml
            Dim viewsDocument As New XmlDocument
            viewsDocument.XmlResolver = Nothing
            viewsDocument.LoadXml(viewxml)
            Dim fields As Object = viewsDocument.SelectNodes(MessageStrings.FieldRefPath())
            For Each fieldInfoElement As XmlElement In DirectCast(fields, IEnumerable)
                Dim fieldInternalName As String = fieldInfoElement.GetAttribute(MessageStrings.NameAttribute())
                Dim fielddisplayName As String = fieldInternalName
                Dim fieldinternalNameI As String = fieldInternalName
                For Each sourceFieldInfo As FieldDefinition In sourceList.Fields
                    If String.Equals(fieldInternalName, sourceFieldInfo.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fielddisplayName = sourceFieldInfo.DisplayName2
                        Exit For
                    End If
                Next
                For Each targetFieldInfo As FieldDefinition In targetList.Fields
                    If String.Equals(fielddisplayName, targetFieldInfo.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldinternalNameI = targetFieldInfo.Name
                        Exit For
                    End If
                Next
                fieldInfoElement.SetAttribute(MessageStrings.NameAttribute(), fieldinternalNameI)
            Next

            Dim queryNodes As Object = viewsDocument.SelectNodes(MessageStrings.QueryPath())
            For Each queryNode As XmlElement In DirectCast(queryNodes, IEnumerable)
                RemapFieldIds(queryNode, sourceList, targetList)
            Next
            Dim orderbyDescendant As Object = viewsDocument.SelectNodes(MessageStrings.OrderByPath())

            For Each fieldInfoElement As XmlElement In DirectCast(orderbyDescendant, IEnumerable)
                Dim fieldInternalName As String = fieldInfoElement.GetAttribute(MessageStrings.NameAttribute())
                Dim fielddisplayName As String = fieldInternalName
                Dim fieldinternalNameI As String = fieldInternalName
                For Each sourceFieldInfo As FieldDefinition In sourceList.Fields
                    If String.Equals(fieldInternalName, sourceFieldInfo.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fielddisplayName = sourceFieldInfo.DisplayName2
                        Exit For
                    End If
                Next
                For Each targetFieldInfo As FieldDefinition In targetList.Fields
                    If String.Equals(fielddisplayName, targetFieldInfo.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldinternalNameI = targetFieldInfo.Name
                        Exit For
                    End If
                Next
                fieldInfoElement.SetAttribute(MessageStrings.NameAttribute(), fieldinternalNameI)
            Next
            resultXml = viewsDocument.DocumentElement.OuterXml.Replace(MessageStrings.WrapperStartTag(), "").Replace(MessageStrings.WrapperEndTag(), "").Trim
            Return resultXml
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.RemapQueryXmlAltOperation(), ex.Message)
        End Try

    End Function


#End Region

    ''' <summary>
    ''' Creates a copy of the given view in the owner list and returns it wrapped as a new
    ''' ListView2, or returns Nothing when the add yields no element. The copy is not added to this
    ''' collection.
    ''' </summary>
    Public Function ConvertToView(ByVal view As ListView2) As ListView2
        Dim descriptor As ViewDescriptor = Nothing
        Dim status As Boolean = True
        Dim viewElement As XmlElement = Nothing

        ' Modes up to 1 build a full descriptor for the object model service. Other modes pass the
        ' view directly to the client object service.
        If CInt(ownerList.Context.Credentials.SharePointMode) <= 1 Then

            Try
                Dim str As String

                descriptor = New ViewDescriptor

                For Each field As FieldDefinition In view.ViewFields

                    ' Fields are matched to the owner list by display name. A field with no match
                    ' is skipped and is not logged, and matched fields are added under the owner
                    ' list's internal name.
                    If (ownerList.Fields.FindByDisplayName(field.DisplayName2) IsNot Nothing) Then
                        Dim sourcefield = ownerList.Fields.FindByDisplayName(field.DisplayName2)
                        ' The moderation field is added only when the owner list has moderation
                        ' enabled, so the copy never references a column the target lacks.
                        If String.Equals(sourcefield.Name, MessageStrings.ModerationFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                            If ownerList.EnableModeration Then
                                descriptor.ViewFields.Add(New ViewLinkFieldSchema(sourcefield.Name))
                            End If
                        Else
                            descriptor.ViewFields.Add(New ViewLinkFieldSchema(sourcefield.Name))
                        End If
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.ConvertToViewOperation(), MessageStrings.FieldMappingMessage(), field.DisplayName2, field.Name, sourcefield.DisplayName2, sourcefield.Name)
                    End If

                Next

                Try
                    str = view.Query.Query
                    If (view.List IsNot Nothing) Then
                        ' Wrapping gives the query a single root element for LoadXml. The remap
                        ' functions strip the wrapper again.
                        str = MessageStrings.WrapperStartTag() & view.Query.Query & MessageStrings.WrapperEndTag()

                        ' The remap variant is chosen by the source list's Connection mode, while
                        ' the outer branch uses the owner list's Credentials mode.
                        If CInt(view.List.Context.Connection.SharePointMode) >= 2 Then

                            str = RemapQueryXmlAlt(str, view.List, Me.ownerList)

                        Else

                            str = RemapQueryXml(str, view.List, Me.ownerList)

                        End If
                    End If
                    ' If a remap failed and returned Nothing, Regex.Replace throws
                    ' ArgumentNullException and the Catch falls back to the unmapped query. When
                    ' view.List is Nothing, the raw query still passes through this regex.
                    descriptor.Query = Regex.Replace(str, MessageStrings.UnnecessaryNamespacesPattern(), "")

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.ConvertToViewOperation(), MessageStrings.QueryConversionFailedMessage(), ex.Message)
                    descriptor.Query = view.Query.Query
                End Try

                descriptor.RowLimit.Paged = view.IsPaged
                descriptor.RowLimit.Value = view.RowLimit
                descriptor.MakeViewDefault = view.IsDefault
                descriptor.Type = view.ViewType

                descriptor.Aggregations = view.Aggregations
                descriptor.MobileView = view.IsHidden

            Catch ex As Exception
                status = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.ComponentName(), MessageStrings.ConvertToViewOperation(), ex.Message)
            Finally
                ' The add runs only when the descriptor was fully built. Otherwise viewElement
                ' stays Nothing and the method returns Nothing.
                If status Then
                    viewElement = Me.ownerList.SiteContext.ObjectModelService.addList(Me.ownerList.Context.WebId, Me.ownerList.ListId.ToString(), view.Title, descriptor, Me.ownerList)
                End If
            End Try

        Else
            ' Passes the view and its source list, and no descriptor is built on this path.
            viewElement = Me.ownerList.SiteContext.ClientObjectService.addView(Me.ownerList.ListId, Me.ownerList, view, view.List)
        End If
        If viewElement Is Nothing Then
            Return Nothing
        Else
            ' Wraps the returned element with the owner list, so the result reflects what the
            ' service created, not the source view.
            Return New ListView2(viewElement, Me.ownerList)
        End If

    End Function

End Class

End Namespace
