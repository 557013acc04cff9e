' Copies list view settings between SharePoint lists and finds the SharePoint web that owns a URL,
' all through the client object model. The two CAML mapping functions rewrite field names in a
' query so that each source internal name becomes the destination field that has the same display
' name. UpdateViewAndGetSchema calls them: it wraps the query, picks the mapper by server version
' family, then sends the query, view fields, aggregations, paging and scope in one update. The
' other view helpers open their own client context, fetch a view by id and either change, delete
' or read its schema. ResolveWebUrl calls LoadWeb and, when loading fails, shortens the URL and
' tries again until a web loads.
Imports System.Xml
Imports System.Web
Imports System.Text.RegularExpressions
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.SharePoint.Remoting
Imports SiteManagement


Namespace App.SharePointSync
Partial Public Class ContentSynchronizer


#Region " Private Members "


    Friend Function MapCamlFieldNames(ByVal str As String, ByVal SRFieldSc As ListDefinition, ByVal DRFieldSc As ListDefinition) As String
        Try
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.MapFieldNamesOperation)

            Dim ViewSchema As String = str

            Dim xDoc As New XmlDocument()
            ' With no resolver, loading the text never fetches external DTDs or entities.
            xDoc.XmlResolver = Nothing

            xDoc.LoadXml(str)

            Dim xnm As XmlNamespaceManager
            xnm = New XmlNamespaceManager(xDoc.NameTable)

            ' The namespace is read only from the first child of the root element and is
            ' registered only when that attribute exists; the prefixed XPath queries below depend
            ' on it.
            If (Not xDoc.DocumentElement.ChildNodes(0).Attributes(ResourceStrings.LogMessages.NamespaceAttribute) Is Nothing) Then
                xnm.AddNamespace(ResourceStrings.LogMessages.NamespacePrefix, xDoc.DocumentElement.ChildNodes(0).Attributes(ResourceStrings.LogMessages.NamespaceAttribute).Value)
            End If

            Dim colFields As Object = xDoc.SelectNodes(ResourceStrings.LogMessages.PrefixedFieldXPath, xnm)

            ' Each Field element is mapped by display name. The source list finds the display name
            ' of the internal name, and the destination field with that display name supplies the
            ' new name. Example: source "Status_x0020_A" has display "Status", and the destination
            ' field shown as "Status" is named "Status0", so the attribute becomes "Status0". If
            ' either lookup fails, the original name is kept.
            For Each child As XmlElement In colFields
                Dim fieldInternal As String = child.GetAttribute(ResourceStrings.LogMessages.NameAttribute)
                Dim fieldDisplayTemp As String = fieldInternal
                Dim overSiteFieldName As String = fieldInternal

                For Each rd As FieldDefinition In SRFieldSc.Fields
                    ' Matches are case-insensitive, and the HTML-decoded form of the attribute is
                    ' also tried. Only Field elements get this second check; the FieldRef loop
                    ' below does not.
                    If [String].Equals(fieldInternal, rd.Name, StringComparison.InvariantCultureIgnoreCase) OrElse [String].Equals([HttpUtility].HtmlDecode(fieldInternal), rd.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldDisplayTemp = rd.DisplayName2
                        Exit For
                    End If
                Next

                For Each rd1 As FieldDefinition In DRFieldSc.Fields
                    If DRFieldSc.TemplateType = 301 Then
                        If [String].Equals(fieldDisplayTemp, ResourceStrings.LogMessages.PostFieldDisplayName, StringComparison.InvariantCultureIgnoreCase) Then
                            If (Not [String].Equals(fieldDisplayTemp, rd1.DisplayName2, StringComparison.InvariantCultureIgnoreCase)) OrElse [String].Equals(ResourceStrings.LogMessages.ExcludedPostFieldName, rd1.Name, StringComparison.InvariantCultureIgnoreCase) Then
                                Continue For
                            End If

                            overSiteFieldName = rd1.Name
                            Exit For
                        End If
                    End If

                    If [String].Equals(fieldDisplayTemp, rd1.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        overSiteFieldName = rd1.Name
                        Exit For
                    End If
                Next
                child.SetAttribute(ResourceStrings.LogMessages.NameAttribute, overSiteFieldName)
            Next
            ' Calculated elements go through RemapFieldAttributes with the same source and
            ' destination definitions.
            Dim colCalculated As Object = xDoc.SelectNodes(ResourceStrings.LogMessages.PrefixedCalculatedXPath, xnm)
            For Each child As XmlElement In colCalculated
                Call RemapFieldAttributes(child, SRFieldSc, DRFieldSc)
            Next

            ' FieldRef elements use the same two-step lookup and the same template 301 rule, but
            ' compare only the raw attribute with no HTML decoding.
            Dim colFieldRef As Object = xDoc.SelectNodes(ResourceStrings.LogMessages.PrefixedFieldRefXPath, xnm)
            For Each child As XmlElement In colFieldRef
                Dim fieldInternal As String = child.GetAttribute(ResourceStrings.LogMessages.NameAttribute)
                Dim fieldDisplayTemp As String = fieldInternal
                Dim overSiteFieldName As String = fieldInternal

                For Each rd As FieldDefinition In SRFieldSc.Fields
                    If [String].Equals(fieldInternal, rd.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldDisplayTemp = rd.DisplayName2
                        Exit For
                    End If
                Next

                For Each rd1 As FieldDefinition In DRFieldSc.Fields
                    If DRFieldSc.TemplateType = 301 Then
                        If [String].Equals(fieldDisplayTemp, ResourceStrings.LogMessages.PostFieldDisplayName, StringComparison.InvariantCultureIgnoreCase) Then
                            If (Not [String].Equals(fieldDisplayTemp, rd1.DisplayName2, StringComparison.InvariantCultureIgnoreCase)) OrElse [String].Equals(ResourceStrings.LogMessages.ExcludedPostFieldName, rd1.Name, StringComparison.InvariantCultureIgnoreCase) Then
                                Continue For
                            End If

                            overSiteFieldName = rd1.Name
                            Exit For
                        End If
                    End If

                    If [String].Equals(fieldDisplayTemp, rd1.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        overSiteFieldName = rd1.Name
                        Exit For
                    End If
                Next
                child.SetAttribute(ResourceStrings.LogMessages.NameAttribute, overSiteFieldName)
            Next

            ' The wrapper text that the caller added is stripped from the serialized root, and the
            ' result is trimmed, so the caller gets the bare query back.
            ViewSchema = xDoc.DocumentElement.OuterXml.Replace(ResourceStrings.LogMessages.QueryWrapperStart, "").Replace(ResourceStrings.LogMessages.QueryWrapperEnd, "").Trim

            Return ViewSchema
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.MapFieldNamesOperation, ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Maps the query for servers whose version family is above 1. The XPaths are unprefixed, so no
    ''' namespace manager is built. There is also no template 301 rule and no HTML-decoded
    ''' comparison. Failures are logged and return Nothing, as in MapCamlFieldNames.
    ''' </summary>
    Friend Function MapCamlFieldNamesBack(ByVal str As String, ByVal SRFieldSc As ListDefinition, ByVal DRFieldSc As ListDefinition) As String
        Try
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.MapFieldNamesOperation)

            Dim ViewSchema As String = str

            Dim xDoc As New XmlDocument()
            xDoc.XmlResolver = Nothing

            xDoc.LoadXml(str)

            Dim colFields As Object = xDoc.SelectNodes(ResourceStrings.LogMessages.FieldXPath)
            For Each child As XmlElement In colFields
                Dim fieldInternal As String = child.GetAttribute(ResourceStrings.LogMessages.NameAttribute)
                Dim fieldDisplayTemp As String = fieldInternal
                Dim overSiteFieldName As String = fieldInternal

                For Each rd As FieldDefinition In SRFieldSc.Fields
                    If [String].Equals(fieldInternal, rd.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldDisplayTemp = rd.DisplayName2
                        Exit For
                    End If
                Next

                ' The first destination field whose display name matches case-insensitively
                ' supplies the name; if none matches, the attribute keeps its original value.
                For Each rd1 As FieldDefinition In DRFieldSc.Fields
                    If [String].Equals(fieldDisplayTemp, rd1.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        overSiteFieldName = rd1.Name
                        Exit For
                    End If
                Next
                child.SetAttribute(ResourceStrings.LogMessages.NameAttribute, overSiteFieldName)
            Next
            Dim colCalculated As Object = xDoc.SelectNodes(ResourceStrings.LogMessages.CalculatedXPath)

            For Each child As XmlElement In colCalculated
                Call RemapFieldAttributes(child, SRFieldSc, DRFieldSc)
            Next

            Dim colFieldRef As Object = xDoc.SelectNodes(ResourceStrings.LogMessages.FieldRefXPath)
            For Each child As XmlElement In colFieldRef
                Dim fieldInternal As String = child.GetAttribute(ResourceStrings.LogMessages.NameAttribute)
                Dim fieldDisplayTemp As String = fieldInternal
                Dim overSiteFieldName As String = fieldInternal

                For Each rd As FieldDefinition In SRFieldSc.Fields
                    If [String].Equals(fieldInternal, rd.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        fieldDisplayTemp = rd.DisplayName2
                        Exit For
                    End If
                Next

                For Each rd1 As FieldDefinition In DRFieldSc.Fields
                    If [String].Equals(fieldDisplayTemp, rd1.DisplayName2, StringComparison.InvariantCultureIgnoreCase) Then
                        overSiteFieldName = rd1.Name
                        Exit For
                    End If
                Next
                child.SetAttribute(ResourceStrings.LogMessages.NameAttribute, overSiteFieldName)
            Next


            ViewSchema = xDoc.DocumentElement.OuterXml.Replace(ResourceStrings.LogMessages.QueryWrapperStart, "").Replace(ResourceStrings.LogMessages.QueryWrapperEnd, "").Trim

            Return ViewSchema
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.MapFieldNamesOperation, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies the settings of ViewResult onto the existing view ViewId in the list
    ''' listProperty.ListId and returns the root of the view's HtmlSchemaXml. It returns Nothing if
    ''' loading, parsing the id, the final update or schema parsing throws. Failures in query
    ''' mapping or view field mapping are logged only, and the update still goes ahead.
    ''' </summary>
    Friend Function UpdateViewAndGetSchema(ByVal listProperty As ListDefinition, ByVal SiteResultInland As SharePointWeb, ByVal ViewResult As ListView2, ByVal ViewId As String, ByVal DestinationFieldResult As ListDefinition, Optional ByVal IsAggregateVal As Boolean = False) As XmlElement
        Dim nde As XmlElement = Nothing
        Dim viewTypeVal As ViewType

        Using clientContext1 As ClientContext = SiteResultInland.Connection.GetClientContext(SiteResultInland.SiteUrl)
            Try
                Dim spList As List = clientContext1.Web.Lists.GetById(listProperty.ListId)

                Dim spView As View = spList.Views.GetById(Guid.Parse(ViewId))

                clientContext1.Load(spView)
                clientContext1.Load(spView.ViewFields)
                clientContext1.ExecuteQuery()

                Try
                    Dim ViewQueryVal As String = ViewResult.Query.Text()

                    ' Field names are mapped only when destination definitions are supplied.
                    ' Otherwise the query text is sent unchanged, apart from the regex cleanup.
                    If (DestinationFieldResult IsNot Nothing) Then
                        ViewQueryVal = ResourceStrings.LogMessages.QueryWrapperStart() & ViewResult.Query.Text & ResourceStrings.LogMessages.QueryWrapperEnd()
                        ' A version family above 1 uses the unprefixed mapper and lower families
                        ' use the namespace-aware one. Both receive DestinationFieldResult as the
                        ' source and ViewResult.List as the destination of the name lookup.
                        If (CInt(DestinationFieldResult.Context.Version.Family) > 1) Then
                            ViewQueryVal = MapCamlFieldNamesBack(ViewQueryVal, DestinationFieldResult, ViewResult.List)
                        Else
                            ViewQueryVal = MapCamlFieldNames(ViewQueryVal, DestinationFieldResult, ViewResult.List)
                        End If
                    End If
                    ' A mapper returns Nothing on failure. The exception that Regex.Replace then
                    ' throws sends control to the fallback below, which restores the raw query
                    ' text.
                    spView.ViewQuery = Regex.Replace(ViewQueryVal, ResourceStrings.LogMessages.ViewQueryCleanupPattern, "")
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.UpdateViewOperation, ResourceStrings.LogMessages.ViewQueryError(), ex.Message)
                    spView.ViewQuery = ViewResult.Query.Text
                End Try

                Try
                    If (DestinationFieldResult IsNot Nothing) Then
                        ' The current field names are copied into a local list so that repeated
                        ' entries in ViewResult.Messages are added only once, because the loaded
                        ' ViewFields collection is not re-queried.
                        Dim viewFieldColl As New List(Of String)
                        For Each vcf As String In spView.ViewFields
                            viewFieldColl.Add(vcf)
                        Next

                        Dim icField As String = [String].Empty
                        Dim dstField As String = String.Empty
                        ' Each name in ViewResult.Messages is treated as a source field. Its
                        ' display name comes from DestinationFieldResult, and it is added only
                        ' when ViewResult.List also has a field with that display name.
                        For Each srcField As String In ViewResult.Messages
                            dstField = String.Empty
                            For Each rd As FieldDefinition In DestinationFieldResult.Fields
                                If [String].Equals(rd.Name, srcField, StringComparison.InvariantCultureIgnoreCase) Then
                                    dstField = rd.DisplayName2
                                    Exit For
                                End If
                            Next
                            If (ViewResult.List.Fields.FindByDisplayName(dstField) IsNot Nothing) Then
                                ' For the SharePoint2003 family, two legacy field names are
                                ' swapped for their replacements before the lookup.
                                If (DestinationFieldResult.Context.Version.Family = SPVersionFamily.SharePoint2003) Then
                                    If ([String].Equals(srcField, ResourceStrings.LogMessages.LegacyFieldName1, StringComparison.InvariantCultureIgnoreCase)) Then
                                        srcField = ResourceStrings.LogMessages.LegacyFieldReplacement1()
                                    ElseIf ([String].Equals(srcField, ResourceStrings.LogMessages.LegacyFieldName2, StringComparison.InvariantCultureIgnoreCase)) Then
                                        srcField = ResourceStrings.LogMessages.LegacyFieldReplacement2()
                                    End If
                                End If
                                ' FindField resolves the field in the target list from the display
                                ' name and the source name, and its internal name is what goes
                                ' into the view. Any exception here ends the loop, but field names
                                ' added before it stay queued for the update.
                                icField = listProperty.Fields.FindField(dstField, srcField).Name
                                If (Not viewFieldColl.Contains(icField)) Then
                                    spView.ViewFields.Add(icField)
                                    viewFieldColl.Add(icField)
                                End If
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.UpdateViewOperation, ResourceStrings.LogMessages.ViewFieldsError(), ex.Message)
                End Try

                ' Aggregations are copied only when requested and non-empty; in every other case
                ' they are cleared.
                If (IsAggregateVal) Then
                    If ((ViewResult.Aggregations IsNot Nothing) AndAlso (Not [String].IsNullOrEmpty(ViewResult.Aggregations))) Then
                        spView.Aggregations = ViewResult.Aggregations
                    Else
                        spView.Aggregations = Nothing
                    End If
                Else
                    spView.Aggregations = Nothing
                End If
                ' Convert.ToUInt32 throws for a negative or out-of-range RowLimit, which ends in
                ' the outer Catch and returns Nothing.
                spView.RowLimit = System.Convert.ToUInt32(ViewResult.RowLimit)
                spView.Paged = ViewResult.IsPaged
                If (ViewResult.ViewType IsNot Nothing) Then
                    ' Parsing ignores case. A string that names no ViewType member throws and
                    ' returns Nothing through the outer Catch.
                    viewTypeVal = DirectCast(System.Enum.Parse(GetType([ViewType]), ViewResult.ViewType, True), [ViewType])
                End If
                ' The two mobile flags are set only for non-personal views of type Html, Calendar
                ' or Recurrence.
                If (Not ViewResult.IsPersonalOnly And (viewTypeVal = [ViewType].Html Or viewTypeVal = [ViewType].Calendar Or viewTypeVal = [ViewType].Recurrence)) Then
                    spView.MobileDefaultView = ViewResult.IsLocked
                    spView.MobileView = ViewResult.IsHidden
                End If

                ' Scope is changed only when IsReadOnly is True; otherwise the server's existing
                ' scope is kept.
                If (ViewResult.IsReadOnly = True) Then
                    spView.Scope = ViewScope.Recursive
                End If
                ' All queued changes, including the added view fields, reach the server in this
                ' single ExecuteQuery.
                spView.Update()
                clientContext1.ExecuteQuery()

                Dim schemaDoc As New XmlDocument()
                schemaDoc.XmlResolver = Nothing
                schemaDoc.LoadXml(spView.HtmlSchemaXml)
                nde = schemaDoc.DocumentElement
                Return nde
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.UpdateViewOperation, ex.Message)
                Return Nothing
            End Try
        End Using
        Return nde
    End Function

    ''' <summary>
    ''' Replaces only the query of an existing view, commits it and returns the root of the view's
    ''' HtmlSchemaXml. It returns Nothing after logging if loading, the update or parsing fails.
    ''' </summary>
    Friend Function SetViewQueryAndGetSchema(ByVal listId As System.Guid, ByVal SiteResommon As SharePointWeb, ByVal ViewQuery As String, ByVal ViewId As String, Optional ByVal latestWebLevelSettings As Boolean = False) As XmlElement
        Dim nde As XmlElement = Nothing

        Using clientContext1 As ClientContext = SiteResommon.Connection.GetClientContext(SiteResommon.SiteUrl)
            Try
                Dim spList As List = clientContext1.Web.Lists.GetById(listId)

                Dim spView As View = spList.Views.GetById(Guid.Parse(ViewId))

                ' The view is loaded before its query is set, so a missing list or view id fails
                ' here, before any change is queued.
                clientContext1.Load(spView)
                clientContext1.ExecuteQuery()

                Try
                    spView.ViewQuery = ViewQuery
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.SetViewQueryOperation, ResourceStrings.LogMessages.ViewQueryError(), ex.Message)
                    spView.ViewQuery = ViewQuery
                End Try


                spView.Update()
                clientContext1.ExecuteQuery()

                Dim schemaDoc As New XmlDocument()
                schemaDoc.XmlResolver = Nothing
                schemaDoc.LoadXml(spView.HtmlSchemaXml)
                nde = schemaDoc.DocumentElement
                Return nde
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.UpdateViewOperation, ex.Message)
                Return Nothing
            End Try
        End Using
        Return nde
    End Function

    ''' <summary>
    ''' Returns True only after the delete has been committed. A malformed id makes Guid.Parse
    ''' throw, and that case, like a missing view or any server error, is logged and returns False.
    ''' </summary>
    Friend Function DeleteView(ByVal SiteResommon As SharePointWeb, ByVal ListId As System.Guid, ByVal viewId As String) As Boolean
        Dim returnValue As Boolean = False
        Using clientContext1 As ClientContext = SiteResommon.Connection.GetClientContext(SiteResommon.SiteUrl)
            Try
                Dim spList As List = clientContext1.Web.Lists.GetById(ListId)
                Dim spView As View = spList.Views.GetById(Guid.Parse(viewId))

                ' The view is loaded first so that a view that does not exist is reported by this
                ' round trip; the delete itself is sent by the second ExecuteQuery.
                clientContext1.Load(spView)
                clientContext1.ExecuteQuery()

                spView.DeleteObject()

                clientContext1.ExecuteQuery()

                returnValue = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.DeleteViewOperation, ex.Message)
                returnValue = False
            End Try
        End Using
        Return returnValue
    End Function

    ''' <summary>
    ''' Reads a view's HtmlSchemaXml and returns its root element. Any failure, including a
    ''' malformed view id, is logged and returns Nothing.
    ''' </summary>
    Friend Function GetViewSchema(ByVal SiteResommon As SharePointWeb, ByVal ListId As System.Guid, ByVal viewId As String) As XmlElement
        Using clientContext1 As ClientContext = SiteResommon.Connection.GetClientContext(SiteResommon.SiteUrl)
            Try
                Dim spList As List = clientContext1.Web.Lists.GetById(ListId)
                Dim spView As View = spList.Views.GetById(Guid.Parse(viewId))

                clientContext1.Load(spView)
                clientContext1.ExecuteQuery()

                Dim viewSchema As New XmlDocument()
                viewSchema.XmlResolver = Nothing
                viewSchema.LoadXml(spView.HtmlSchemaXml)
                Return viewSchema.DocumentElement
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.GetViewSchemaOperation, ex.Message)
            End Try
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the web for a URL that may point below a web, such as a list or folder path. It tries
    ''' the full URL first, and on failure drops the part from the last separator onward and calls
    ''' itself again. Each level checks for cancellation before and after loading, and a
    ''' cancellation returns Nothing instead of throwing.
    ''' </summary>
    Friend Function ResolveWebUrl(ByVal webUrl As String, ByVal ProcessStatusUpdaterVal As ProcessStatusUpdater) As SharePointWeb
        Dim lastError As Exception = Nothing
        Dim resolvedWeb As SharePointWeb = Nothing
        Try
            ' Every occurrence of the removal token is stripped before the first attempt, so the
            ' shortened URLs in the recursive calls no longer contain it.
            If (webUrl.Contains(ResourceStrings.LogMessages.UrlTokenToRemove)) Then
                webUrl = webUrl.Replace(ResourceStrings.LogMessages.UrlTokenToRemove, "")
            End If
            If ((ProcessStatusUpdaterVal IsNot Nothing) AndAlso (ProcessStatusUpdaterVal.IsCancelRequested)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CancelComponentName, ResourceStrings.LogMessages.CancelOperation, ResourceStrings.LogMessages.CancelMessage)
                Return Nothing
            End If

            resolvedWeb = LoadWeb(webUrl, ProcessStatusUpdaterVal)

            If ((ProcessStatusUpdaterVal IsNot Nothing) AndAlso (ProcessStatusUpdaterVal.IsCancelRequested)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CancelComponentName, ResourceStrings.LogMessages.CancelOperation, ResourceStrings.LogMessages.CancelMessage)
                Return Nothing
            End If
        Catch er As Exception
            ' The error is kept so that it can be rethrown once the URL can no longer be
            ' shortened.
            lastError = er
        End Try

        If resolvedWeb Is Nothing Then
            ' The URL is shortened only while the last separator sits past index 7. Once it cannot
            ' be shortened, the stored load error is rethrown.
            If (webUrl.LastIndexOf(ResourceStrings.LogMessages.UrlSeparator) > 7) Then
                webUrl = webUrl.Substring(0, webUrl.LastIndexOf(ResourceStrings.LogMessages.UrlSeparator))
                If ((ProcessStatusUpdaterVal IsNot Nothing) AndAlso (ProcessStatusUpdaterVal.IsCancelRequested)) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CancelComponentName, ResourceStrings.LogMessages.CancelOperation, ResourceStrings.LogMessages.CancelMessage)
                    Return Nothing
                End If
                ' Each recursive call repeats the token removal, the cancellation checks and the
                ' load on the shorter URL. Logging happens after it returns, so messages are
                ' written from the shortest URL outward.
                resolvedWeb = ResolveWebUrl(webUrl, ProcessStatusUpdaterVal)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.ResolveWebUrlOperation, CStr(webUrl))
            Else
                Throw lastError
            End If
        End If
        Return resolvedWeb
    End Function
    ''' <summary>
    ''' Loads the web at webUrl and wraps it in a SharePointWeb that shares this class's context
    ''' provider. It returns Nothing when cancelled. Any load error is logged and rethrown as a new
    ''' exception that carries only the original message.
    ''' </summary>
    Friend Function LoadWeb(ByVal webUrl As String, Optional ByVal ProcessStatusUpdaterVal As ProcessStatusUpdater = Nothing) As SharePointWeb

        Dim clientContext1 As ClientContext = _contextProvider.GetClientContext(webUrl)
        Dim spweb As Microsoft.SharePoint.Client.Web = Nothing
        Try
            If ((ProcessStatusUpdaterVal IsNot Nothing) AndAlso (ProcessStatusUpdaterVal.IsCancelRequested)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CancelComponentName, ResourceStrings.LogMessages.CancelOperation, ResourceStrings.LogMessages.CancelMessage)
                ' Exit Try still runs the Finally block, and control then reaches the Return
                ' Nothing at the end of the function.
                Exit Try
            End If

            spweb = clientContext1.Web

            clientContext1.Load(spweb)
            ' HasUniqueRoleAssignments is requested explicitly along with the default properties,
            ' so it can be read after the single ExecuteQuery.
            clientContext1.Load(spweb, Function(w) w.HasUniqueRoleAssignments)
            clientContext1.ExecuteQuery()

            If ((ProcessStatusUpdaterVal IsNot Nothing) AndAlso (ProcessStatusUpdaterVal.IsCancelRequested)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.CancelComponentName, ResourceStrings.LogMessages.CancelOperation, ResourceStrings.LogMessages.CancelMessage)
                Exit Try
            End If

            Dim unescapedUrl As String = webUrl
            unescapedUrl = SharePointConnection.SafeUnescapeUrl(webUrl)

            ' The authority keeps the scheme, host and any port of the unescaped URL. Appending
            ' the loaded web's ServerRelativeUrl gives the web's own address, which can be shorter
            ' than webUrl when webUrl pointed below the web.
            Dim webUri As New Uri(unescapedUrl)
            Dim authority As String = webUri.GetLeftPart(UriPartial.Authority)
            Dim site As New SharePointWeb(spweb, Me._contextProvider, (CStr(authority) + CStr(spweb.ServerRelativeUrl)))

            Return site
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ComponentName, ResourceStrings.LogMessages.LoadWebOperation, ex.Message)

            Throw New Exception(ex.Message)
        Finally
            ' Only the local reference is cleared; the returned SharePointWeb already holds the
            ' web object.
            If (spweb IsNot Nothing) Then
                spweb = Nothing
            End If
        End Try
        Return Nothing
    End Function
#End Region 'Private Members

End Class

End Namespace
