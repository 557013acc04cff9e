' Reads a list item's version history and passes each version to the item's OnCollect callback as
' an XML element paired with a property Hashtable. EnrichVersions asks the Versions web service
' for the version XML and adds date and editor attributes to its nodes, matching them to the
' LoadVersionCollection result by label. RebuildItemXml and AppendSimpleXml skip the web service
' and build new row XML from the LoadVersionCollection result; RebuildItemXml also merges
' properties from RequestClient.LoadVersionProperties. If the web-service call in EnrichVersions
' fails, a CollectionException is thrown. Other failures shown here are logged, and the version or
' step involved is skipped.
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.Windows.Application.Logging

Namespace App.SharePointSync

    Partial Public Class ListCollector

        ''' <summary>
        ''' Works in two phases. The first fetches the raw version XML and fails hard. The second
        ''' enriches the nodes and delivers them, and it only logs errors. The branch at the
        ''' SharePointVersion check decides where per-version properties come from.
        ''' </summary>
        Friend Sub EnrichVersions(item As IItemCollection)
            Dim versionService As Pelvera.SharePoint.Remoting.VersionManagement.Versions = Nothing
            Dim itemProperties As Hashtable = Nothing
            Dim versionsElement As XmlElement = Nothing
            Dim folderPath As String
            Dim properties As Hashtable
            Dim fieldValues As Dictionary(Of String, FieldValue)
            Dim versionCollection As XmlElement
            Dim versionNodes As XmlNodeList
            Dim versionAttributeName As String
            Dim collectionNodes As XmlNodeList
            Dim collectionElement As XmlElement
            Dim editor As String
            Dim versionNode As XmlElement
            Dim versionLabel As String
            Dim editorName As String
            Dim dateAttribute As XmlAttribute
            Dim editorAttribute As XmlAttribute
            Dim versionMap As Dictionary(Of String, Hashtable)
            Dim itemVersionNodes As XmlNodeList
            Dim labelAttributeName As String
            Dim itemFieldValues As Dictionary(Of String, FieldValue)
            Dim itemVersionCollection As XmlElement
            Dim itemCollectionNodes As XmlNodeList
            Dim itemCollectionElement As XmlElement
            Dim itemEditor As String
            Dim itemVersionNode As XmlElement
            Dim itemVersionLabel As String
            Dim itemEditorName As String
            Dim itemDateAttribute As XmlAttribute
            Dim itemEditorAttribute As XmlAttribute

            Try
                ' Credentials and ApplySoapAuthentication must both be applied before GetVersions
                ' runs, because the request is sent with whatever authentication the proxy holds
                ' at that moment.
                versionService = New Pelvera.SharePoint.Remoting.VersionManagement.Versions()
                versionService.Url = SharePointConnection.BuildServiceUrl(item.Url, SharePointConnection.ManagementType.Version)
                versionService.Credentials = Credentials
                _serviceContext.ApplySoapAuthentication(versionService, item.Url)
                versionsElement = DirectCast(versionService.GetVersions(item.RelativeUrl), XmlElement)
            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), soapEx.Message, soapEx.Detail.InnerText, item.Url, item.RelativeUrl, item.ServerRelativeUrl, item.ItemID)
                ' Wrapping the error and rethrowing ends the method before the second phase, so no
                ' version reaches OnCollect when the service call fails. The Finally still
                ' disposes the proxy.
                Throw New CollectionException(ResourceStrings.LogMessages.VersionRetrievalFailed(), soapEx)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ex.Message, item.Url, item.RelativeUrl, item.ServerRelativeUrl, item.ItemID)
                Throw New CollectionException(ResourceStrings.LogMessages.VersionRetrievalFailed(), ex)
            Finally
                ' The proxy is disposed whether or not the call succeeded. The returned XmlElement
                ' is kept in versionsElement and is still used after disposal.
                If versionService IsNot Nothing Then
                    versionService.Dispose()
                    versionService = Nothing
                End If
            End Try

            Try
                ' A Nothing result from GetVersions skips all enrichment, and the item receives no
                ' versions.
                If versionsElement IsNot Nothing Then
                    ' Builds the item's folder path relative to its list. For example, with
                    ' ServerRelativeUrl "/sites/a" and a parent folder of "/sites/a/Docs/Sub", the
                    ' prefix strip leaves "/Docs/Sub". If PathSeparator is "/", dropping one
                    ' character then gives "Docs/Sub". Only the LoadVersionProperties branch below
                    ' uses it.
                    folderPath = SharePointConnection.GetParentFolder(item.RelativeUrl)
                    If folderPath.StartsWith(item.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        folderPath = folderPath.Substring(item.ServerRelativeUrl.Length)
                    End If
                    ' Substring(1) removes exactly one character, so this relies on PathSeparator
                    ' being one character long.
                    If folderPath.StartsWith(ResourceStrings.LogMessages.PathSeparator(), StringComparison.InvariantCultureIgnoreCase) Then
                        folderPath = folderPath.Substring(1)
                    End If

                    ' In this branch every node shares one empty Hashtable. The other branch
                    ' fetches a separate property Hashtable for each version label.
                    If _serviceContext.SharePointVersion >= 2 Then
                        versionNodes = versionsElement.GetElementsByTagName(ResourceStrings.LogMessages.VersionTag())
                        versionAttributeName = ResourceStrings.LogMessages.VersionAttribute()
                        ' This single instance is passed in every CollectResult of this branch.
                        ' Nothing in this method adds entries to it.
                        properties = New Hashtable()
                        fieldValues = Nothing
                        versionCollection = Nothing
                        ' The inner Try keeps a LoadVersionCollection failure from stopping
                        ' delivery. The nodes are then passed on without date or editor changes.
                        Try
                            versionCollection = LoadVersionCollection(item.Url, item.ListGuid, item.ItemID, ResourceStrings.LogMessages.VersionLabelField())
                            If versionCollection IsNot Nothing Then
                                collectionNodes = versionCollection.GetElementsByTagName(ResourceStrings.LogMessages.VersionElement())
                                ' The label lookup is built only when both sources report the same
                                ' number of versions. For example, 5 service nodes against 4
                                ' collection elements leaves fieldValues as Nothing, and every
                                ' node is delivered unchanged.
                                If versionNodes.Count = collectionNodes.Count Then
                                    fieldValues = New Dictionary(Of String, FieldValue)()
                                    For Each collectionElement In collectionNodes
                                        editor = String.Empty
                                        Try
                                            If collectionElement.HasAttribute(ResourceStrings.LogMessages.EditorAttribute()) Then
                                                editor = collectionElement.Attributes(ResourceStrings.LogMessages.EditorAttribute()).Value
                                                ' ExtractSegment narrows the raw editor attribute.
                                                ' If reading or narrowing it throws, the editor
                                                ' falls back to an empty string for that version
                                                ' only.
                                                editor = ExtractSegment(editor)
                                            End If
                                        Catch ex As Exception
                                            editor = String.Empty
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ResourceStrings.LogMessages.EditorParseFailed(), editor, ex.Message)
                                        End Try
                                        ' Dictionary.Add throws on a duplicate label, and the
                                        ' lookup throws when the label or modified attribute is
                                        ' missing. Either exception jumps to the catch below with
                                        ' fieldValues already partly filled, so versions added
                                        ' before the failure are still enriched.
                                        fieldValues.Add(collectionElement.Attributes(ResourceStrings.LogMessages.VersionLabelField()).Value, New FieldValue(editor, collectionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value))
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ResourceStrings.LogMessages.VersionCollectionFailed(), ex.Message)
                        End Try

                        ' Every service node is attempted. A node without the label attribute or
                        ' without a lookup match is still passed to OnCollect unchanged. If any
                        ' step throws, the error is logged and that node is skipped, because
                        ' OnCollect sits inside the same Try.
                        For Each versionNode In versionNodes
                            Try
                                If versionNode.HasAttribute(versionAttributeName) Then
                                    versionLabel = versionNode.Attributes(versionAttributeName).Value
                                    ' The service marks the current version's label, and the
                                    ' collection does not. Stripping the marker makes, for
                                    ' example, marker-plus-"3.0" match the key "3.0".
                                    versionLabel = versionLabel.Replace(ResourceStrings.LogMessages.CurrentVersionMarker(), String.Empty)
                                    If fieldValues IsNot Nothing AndAlso fieldValues.ContainsKey(versionLabel) Then
                                        ' The modified value from the collection replaces an
                                        ' existing date attribute or is appended as a new one. The
                                        ' attribute is created from OwnerDocument because an
                                        ' XmlAttribute can only join nodes of the document that
                                        ' created it.
                                        If versionNode.HasAttribute(ResourceStrings.LogMessages.VersionDateAttribute()) Then
                                            versionNode.Attributes(ResourceStrings.LogMessages.VersionDateAttribute()).Value = fieldValues(versionLabel).Value
                                        Else
                                            dateAttribute = versionNode.OwnerDocument.CreateAttribute(ResourceStrings.LogMessages.VersionDateAttribute())
                                            dateAttribute.Value = fieldValues(versionLabel).Value
                                            versionNode.Attributes.Append(dateAttribute)
                                        End If
                                        editorName = fieldValues(versionLabel).Name
                                        ' An editor from the collection takes priority. The shared
                                        ' properties table is consulted only when that editor is
                                        ' blank or whitespace.
                                        If String.IsNullOrWhiteSpace(editorName) AndAlso properties IsNot Nothing AndAlso properties.ContainsKey(ResourceStrings.LogMessages.EditorKey()) Then
                                            editorName = SharePointConnection.StripTrailingSegment(CStr(properties(ResourceStrings.LogMessages.EditorKey())))
                                        End If
                                        ' Same replace-or-append rule as the date, so an existing
                                        ' editor attribute is overwritten even with an empty
                                        ' string.
                                        If versionNode.HasAttribute(ResourceStrings.LogMessages.VersionEditorAttribute()) Then
                                            versionNode.Attributes(ResourceStrings.LogMessages.VersionEditorAttribute()).Value = editorName
                                        Else
                                            editorAttribute = versionNode.OwnerDocument.CreateAttribute(ResourceStrings.LogMessages.VersionEditorAttribute())
                                            editorAttribute.Value = editorName
                                            versionNode.Attributes.Append(editorAttribute)
                                        End If
                                    End If
                                End If
                                item.OnCollect(New CollectResult(versionNode, properties))
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ResourceStrings.LogMessages.VersionUpdateFailed(), item.Url, item.ServerRelativeUrl, item.RelativeUrl, ex.Message)
                            End Try
                        Next
                        versionNodes = Nothing
                    Else
                        ' The empty dictionary is replaced at once by the LoadVersionProperties
                        ' result. That call gets the version labels read from the service XML. If
                        ' it returns Nothing, the Count check throws, the outer catch logs it, and
                        ' no version is delivered.
                        versionMap = New Dictionary(Of String, Hashtable)()
                        versionMap = _serviceContext.RequestClient.LoadVersionProperties(item.Url, item.ListGuid.ToString(), CStr(item.ItemID), folderPath, CollectAttributeValues(versionsElement, ResourceStrings.LogMessages.VersionTag(), ResourceStrings.LogMessages.VersionAttribute()))
                        itemVersionNodes = versionsElement.GetElementsByTagName(ResourceStrings.LogMessages.VersionTag())
                        labelAttributeName = ResourceStrings.LogMessages.VersionAttribute()
                        ' Unlike the other branch, a count mismatch here delivers nothing and logs
                        ' nothing. All nodes are passed on only when the property map has exactly
                        ' one entry per service node.
                        If versionMap.Count = itemVersionNodes.Count Then
                            itemFieldValues = Nothing
                            itemVersionCollection = Nothing
                            ' This builds the same label-to-FieldValue lookup as the other branch,
                            ' with the same count rule and the same partial-fill behaviour if an
                            ' Add fails.
                            Try
                                itemVersionCollection = LoadVersionCollection(item.Url, item.ListGuid, item.ItemID, ResourceStrings.LogMessages.VersionLabelField())
                                If itemVersionCollection IsNot Nothing Then
                                    itemCollectionNodes = itemVersionCollection.GetElementsByTagName(ResourceStrings.LogMessages.VersionElement())
                                    If itemVersionNodes.Count = itemCollectionNodes.Count Then
                                        itemFieldValues = New Dictionary(Of String, FieldValue)()
                                        For Each itemCollectionElement In itemCollectionNodes
                                            itemEditor = String.Empty
                                            Try
                                                If itemCollectionElement.HasAttribute(ResourceStrings.LogMessages.EditorAttribute()) Then
                                                    itemEditor = itemCollectionElement.Attributes(ResourceStrings.LogMessages.EditorAttribute()).Value
                                                    itemEditor = ExtractSegment(itemEditor)
                                                End If
                                            Catch ex As Exception
                                                itemEditor = String.Empty
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ResourceStrings.LogMessages.EditorParseFailed(), itemEditor, ex.Message)
                                            End Try
                                            itemFieldValues.Add(itemCollectionElement.Attributes(ResourceStrings.LogMessages.VersionLabelField()).Value, New FieldValue(itemEditor, itemCollectionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value))
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ResourceStrings.LogMessages.VersionCollectionFailed(), ex.Message)
                            End Try

                            For Each itemVersionNode In itemVersionNodes
                                itemProperties = Nothing
                                Try
                                    If itemVersionNode.HasAttribute(labelAttributeName) Then
                                        itemVersionLabel = itemVersionNode.Attributes(labelAttributeName).Value
                                        ' itemProperties is reset per node. A label that
                                        ' neither starts with the current-version marker nor is
                                        ' found in versionMap gets Nothing.
                                        If itemVersionLabel.StartsWith(ResourceStrings.LogMessages.CurrentVersionMarker()) Then
                                            itemProperties = Nothing
                                        ElseIf versionMap.ContainsKey(ResourceStrings.LogMessages.VersionKeyPrefix() & itemVersionLabel) Then
                                            itemProperties = versionMap(ResourceStrings.LogMessages.VersionKeyPrefix() & itemVersionLabel)
                                            ' This changes the Hashtable stored in versionMap by
                                            ' adding the raw label. Hashtable.Add throws if the
                                            ' key already exists, which skips the node. That would
                                            ' happen if the map returned by LoadVersionProperties
                                            ' already held a VersionLabelField entry.
                                            itemProperties.Add(ResourceStrings.LogMessages.VersionLabelField(), itemVersionLabel)
                                        End If
                                        ' The versionMap lookup above uses the label as the
                                        ' service reported it. The marker is removed only for the
                                        ' lookup in the collection data.
                                        itemVersionLabel = itemVersionLabel.Replace(ResourceStrings.LogMessages.CurrentVersionMarker(), String.Empty)
                                        If itemFieldValues IsNot Nothing AndAlso itemFieldValues.ContainsKey(itemVersionLabel) Then
                                            If itemVersionNode.HasAttribute(ResourceStrings.LogMessages.VersionDateAttribute()) Then
                                                itemVersionNode.Attributes(ResourceStrings.LogMessages.VersionDateAttribute()).Value = itemFieldValues(itemVersionLabel).Value
                                            Else
                                                itemDateAttribute = itemVersionNode.OwnerDocument.CreateAttribute(ResourceStrings.LogMessages.VersionDateAttribute())
                                                itemDateAttribute.Value = itemFieldValues(itemVersionLabel).Value
                                                itemVersionNode.Attributes.Append(itemDateAttribute)
                                            End If
                                            itemEditorName = itemFieldValues(itemVersionLabel).Name
                                            ' The fallback editor comes from this version's own
                                            ' property table. A current-version node, whose
                                            ' itemProperties is Nothing, keeps a blank editor when
                                            ' the collection has none.
                                            If String.IsNullOrWhiteSpace(itemEditorName) AndAlso itemProperties IsNot Nothing AndAlso itemProperties.ContainsKey(ResourceStrings.LogMessages.EditorKey()) Then
                                                itemEditorName = SharePointConnection.StripTrailingSegment(CStr(itemProperties(ResourceStrings.LogMessages.EditorKey())))
                                            End If
                                            If itemVersionNode.HasAttribute(ResourceStrings.LogMessages.VersionEditorAttribute()) Then
                                                itemVersionNode.Attributes(ResourceStrings.LogMessages.VersionEditorAttribute()).Value = itemEditorName
                                            Else
                                                itemEditorAttribute = itemVersionNode.OwnerDocument.CreateAttribute(ResourceStrings.LogMessages.VersionEditorAttribute())
                                                itemEditorAttribute.Value = itemEditorName
                                                itemVersionNode.Attributes.Append(itemEditorAttribute)
                                            End If
                                        End If
                                    End If
                                    ' itemProperties may be Nothing here, for the current version
                                    ' or a label missing from versionMap, and CollectResult
                                    ' receives it as is.
                                    item.OnCollect(New CollectResult(itemVersionNode, itemProperties))
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), ResourceStrings.LogMessages.VersionUpdateFailed(), item.Url, item.ServerRelativeUrl, item.RelativeUrl, ex.Message)
                                End Try
                            Next
                            itemVersionNodes = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception
                ' The outer catch only logs, so a failure in the second phase never reaches the
                ' caller. Versions already delivered stay delivered.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.EnrichVersionsLog(), item.Url, item.ServerRelativeUrl, item.RelativeUrl, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns, in document order, the value of attributeName on each descendant element named
        ''' tagName. Elements without the attribute add nothing, so the list can be shorter than the
        ''' node count. With no matches the result is an empty list, not Nothing.
        ''' </summary>
        Private Function CollectAttributeValues(element As XmlElement, tagName As String, attributeName As String) As List(Of String)
            Dim values As List(Of String)
            Dim nodes As XmlNodeList = element.GetElementsByTagName(tagName)
            values = New List(Of String)()
            Dim node As XmlElement
            For Each node In nodes
                Try
                    If node.HasAttribute(attributeName) Then
                        values.Add(node.Attributes(attributeName).Value)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.CollectAttributeValuesLog(), ex.Message)
                End Try
            Next
            Return values
        End Function

        ''' <summary>
        ''' Collects distinct, non-empty name attributes from the children of the element's fields
        ''' child, skipping children marked hidden. For example, children named A, B (hidden
        ''' "TRUE"), A and "" give the list ["A"]. The indexer element(name) returns the first child
        ''' element with that name, or Nothing.
        ''' </summary>
        Private Function CollectChildValues(element As XmlElement) As List(Of String)
            Dim values As List(Of String)
            Dim fieldsElement As XmlElement = Nothing
            Dim child As XmlElement
            Dim value As String
            values = New List(Of String)()
            Try
                If element.ChildNodes.Count > 0 Then
                    fieldsElement = element(ResourceStrings.LogMessages.FieldsElement())
                    If fieldsElement IsNot Nothing Then
                        For Each child In fieldsElement.ChildNodes
                            Try
                                ' A hidden attribute that is missing or cannot be parsed counts as
                                ' not hidden, because ReadBooleanAttribute returns False in those
                                ' cases.
                                If Not ReadBooleanAttribute(ResourceStrings.LogMessages.HiddenAttribute(), child) Then
                                    value = ReadAttributeValue(ResourceStrings.LogMessages.NameAttribute(), child)
                                    ' List.Contains keeps the first occurrence of each name and
                                    ' keeps its order. The check is case-sensitive, so "Title" and
                                    ' "title" are both kept.
                                    If Not String.IsNullOrEmpty(value) AndAlso Not values.Contains(value) Then
                                        values.Add(value)
                                    End If
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.CollectChildValuesLog(), ResourceStrings.LogMessages.ChildValueFailed(), ex.Message)
                            End Try
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ChildValuesSource(), ResourceStrings.LogMessages.CollectChildValuesLog(), ResourceStrings.LogMessages.ChildValuesFailed(), ex.Message)
            Finally
                fieldsElement = Nothing
            End Try
            Return values
        End Function

        ''' <summary>
        ''' Returns True only when the attribute exists and Boolean.TryParse accepts it. TryParse
        ''' ignores case and surrounding whitespace, so " TRUE " gives True, while "1" or "yes" give
        ''' False.
        ''' </summary>
        Private Function ReadBooleanAttribute(attributeName As String, element As XmlElement) As Boolean
            Dim result As Boolean = False
            Try
                If element.HasAttribute(attributeName) Then
                    Dim value As String = element.Attributes(attributeName).Value
                    If Not Boolean.TryParse(value, result) Then
                        result = False
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.BooleanAttributeSource(), ResourceStrings.LogMessages.ReadBooleanAttributeLog(), attributeName, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns an empty string when the attribute is absent. It has no Try, so errors go to the
        ''' caller's handler.
        ''' </summary>
        Private Function ReadAttributeValue(attributeName As String, element As XmlElement) As String
            Dim value As String = String.Empty
            If element.HasAttribute(attributeName) Then
                value = element.Attributes(attributeName).Value
            End If
            Return value
        End Function

        ''' <summary>
        ''' Builds a fresh row element for each version from LoadVersionCollection and the
        ''' LoadVersionProperties map, without calling the Versions service. If
        ''' LoadVersionCollection fails, the error is logged, versionCollection stays Nothing, and
        ''' nothing is delivered.
        ''' </summary>
        Friend Sub RebuildItemXml(item As IItemCollection)
            Dim document As XmlDocument
            Dim versionCollection As XmlElement = Nothing
            document = New XmlDocument()
            Try
                versionCollection = LoadVersionCollection(item.Url, item.ListGuid, item.ItemID, ResourceStrings.LogMessages.VersionLabelField())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.RebuildItemXmlLog(), ex.Message)
            End Try

            Dim properties As Hashtable
            Dim modified As DateTime
            Dim versionLabel As String
            Dim versionNodes As XmlNodeList
            Dim versionMap As Dictionary(Of String, Hashtable)
            Dim folderPath As String
            Dim rowElement As XmlElement
            Dim rowsElement As XmlElement
            Dim index As Integer
            Dim versionElement As XmlElement
            Dim editor As String
            Dim author As String
            Dim modifiedText As String
            Dim versionKeyName As String
            Try
                If versionCollection IsNot Nothing Then
                    modified = DateTime.Now
                    versionLabel = String.Empty
                    ' A collection with fewer than two child nodes produces no rows. ChildNodes
                    ' counts every child node, not only version elements.
                    If versionCollection.ChildNodes.Count > 1 Then
                        folderPath = SharePointConnection.GetParentFolder(item.RelativeUrl)
                        If folderPath.StartsWith(item.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase) Then
                            folderPath = folderPath.Substring(item.ServerRelativeUrl.Length)
                        End If
                        If folderPath.StartsWith(ResourceStrings.LogMessages.PathSeparator(), StringComparison.InvariantCultureIgnoreCase) Then
                            folderPath = folderPath.Substring(1)
                        End If
                        versionMap = New Dictionary(Of String, Hashtable)()
                        ' Here the labels passed to LoadVersionProperties come from the
                        ' collection's version elements. The EnrichVersions branch uses the
                        ' service XML's tag and attribute instead.
                        versionMap = _serviceContext.RequestClient.LoadVersionProperties(item.Url, item.ListGuid.ToString(), CStr(item.ItemID), folderPath, CollectAttributeValues(versionCollection, ResourceStrings.LogMessages.VersionElement(), ResourceStrings.LogMessages.VersionLabelField()))
                        versionNodes = versionCollection.GetElementsByTagName(ResourceStrings.LogMessages.VersionElement())
                        ' A count mismatch is logged and no version is delivered. For example, 4
                        ' version elements against a map of 3 entries produces no rows.
                        If versionMap.Count = versionNodes.Count Then
                            ' rowsElement belongs to the loaded document but is never attached to
                            ' it. It only serves as a container for parsing each row through
                            ' InnerXml.
                            document.LoadXml(ResourceStrings.LogMessages.VersionDocumentXml())
                            rowsElement = document.CreateElement(ResourceStrings.LogMessages.RowsElement())
                            rowElement = document.CreateElement(ResourceStrings.LogMessages.RowElement())
                            ' Goes from the last element to the first, including index 0, so
                            ' OnCollect receives versions in reverse document order.
                            For index = versionNodes.Count - 1 To 0 Step -1
                                versionElement = Nothing
                                Try
                                    versionElement = DirectCast(versionNodes(index), XmlElement)
                                    If versionElement IsNot Nothing Then
                                        ' If ParseDate throws on the modified attribute, the catch
                                        ' logs the error and the version is skipped before any row
                                        ' is built.
                                        modified = DateParser.ParseDate(versionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value, System.Globalization.CultureInfo.InvariantCulture)
                                        ' A missing label attribute makes Attributes(...) return
                                        ' Nothing. The resulting exception skips this version.
                                        versionLabel = CStr(IIf(Not (versionElement.Attributes(ResourceStrings.LogMessages.VersionLabelField()).Value Is DBNull.Value), versionElement.Attributes(ResourceStrings.LogMessages.VersionLabelField()).Value, ""))
                                        ' The current local time, formatted with DateFormat,
                                        ' becomes the default row date. It is replaced only when
                                        ' the map entry already carries a ModifiedKey value.
                                        modifiedText = DateTime.Now.ToString(ResourceStrings.LogMessages.DateFormat())
                                        versionKeyName = ResourceStrings.LogMessages.VersionKeyPrefix() & versionLabel
                                        ' This reuses the Hashtable stored in versionMap, so the
                                        ' changes below are visible through the map. A Nothing
                                        ' entry or a missing key gets a new, empty table.
                                        If versionMap.ContainsKey(versionKeyName) Then
                                            properties = versionMap(versionKeyName)
                                            If properties Is Nothing Then
                                                properties = New Hashtable()
                                            ElseIf properties.ContainsKey(ResourceStrings.LogMessages.ModifiedKey()) Then
                                                modifiedText = CStr(properties(ResourceStrings.LogMessages.ModifiedKey()))
                                            End If
                                        Else
                                            properties = New Hashtable()
                                        End If
                                        ' Indexer assignment overwrites existing keys instead of
                                        ' throwing the way Add does. ModifiedKey is replaced with
                                        ' the raw attribute value only after its earlier value has
                                        ' been read into modifiedText.
                                        properties(ResourceStrings.LogMessages.VersionLabelField()) = versionLabel
                                        properties(ResourceStrings.LogMessages.VersionKey()) = versionLabel
                                        properties(ResourceStrings.LogMessages.ModifiedKey()) = versionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value
                                        editor = String.Empty
                                        If properties.ContainsKey(ResourceStrings.LogMessages.EditorKey()) Then
                                            ' StripLeadingSegment is applied to editor and author
                                            ' here, while EnrichVersions uses StripTrailingSegment
                                            ' for its editor fallback.
                                            editor = SharePointConnection.StripLeadingSegment(CStr(properties(ResourceStrings.LogMessages.EditorKey())))
                                        End If
                                        author = String.Empty
                                        If properties.ContainsKey(ResourceStrings.LogMessages.AuthorKey()) Then
                                            author = SharePointConnection.StripLeadingSegment(CStr(properties(ResourceStrings.LogMessages.AuthorKey())))
                                        End If
                                        ' The format arguments are: label, modifiedText, escaped
                                        ' editor, raw modified attribute, escaped author.
                                        ' SecurityElement.Escape turns characters such as & and <
                                        ' in names into entities so the InnerXml parse succeeds.
                                        ' Setting InnerXml replaces the previous row, so
                                        ' FirstChild is always the row just built.
                                        rowsElement.InnerXml = String.Format(ResourceStrings.LogMessages.VersionRowFormat(), versionLabel, modifiedText, System.Security.SecurityElement.Escape(editor), versionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value, System.Security.SecurityElement.Escape(author))
                                        item.OnCollect(New CollectResult(DirectCast(rowsElement.FirstChild, XmlElement), properties))
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.RebuildItemXmlLog(), ex.Message)
                                    ' A per-version failure is logged and the loop moves on to the
                                    ' next lower index.
                                    modified = DateTime.UtcNow
                                Finally
                                    versionElement = Nothing
                                End Try
                            Next
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.RebuildItemXmlLog(), ResourceStrings.LogMessages.VersionCountMismatch(), item.Url, item.RelativeUrl, item.ServerRelativeUrl)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.RebuildItemXmlLog(), ex.Message)
            Finally
                document = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Similar to RebuildItemXml, but without LoadVersionProperties and without a count check.
        ''' Each row carries only the label and the modified value, and its Hashtable is built from
        ''' this version's attributes alone.
        ''' </summary>
        Friend Sub AppendSimpleXml(item As IItemCollection)
            Dim document As XmlDocument
            Dim versionCollection As XmlElement = Nothing
            document = New XmlDocument()
            Try
                versionCollection = LoadVersionCollection(item.Url, item.ListGuid, item.ItemID, ResourceStrings.LogMessages.VersionLabelField())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.AppendSimpleXmlLog(), ex.Message)
            End Try
            Try
                If versionCollection IsNot Nothing Then
                    Dim properties As Hashtable
                    Dim modified As DateTime = DateTime.Now
                    Dim versionLabel As String = String.Empty
                    ' As in RebuildItemXml, fewer than two child nodes in the collection produce
                    ' nothing.
                    If versionCollection.ChildNodes.Count > 1 Then
                        Dim versionNodes As XmlNodeList = versionCollection.GetElementsByTagName(ResourceStrings.LogMessages.VersionElement())
                        document.LoadXml(ResourceStrings.LogMessages.VersionDocumentXml())
                        Dim rowElement As XmlElement
                        Dim rowsElement As XmlElement = document.CreateElement(ResourceStrings.LogMessages.RowsElement())
                        rowElement = document.CreateElement(ResourceStrings.LogMessages.RowElement())
                        ' The loop stops at index 1, so the element at index 0 is never delivered.
                        ' For example, 4 version elements deliver indices 3, 2 and 1, in that
                        ' order.
                        For index As Integer = versionNodes.Count - 1 To 1 Step -1
                            Dim versionElement As XmlElement = Nothing
                            Try
                                versionElement = DirectCast(versionNodes(index), XmlElement)
                                If versionElement IsNot Nothing Then
                                    ' As in RebuildItemXml, a modified value that ParseDate
                                    ' rejects skips this version through the catch below.
                                    modified = DateParser.ParseDate(versionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value, System.Globalization.CultureInfo.InvariantCulture)
                                    versionLabel = CStr(IIf(Not (versionElement.Attributes(ResourceStrings.LogMessages.VersionLabelField()).Value Is DBNull.Value), versionElement.Attributes(ResourceStrings.LogMessages.VersionLabelField()).Value, ""))
                                    ' A fresh table per version means the two Add calls cannot hit
                                    ' duplicate keys.
                                    properties = New Hashtable()
                                    properties.Add(ResourceStrings.LogMessages.ModifiedKey(), versionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value)
                                    properties.Add(ResourceStrings.LogMessages.VersionKey(), versionLabel)
                                    ' SimpleVersionRowFormat takes the label and the raw modified
                                    ' attribute. Assigning InnerXml replaces the previous row, so
                                    ' FirstChild is the row for this version.
                                    rowsElement.InnerXml = String.Format(ResourceStrings.LogMessages.SimpleVersionRowFormat(), versionLabel, versionElement.Attributes(ResourceStrings.LogMessages.ModifiedAttribute()).Value)
                                    item.OnCollect(New CollectResult(DirectCast(rowsElement.FirstChild, XmlElement), properties))
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.AppendSimpleXmlLog(), ex.Message)
                                modified = DateTime.UtcNow
                            Finally
                                versionElement = Nothing
                            End Try
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.LogSource(), ResourceStrings.LogMessages.AppendSimpleXmlLog(), ex.Message)
            Finally
                document = Nothing
            End Try
        End Sub

    End Class

End Namespace
