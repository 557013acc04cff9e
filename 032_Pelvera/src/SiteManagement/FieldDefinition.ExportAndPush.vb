' Adds export, string-shaping, server-push and pending-session work to the field definition.
' ExportFieldsXml builds a plain-text version history for an indexed user-type field by fetching
' two version collections, one for the field and one for the editor field, and pairing their
' entries by position. Shared helpers find, trim and wrap strings using resource-defined
' delimiters, and NormalizeLookupValue reshapes a value according to TypeName. PushToServer sends
' SchemaElement through the SOAP Lists service or the ModernCollector, and TryPushWithRollback
' wraps it with a temporary type and state change. SetPendingSchemaName and SetPendingCopyName
' open CollectionWriter sessions; ResolveFieldReference reads through the schema session, and
' ReleasePendingSessions cancels and closes both.
Imports Pelvera.SharePoint.Remoting.Schema
Imports Microsoft.SharePoint.Client.Taxonomy
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.ListManagement
Imports System.Globalization
Imports Pelvera.SharePoint.Remoting.TaxonomyManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports System.Xml
Imports System.Web.Services.Protocols
Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement
    Partial Public Class FieldDefinition
        Implements System.ICloneable, IRemoteObject, ICopyable(Of FieldDefinition, FieldCreateSchema, FieldCreateSchema)

#Region "Member Variables"

#End Region

#Region "IRemoteObject Implementation"

        ''' <summary>
        ''' Returns an empty string unless TypeName matches the user field type, ignoring case,
        ''' IsIndexed is set, and source is exactly an ItemNode. Otherwise it returns one
        ''' VersionEntryFormat line per version, built from editor, modified date and value, with
        ''' the trailing newline trimmed.
        ''' </summary>
        Public Function ExportFieldsXml(ByVal source As IRemoteObject) As String Implements IRemoteObject.ExportFieldsXml
            Dim result As New System.Text.StringBuilder
            Try
                If String.Equals(TypeName, ResourceStrings.UserFieldType, StringComparison.InvariantCultureIgnoreCase) AndAlso IsIndexed Then

                    ' Compares exact runtime types, so an instance of a class derived from
                    ' ItemNode does not take this branch.
                    If source.GetType = GetType(ItemNode) Then
                        Dim item As ItemNode = CType(source, ItemNode)

                        ' The two collections are fetched separately and then matched only by
                        ' child position, so the Nth version of this field is reported with the
                        ' Nth editor entry.
                        Dim nameNodes As XmlNode = OwnerList.Site.Connection.LegacyCollector.GetVersionCollection(OwnerList.Site.Url, OwnerList.Id, item.Id, Name)
                        Dim editorNodes As XmlNode = OwnerList.Site.Connection.LegacyCollector.GetVersionCollection(OwnerList.Site.Url, OwnerList.Id, item.Id, ResourceStrings.EditorFieldName)
                        Dim index As Integer = 0
                        Dim modified As String
                        Dim nodeName As String
                        For Each versionNode As XmlNode In nameNodes.ChildNodes
                            Try
                                ' The parsed date is turned into a string and parsed again in the
                                ' list's culture. If TryParse fails, it sets parsedDate to
                                ' DateTime.MinValue, overwriting the DateTime.Now default. With
                                ' AssumeUniversal, a date that has no offset is read as UTC.
                                modified = CType(DateParser.ParseDate(versionNode.Attributes(ResourceStrings.ModifiedAttribute).Value, New CultureInfo(OwnerList.CultureName, False)), String)
                                Dim parsedDate As DateTime = DateTime.Now
                                DateTime.TryParse(modified, New CultureInfo(OwnerList.CultureName, False), DateTimeStyles.AssumeUniversal, parsedDate)
                                modified = parsedDate.ToString
                                ' When the version node lacks this attribute, Attributes(Name) is
                                ' Nothing and reading Value throws. The inner catch then logs the
                                ' error and skips only this version.
                                nodeName = IIf(Not versionNode.Attributes(Name).Value Is DBNull.Value, versionNode.Attributes(Name).Value, "")
                                Dim editor As String = String.Empty
                                ' XmlNodeList returns Nothing for an index past its end, so a
                                ' shorter editor collection makes this entry fail and be skipped
                                ' rather than ending the loop.
                                Dim editorNode As XmlNode = editorNodes.ChildNodes(index)
                                editor = IIf(Not editorNode.Attributes(ResourceStrings.EditorFieldName).Value Is DBNull.Value, editorNode.Attributes(ResourceStrings.EditorFieldName).Value, "")
                                editor = ExtractBracketed(editor)
                                Dim line As String = String.Format(ResourceStrings.VersionEntryFormat, editor, modified, nodeName)
                                result.AppendLine(line)
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.VersionEntryError, ex.Message)
                            End Try
                            ' The index advances even when an entry fails, which keeps later field
                            ' versions aligned with their editor entries.
                            index += 1
                        Next

                    ElseIf source.GetType = GetType(ResourceLinkRewriter) Then
                    End If

                End If

            Catch ex As Exception
                ' Failures outside the per-version handler, such as either collection call
                ' throwing, are logged, and the lines gathered so far are still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.ExportFieldsError, ex.Message)
            End Try
            Return result.ToString.Trim
        End Function
        ''' <summary>
        ''' Returns an empty string for null or whitespace input. Otherwise it returns the text
        ''' between the ValueSeparator match and the next ValueTerminator, falling back to the whole
        ''' input. Example: with the separator found at index 3, startIndex becomes 5; a terminator
        ''' at 9 yields Substring(5, 4).
        ''' </summary>
        Private Function ExtractBracketed(ByVal value As String) As String
            Dim result As String = [String].Empty
            If Not [String].IsNullOrWhiteSpace(value) Then
                result = value
                Dim startIndex As Int32 = value.IndexOf(ResourceStrings.ValueSeparator)
                If startIndex > -1 Then
                    ' Always skips two characters from the start of the match, whatever length
                    ' ValueSeparator has.
                    startIndex = startIndex + 2
                    Dim endIndex As Int32 = value.IndexOf(ResourceStrings.ValueTerminator, startIndex)
                    ' A terminator found exactly at startIndex would give an empty span, so this
                    ' case also keeps the whole input.
                    If endIndex > -1 And endIndex > startIndex Then
                        result = value.Substring(startIndex, (endIndex - startIndex))
                    End If
                End If
            End If
            Return result
        End Function

#End Region

#Region "Functions"

        ''' <summary>
        ''' Is Exists
        ''' </summary>
        Public Shared Function TryFindInCollection(ByVal values As Specialized.StringCollection, ByVal value As String, ByRef match As String) As Boolean
            ' The input is trimmed first, and an empty result counts as found without scanning the
            ' collection. Otherwise items are compared trimmed, case-insensitively and in
            ' invariant culture, and the first hit wins. On a miss, match holds the trimmed input
            ' and the result is False. A null value throws at Trim.
            Dim found As Boolean = False
            value = value.Trim
            match = value
            If [String].IsNullOrEmpty(value) Then
                match = value
                found = True
            Else
                Dim item As String
                Dim enumerator As System.Collections.Specialized.StringEnumerator = values.GetEnumerator
                While enumerator.MoveNext
                    item = enumerator.Current
                    If [String].Compare(item.Trim, value, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                        ' match takes the collection's own trimmed spelling, which lets callers
                        ' normalise casing to the stored entry.
                        match = item.Trim
                        found = True
                        Exit While
                    End If
                End While
            End If
            Return found
        End Function

        ''' <summary>
        ''' Returns the text after the first NameSeparator, skipping one character past the match.
        ''' Example: in a trimmed 10-character value with the separator at index 4, it returns
        ''' Substring(5), the last 5 characters. When the separator is absent or the value ends with
        ''' it, the trimmed value comes back whole.
        ''' </summary>
        Public Shared Function TrimToAfterSeparator(ByVal value As String) As String
            value = value.Trim
            If value.Contains(ResourceStrings.NameSeparator) AndAlso Not value.EndsWith(ResourceStrings.NameSeparator) Then
                Return value.Substring(value.IndexOf(ResourceStrings.NameSeparator) + 1)
            Else
                Return value
            End If
        End Function

        ''' <summary>
        ''' Null or empty input gives an empty string. A trimmed value that already both starts with
        ''' DelimiterStart and ends with DelimiterEnd is returned unchanged. Any other value is
        ''' rebuilt as prefix, quoted full value, middle marker, last path segment and end marker.
        ''' </summary>
        Public Shared Function WrapInDelimiters(ByVal value As String) As String
            Dim result As String = String.Empty
            If Not [String].IsNullOrEmpty(value) Then
                result = value.Trim
                Try
                    ' Both ends must match for the value to pass through; a value with only the
                    ' opening marker is wrapped again.
                    If Not (result.StartsWith(ResourceStrings.DelimiterStart, StringComparison.InvariantCultureIgnoreCase) AndAlso result.EndsWith(ResourceStrings.DelimiterEnd, StringComparison.InvariantCultureIgnoreCase)) Then
                        Dim lastPart As String = value.Trim
                        If Not lastPart.EndsWith(ResourceStrings.PathSeparator) Then
                            Dim separatorIndex As Int32 = lastPart.LastIndexOf(ResourceStrings.PathSeparator)
                            If separatorIndex > -1 Then
                                ' Takes everything after the last PathSeparator. Example: a
                                ' 12-character value with its last separator at index 7 gives
                                ' Substring(8, 12 - 7 - 1), the final 4 characters. A value ending
                                ' in the separator keeps its full text as the segment.
                                lastPart = lastPart.Substring(separatorIndex + 1, lastPart.Length - (separatorIndex) - 1)
                            End If
                        End If
                        result = ResourceStrings.DelimiterPrefix & StringFormat.Quotes(value.Trim) & ResourceStrings.DelimiterMiddle & lastPart & ResourceStrings.DelimiterEnd
                    End If
                Catch ex As Exception
                    ' On an exception the trimmed value assigned before the Try is returned.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.WrapDelimitersError, value, ex.Message)
                End Try
            End If
            Return result
        End Function

        ''' <summary>
        ''' Only the start is checked. Any trimmed value not beginning with QuotedStart is quoted
        ''' and surrounded by QuotedPrefix and QuotedSuffix; empty input gives an empty string.
        ''' </summary>
        Public Shared Function WrapQuotedValue(ByVal value As String) As String
            Dim result As String = String.Empty
            If Not [String].IsNullOrEmpty(value) Then
                result = value.Trim
                Try
                    If Not (result.StartsWith(ResourceStrings.QuotedStart, StringComparison.InvariantCultureIgnoreCase)) Then
                        result = ResourceStrings.QuotedPrefix & StringFormat.Quotes(value.Trim) & ResourceStrings.QuotedSuffix
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.WrapQuotedError, value, ex.Message)
                End Try
            End If
            Return result
        End Function

        ''' <summary>
        ''' Chooses the rewrite from TypeName. Types not listed pass the value through unchanged. A
        ''' null value throws inside the Try and is returned as Nothing after logging.
        ''' </summary>
        Public Function NormalizeLookupValue(ByVal value As String) As String
            Dim result As String = value
            Try
                Select Case TypeName
                    Case ResourceStrings.LookupType, ResourceStrings.LookupMultiType, ResourceStrings.TextType, ResourceStrings.NoteType
                        ' Lookup and text values already enclosed in ValueSeparator are left
                        ' alone. A value containing ListSeparator gets ValueSeparator in front and
                        ' ValueSuffix behind. Any other value is unchanged.
                        If value.StartsWith(ResourceStrings.ValueSeparator) AndAlso value.EndsWith(ResourceStrings.ValueSeparator) Then
                            result = value
                        Else
                            If value.IndexOf(ResourceStrings.ListSeparator) >= 0 Then
                                result = ResourceStrings.ValueSeparator & value & ResourceStrings.ValueSuffix
                            Else
                                result = value
                            End If
                        End If
                    ' Choice values lose one leading and one trailing ValueSeparator, and any
                    ' separators left inside are replaced by ListSeparator.
                    Case ResourceStrings.ChoiceType, ResourceStrings.MultiChoiceType
                        If value.Trim.StartsWith(ResourceStrings.ValueSeparator) Then
                            ' TrimStart runs before Substring(2), so leading whitespace is dropped
                            ' along with the first two characters of the separator.
                            value = value.TrimStart().Substring(2)
                        End If
                        If value.Trim.EndsWith(ResourceStrings.ValueSeparator) Then
                            ' Removes two characters at the last occurrence in the untrimmed
                            ' string, so whitespace after that separator stays in the value.
                            value = value.Remove(value.LastIndexOf(ResourceStrings.ValueSeparator), 2)
                        End If
                        If value.Contains(ResourceStrings.ValueSeparator) Then
                            result = value.Replace(ResourceStrings.ValueSeparator, ResourceStrings.ListSeparator)
                        Else
                            result = value
                        End If
                    Case Else
                        result = value
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.NormalizeLookupError, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Does nothing unless the field is eligible for versioning and has a ParentItem. It then
        ''' stores the name and creates a new CollectionWriter on the parent item, which
        ''' ResolveFieldReference later reads.
        ''' </summary>
        Public Sub SetPendingSchemaName(ByVal schemaName As String)
            Try
                If Not Me.IsEligibleForVersioning Then Exit Sub
                If Me.ParentItem IsNot Nothing Then
                    Me.PendingSchemaName = schemaName
                    Me.PendingSession = New CollectionWriter(Me.ParentItem, schemaName)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.SetPendingSchemaError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Needs HasVersionGap. Without it, only a message is logged and the copy fields keep their
        ''' previous values. The copy writer is built on this field itself, not on ParentItem.
        ''' </summary>
        Public Sub SetPendingCopyName(ByVal copyName As String)
            Try
                If Not Me.HasVersionGap Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.SetPendingCopyError, ResourceStrings.NoVersionGapMessage)
                Else
                    Me.PendingCopyName = copyName
                    Me.PendingCopySession = New CollectionWriter(Me, copyName)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.SetPendingCopyError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Always returns Nothing. Each open session has its request cancelled through
        ''' LegacyCollector, then its page writers are closed, then the field is cleared, so a
        ''' repeat call skips it. Both releases share one Try, so if the schema session throws, the
        ''' copy session is not reached.
        ''' </summary>
        Public Function ReleasePendingSessions()
            Dim result = Nothing
            Try
                If Not Me.PendingSession Is Nothing Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.ReleaseSessionsError, ResourceStrings.ReleasingSchemaSession)
                    SiteHelper.LegacyCollector.CancelRequest(Me.PendingSession.RequestId)
                    Me.PendingSession.ClosePageWriters()
                    Me.PendingSession = Nothing
                End If
                If Not Me.PendingCopySession Is Nothing Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.ReleaseSessionsError, ResourceStrings.ReleasingCopySession)
                    SiteHelper.LegacyCollector.CancelRequest(Me.PendingCopySession.RequestId)
                    Me.PendingCopySession.ClosePageWriters()
                    Me.PendingCopySession = Nothing
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.ReleaseSessionsError, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns False when ListContext is Nothing or when any step throws, including a
        ''' non-numeric MajorVersion in CInt. Servers with major version 1 or lower go through the
        ''' SOAP Lists service; all others go through ModernCollector.
        ''' </summary>
        Public Function PushToServer() As Boolean
            Dim pushed As Boolean
            If Not ListContext Is Nothing Then
                Try
                    If CInt(Site.ServerInfo.MajorVersion) <= 1 Then
                        Dim listsService As New Lists
                        listsService.Url = SharePointConnection.BuildServiceUrl(ListContext.Site.Url, SharePointConnection.ManagementType.List)
                        listsService.Credentials = SiteHelper.Credentials
                        SiteHelper.ApplySoapAuthentication(listsService, ListContext.Site.Url)
                        ' The field's XML is wrapped in the fields container so that FieldsXPath
                        ' can select the node that UpdateList expects.
                        Dim fieldsXml As String = ResourceStrings.FieldsXmlStart & SchemaElement.OuterXml & ResourceStrings.FieldsXmlEnd
                        Dim document As New System.Xml.XmlDocument
                        ' With no resolver, LoadXml does not fetch external DTDs or entities
                        ' referenced by the markup.
                        document.XmlResolver = Nothing
                        document.LoadXml(fieldsXml)
                        ' Going by the Lists.UpdateList parameter order, the selected node is
                        ' passed as updateFields, so an existing field is changed; list
                        ' properties, new fields and delete fields are all Nothing.
                        listsService.UpdateList(ListContext.Id.ToString, Nothing, Nothing, document.SelectSingleNode(ResourceStrings.FieldsXPath), Nothing, "")
                        ' Local properties are reloaded from the same SchemaElement that was sent,
                        ' not from a server response.
                        LoadFromSchema(SchemaElement)
                        pushed = True
                    Else
                        ' This branch identifies the field by FieldId2. pushed stays False when
                        ' UpdateField returns False, and the schema is then not reloaded.
                        If SiteHelper.ModernCollector.UpdateField(Site, SchemaElement.OuterXml, FieldId2, ListContext.Id) Then
                            LoadFromSchema(SchemaElement)
                            pushed = True
                        End If
                    End If
                Catch ex As SoapException
                    ' Server-side error details travel in the SOAP fault's Detail element, so its
                    ' text is logged when present in place of the generic message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.PushSoapError, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))
                    pushed = False
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.PushError, ex.Message)
                    pushed = False
                End Try
            End If
            Return pushed
        End Function

        ''' <summary>
        ''' Sets the type attribute to TextType and the state attribute to False, then pushes. Only
        ''' a failed push restores the originals; on success the changed attributes remain in
        ''' SchemaElement.
        ''' </summary>
        Public Function TryPushWithRollback() As Boolean
            Dim result As Boolean
            Try
                Dim originalType As String = SchemaElement.Attributes(ResourceStrings.TypeAttribute).Value
                ' The attribute text is converted implicitly to Boolean. Text that is not a
                ' Boolean, or a missing attribute, throws here before anything is changed, and the
                ' method returns False.
                Dim originalState As Boolean = SchemaElement.Attributes(ResourceStrings.StateAttribute).Value
                SchemaElement.Attributes(ResourceStrings.TypeAttribute).Value = ResourceStrings.TextType
                SchemaElement.Attributes(ResourceStrings.StateAttribute).Value = False
                result = Me.PushToServer()
                If Not result Then
                    SchemaElement.Attributes(ResourceStrings.TypeAttribute).Value = originalType
                    SchemaElement.Attributes(ResourceStrings.StateAttribute).Value = originalState
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.RollbackError, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Clears every listed property: strings to empty, flags to False and FieldId to
        ''' Guid.Empty.
        ''' </summary>
        Private Sub ResetFields()
            Me.FieldTitle = String.Empty
            Me.DefaultValue2 = String.Empty
            Me.ListName = String.Empty
            Me.SourceUrl2 = String.Empty
            Me.FieldName = String.Empty
            Me.FieldType = String.Empty
            Me.Subtype = String.Empty
            Me.MinValue = String.Empty
            Me.MaxValue = String.Empty
            Me.Choices2 = String.Empty
            Me.DefaultChoice = String.Empty
            Me.GroupName = String.Empty
            Me.Formula = String.Empty
            Me.FieldId = Guid.Empty
            Me.Required = False
            Me.[ReadOnly] = False
            Me.Indexed = False
            Me.Hidden = False
            Me.Sealed = False
            Me.Sortable = False
            Me.Vertical = False
            Me.Locked = False
            Me.Filterable = False
            Me.EnforceUnique = False
            Me.AllowMultiple = False
            Me.ShowInForms = False
            Me.ShowInViews = False
            Me.Versioned = False
            Me.DisplayName = String.Empty
            Me.IsCalculated2 = False
            Me.Description = String.Empty
        End Sub

        ''' <summary>
        ''' Splits both strings on ':' and drops empty pieces. Pairs are added by position only when
        ''' both lists have the same nonzero length. Example: "a:b" with "1:2" adds a→1 and b→2,
        ''' while "a:b" with "1" adds nothing. Mappings is created on first use.
        ''' </summary>
        Private Sub AddMappingPairs(ByVal keys As String, ByVal values As String)
            Dim keyParts As String() = Nothing
            Dim valueParts As String() = Nothing
            Try
                If Not String.IsNullOrEmpty(keys) Then
                    keyParts = keys.Split({":"c}, StringSplitOptions.RemoveEmptyEntries)
                End If
                If Not String.IsNullOrEmpty(values) Then
                    valueParts = values.Split({":"c}, StringSplitOptions.RemoveEmptyEntries)
                End If
                If Me.Mappings Is Nothing Then
                    Me.Mappings = New System.Collections.Generic.Dictionary(Of String, String)
                End If
                If (Not keyParts Is Nothing And Not valueParts Is Nothing) AndAlso (keyParts.Length > 0 And keyParts.Length = valueParts.Length) AndAlso keyParts.Length > 0 Then
                    For index As Integer = 0 To keyParts.Length - 1
                        ' Dictionary.Add throws on a key that already exists. The catch logs it,
                        ' keeping the pairs already added and dropping the rest.
                        Me.Mappings.Add(keyParts(index), valueParts(index))
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.MappingError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Splits a width-encoded string into fields. The number after the last WidthSeparator
        ''' gives where the text starts, the space-separated widths come before it, and each width
        ''' counts one extra character that is not kept. Any exception is logged, and the parts
        ''' collected so far are returned.
        ''' </summary>
        Private Function ParseColumnWidths(ByVal encoded As String) As String()
            Dim parts As New System.Collections.Generic.List(Of String)
            Dim decoded As String
            Try
                Dim trimmed As String = encoded.Trim
                ' Positions are measured on the decoded string, so widths and offsets count
                ' unescaped characters.
                decoded = SharePointConnection.SafeUnescapeUrl(trimmed)
                Dim separatorIndex, totalLength, textStart, textLength, width As Integer
                Dim widths As String()
                Dim offset As Integer
                Dim index As Integer
                Dim text As String
                separatorIndex = 0 : totalLength = 0 : textStart = 0
                If decoded.Contains(ResourceStrings.WidthSeparator) Then
                    separatorIndex = decoded.LastIndexOf(ResourceStrings.WidthSeparator) + 1
                End If
                totalLength = decoded.Length
                If totalLength >= separatorIndex Then
                    ' separatorIndex never exceeds the length, so this always parses. With no
                    ' separator present, the whole decoded string must be an integer or the parse
                    ' throws.
                    textStart = Integer.Parse(decoded.Substring(separatorIndex).Trim)
                End If
                Dim widthList As String = String.Empty
                If textStart >= 1 Then
                    widthList = decoded.Substring(0, textStart - 1).Trim
                End If
                widths = widthList.Split(" "c)
                textLength = 0
                If separatorIndex >= 1 AndAlso (separatorIndex - 1) >= textStart Then
                    textLength = (separatorIndex - 1) - textStart
                End If
                ' Example: separator at 20 gives separatorIndex 21; the trailing number 6 gives
                ' textStart 6, a width list of the first 5 characters, and text of length 20 - 6 =
                ' 14 starting at index 6.
                text = decoded.Substring(textStart, textLength).Trim
                offset = 0
                width = 0
                For index = 0 To widths.Length - 1
                    If Not [String].IsNullOrEmpty(widths(index)) Then
                        width = Int32.Parse(widths(index))
                        If width >= 1 Then
                            ' Continuing the example, widths "4 6" take text(0, 3) and text(4, 5),
                            ' with offset moving 0 → 4 → 10. A width of 0 adds nothing but still
                            ' advances offset.
                            parts.Add(text.Substring(offset, width - 1).Trim)
                        End If
                        offset = offset + width
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.ParseWidthsError, ex.Message)
            End Try
            Return parts.ToArray
        End Function

        ''' <summary>
        ''' Works like AddMappingPairs, but both sides come from ParseColumnWidths and keys are
        ''' URL-encoded with HttpUtility.UrlEncode, which turns spaces into '+'. If either parse
        ''' stops early, the lengths can differ and no pairs are added.
        ''' </summary>
        Private Sub AddEncodedMappings(ByVal keys As String, ByVal values As String)
            Dim keyParts As String() = Nothing
            Dim valueParts As String() = Nothing
            Dim index As Int32
            Dim encodedKey As String
            Try
                If Not String.IsNullOrEmpty(keys) Then
                    keyParts = ParseColumnWidths(keys)
                End If
                If Not String.IsNullOrEmpty(values) Then
                    valueParts = ParseColumnWidths(values)
                End If
                If Me.Mappings Is Nothing Then
                    Me.Mappings = New System.Collections.Generic.Dictionary(Of String, String)
                End If
                If (Not keyParts Is Nothing And Not valueParts Is Nothing) AndAlso (keyParts.Length > 0 And keyParts.Length = valueParts.Length) AndAlso keyParts.Length > 0 Then
                    For index = 0 To keyParts.Length - 1
                        If keyParts(index) IsNot Nothing AndAlso valueParts(index) IsNot Nothing Then
                            encodedKey = System.Web.HttpUtility.UrlEncode(keyParts(index).ToString)
                            ' Two keys that encode to the same string make Add throw, so the
                            ' remaining pairs are skipped after logging.
                            Me.Mappings.Add(encodedKey, valueParts(index))
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.MappingError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Looks at the children of the first FieldsTag element and returns the value attribute of
        ''' the first child whose type is the user field type and whose name equals searchName. A
        ''' child without those attributes is logged and skipped. If nothing matches, or no
        ''' FieldsTag element exists, the result is an empty string.
        ''' </summary>
        Private Function FindXmlValueByName(ByVal searchName As String, ByVal element As System.Xml.XmlElement) As String
            Dim result As String = [String].Empty
            Try
                If CType(Site.Connection.SharePointVersion, Short) < 2 Then
                    ' The cast to XmlElement happens in the loop header, outside the inner Try. A
                    ' non-element child such as a comment therefore goes to the outer handler,
                    ' which ends the search.
                    For Each fieldElement As XmlElement In element.GetElementsByTagName(ResourceStrings.FieldsTag)(0)
                        Try
                            Dim typeValue As String = fieldElement.Attributes(ResourceStrings.TypeAttribute).Value
                            Dim nameValue As String = fieldElement.Attributes(ResourceStrings.NameAttribute).Value
                            If ((typeValue = ResourceStrings.UserFieldType) AndAlso (nameValue = searchName)) Then
                                result = fieldElement.Attributes(ResourceStrings.ValueAttribute).Value
                                Exit For
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.FindValueError, ResourceStrings.FindValueContext, ex.Message)
                        End Try
                    Next
                Else
                    For Each fieldElement As XmlElement In element.GetElementsByTagName(ResourceStrings.FieldsTag)(0)
                        Try
                            Dim typeValue As String = fieldElement.Attributes(ResourceStrings.TypeAttribute).Value
                            Dim nameValue As String = fieldElement.Attributes(ResourceStrings.NameAttribute).Value
                            If ((typeValue = ResourceStrings.UserFieldType) AndAlso (nameValue = searchName)) Then
                                result = fieldElement.Attributes(ResourceStrings.ValueAttribute).Value
                                Exit For
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.FindValueError, ResourceStrings.FindValueContext, ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.FindValueError, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns an empty string when the attribute is absent. There is no handler here, so a
        ''' null element throws to the caller.
        ''' </summary>
        Private Function GetAttributeValue(ByVal attributeName As String, ByVal element As System.Xml.XmlElement) As String
            Dim result As String = String.Empty
            If element.HasAttribute(attributeName) Then
                result = element.Attributes(attributeName).Value
            End If
            Return result
        End Function

        Private Function GetBoolAttribute(ByVal attributeName As String, ByVal element As System.Xml.XmlElement) As Boolean
            Dim result As Boolean = False
            Try
                If element.HasAttribute(attributeName) Then
                    Dim text As String = element.Attributes(attributeName).Value
                    ' Boolean.TryParse accepts only "True" or "False", ignoring case and
                    ' surrounding whitespace, so text such as "1" or "yes" reads as False.
                    If Not Boolean.TryParse(text, result) Then result = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource, ResourceStrings.BoolAttributeError, attributeName, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Two outcomes. On the session path the return value is empty and the answer comes back
        ''' through resolved. Otherwise the return value is a formatted reference built from
        ''' DisplayName2 and value, and resolved stays NotFoundValue. The session path needs a
        ''' PendingSession from SetPendingSchemaName whose index exists.
        ''' </summary>
        Public Function ResolveFieldReference(ByVal value As String, ByRef resolved As String) As String
            Dim result As String = String.Empty
            resolved = ResourceStrings.NotFoundValue

            If Me.IsEligibleForVersioning AndAlso Me.PendingSession IsNot Nothing AndAlso Me.PendingSession.IndexExists Then
                resolved = Me.PendingSession.LookupFileValue(value)
                If resolved = ResourceStrings.NotFoundValue Then
                    ' A cache miss starts collection for the value. The result then comes from
                    ' FolderKey if collection finished, otherwise from a second lookup, which may
                    ' again return NotFoundValue.
                    Me.PendingSession.BeginCollect(value)
                    If Me.PendingSession.IsCollected Then
                        resolved = Me.PendingSession.FolderKey
                    Else
                        resolved = Me.PendingSession.LookupFileValue(value)
                    End If
                End If
            Else
                result = ResourceStrings.ReferencePrefix & DisplayName2 & ResourceStrings.ReferenceMiddle & value & ResourceStrings.ReferenceSuffix
            End If
            Return result
        End Function

#End Region

    End Class
End Namespace
