' Turns each collected list item into one or more export records by mapping the configured fields
' onto the values the server returned for that item. The sink properties expose the list URL, path
' and id, plus a view query built in the constructor from the export field map. OnCollect handles
' one delivered item at a time and picks how to read it from the server's version family. When all
' versions are requested it can emit one record per historical version, and it then emits a record
' for the current item. Every record goes through AddRecord to the shared ExportContext, which
' keys it by either the item URL or the list root URL.
Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports App.SharePointSync
Imports SiteManagement
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UI.Utilities
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace FileRenaming
''' <summary>
''' One instance serves one list: the constructor fixes the list URL, path and id, and every record
''' it produces goes to the same ExportContext.
''' </summary>
Public Class ListItemCollector
Implements ICollectListener

    ''' <summary>
    ''' Shared export state: field map, field definitions, version and export options, the site
    ''' client used for lookups, and the record store. OnCollect also writes CurrentListInfo into
    ''' it.
    ''' </summary>
    Private _config As ExportContext
    Private _listUrl As String = String.Empty
    Private _listPath As String = String.Empty
    Private _listGuid As Guid = Guid.Empty

#Region " Private Member for ICollectListener "

    ''' <summary>
    ''' Settings handed out through ViewQuery; built once in the constructor and not changed
    ''' afterwards in this class.
    ''' </summary>
    Private _viewQuery As ConnectionSettings = Nothing
    ''' <summary>
    ''' Item counter that OnPrepareCollect resets to zero at the start of a run.
    ''' </summary>
    Private _currentItemNum As Integer = 0
    Private _versionCount As Integer = 0
    ''' <summary>
    ''' Accumulates the field references of the view query; its text becomes _viewQuery.Domain.
    ''' </summary>
    Private _strQuery As System.Text.StringBuilder = New System.Text.StringBuilder

#End Region

    ''' <summary>
    ''' Stores the list identity and builds the view query from the export field map, so the query
    ''' names the mapped fields. Each map key is wrapped between the field-reference opening and
    ''' closing resource strings, and the pieces are joined in map order: with keys A, B and C,
    ''' Domain holds three wrapped references in that order. An empty field map leaves Domain as an
    ''' empty string.
    ''' </summary>
    Friend Sub New(ByVal config As ExportContext, ByVal listUrl As String, ByVal listPath As String, ByVal listId As Guid)
        _config = config
        _listUrl = listUrl
        _listPath = listPath
        _listGuid = listId
        _strQuery = New System.Text.StringBuilder
        _viewQuery = New ConnectionSettings

        _viewQuery.SiteUrl = ResourceStrings.ListItemQuery()

        Dim kvj As KeyValuePair(Of String, String)
        For Each kvj In _config.Options.FieldMap

            _strQuery.Append(ResourceStrings.ViewQueryFieldsRef() + kvj.Key + ResourceStrings.FieldRefClosing())

        Next
        _viewQuery.Domain = _strQuery.ToString

        _viewQuery.RetryOnError = False
    End Sub

    ''' <summary>
    ''' Builds the records for one collected item. Records are produced only when list items are
    ''' being collected and traversal is not AllFolders; otherwise the request manager is told to
    ''' collect files only. An exception not caught per field ends work on this item: it is logged,
    ''' version records already added stay, and the current-item record is skipped if it had not
    ''' been added yet.
    ''' </summary>
    Public Sub OnCollect(ByVal result As CollectResult2) Implements IListCollectSink.OnCollect

        Dim data As CollectResultData = CType(result, CollectResultData)
        Dim values As Dictionary(Of FieldDefinition, String)
        Dim itemNode As ItemNode = Nothing
        Dim fileVersions As ItemVersionCollection
        Dim documentVersions As ItemHistoryCollection
        Dim document As ResourceLinkRewriter = Nothing
        Dim versionIndex As Integer
        Dim docVersion As DocumentVersion
        Dim fileVersion As FileVersionInfo
        Dim currentVersion As ItemNode
        Dim kvj As KeyValuePair(Of String, String)
        Dim field As FieldDefinition
        Dim textValue As String
        Dim dateValue As DateTime
        Dim culture As CultureInfo

        fileVersions = Nothing
        documentVersions = Nothing
        ' Set before any lookup, so the context names this item's list even when the item later
        ' fails.
        _config.CurrentListInfo = data.ListInfo

        Try
            ' AllFolders traversal bypasses item records even when CollectListItems is set.
            If _config.CollectListItems And Not (_config.Options.TraversalOption = TraversalOptions.AllFolders) Then

                ' There are three retrieval paths by server family. The 2003 family works from
                ' document info parsed out of the item XML. Families from 2010 up fetch the item
                ' node from the server. Any other family loads the item node from the item XML it
                ' was given.
                If _config.SiteClient.Site.ServerInfo.VersionFamily = SPVersionFamily.SharePoint2003 Then

                    ' Document info built from the raw item XML; its Properties, Metadata,
                    ' Versions and CurrentVersion feed every value in this branch.
                    document = _config.SiteClient.GetDocumentInfo(CType(data.ItemXml, XmlNode))
                    ' History is read only for ItemKind 1 and only when all versions are
                    ' requested. For other kinds documentVersions stays Nothing, and only the
                    ' current-version record is produced.
                    If _config.Options.VersionOption = VersionOptions.AllVersions AndAlso data.ItemKind = 1 Then
                        documentVersions = document.Versions
                    End If

                    ' The version loop needs all three conditions: a history list, IncludeVersions
                    ' set, and the AllVersions option. With IncludeVersions off, the history read
                    ' above is not used.
                    If documentVersions IsNot Nothing AndAlso _config.Options.IncludeVersions AndAlso _config.Options.VersionOption = VersionOptions.AllVersions Then
                        ' versionIndex numbers versions from 1 in enumeration order and supplies
                        ' the version-number field, so the third version yielded gets 3 whatever
                        ' label the server gives it.
                        versionIndex = 0
                        For Each docVersion In documentVersions
                            versionIndex += 1
                            values = New Dictionary(Of FieldDefinition, String)
                            ' For each mapped key, the inner loop looks for the first field
                            ' definition with the same name, and Exit For stops after it. A key
                            ' with no matching field adds nothing, later fields of the same name
                            ' are ignored, and the dictionary holds at most one entry per mapped
                            ' key.
                            For Each kvj In _config.Options.FieldMap
                                For Each field In _config.Options.Fields
                                    If field.Name = kvj.Key Then
                                        ' A failing property read, or an Add of a field already
                                        ' present, is logged and leaves out only that field, so
                                        ' the version record is still added.
                                        Try
                                            If field.Name = ResourceStrings.PrimaryFieldName() Then
                                                values.Add(field, CStr(docVersion.Properties(ResourceStrings.PrimaryPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.FileNameFieldName1() Or field.Name = ResourceStrings.FileNameFieldName2() Or field.Name = ResourceStrings.FileNameFieldName3() Then
                                                values.Add(field, document.FileName)
                                            ElseIf field.Name = ResourceStrings.MetadataFieldName() Then
                                                values.Add(field, CStr(document.Metadata(field.Name)))
                                            ElseIf field.Name = ResourceStrings.ModifiedByFieldName() Then
                                                values.Add(field, CStr(docVersion.Properties(ResourceStrings.ModifiedByPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.AuthorFieldName() Then
                                                values.Add(field, CStr(docVersion.Properties(ResourceStrings.AuthorPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.ModifiedFieldName() OrElse field.Name = ResourceStrings.ModifiedFieldNameAlt() Then
                                                ' Both modified-field names, and further down both
                                                ' created-field names, read the same timestamp
                                                ' property of the version.
                                                values.Add(field, CStr(docVersion.Properties(ResourceStrings.TimeStampPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.VersionNumberFieldName() Then
                                                values.Add(field, CStr(versionIndex))
                                            ElseIf field.Name = ResourceStrings.StatusFieldName() Then
                                                values.Add(field, docVersion.Status)
                                            ElseIf field.Name = ResourceStrings.ItemIdFieldName() Then
                                                values.Add(field, document.ItemId.ToString())
                                            ElseIf field.Name = ResourceStrings.SecondaryFieldName() Then
                                                values.Add(field, CStr(docVersion.Properties(ResourceStrings.SecondaryPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.CreatedFieldNameAlt() OrElse field.Name = ResourceStrings.CreatedFieldName() Then
                                                values.Add(field, CStr(docVersion.Properties(ResourceStrings.TimeStampPropertyKey())))
                                            ElseIf String.Equals(field.TypeName, ResourceStrings.DateTimeTypeName(), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(field.StaticName, ResourceStrings.DateOnlyStaticName(), StringComparison.InvariantCultureIgnoreCase) Then
                                                ' A date-time field whose static name matches the
                                                ' date-only name is parsed with the owning list's
                                                ' culture and rewritten with that culture's short
                                                ' date pattern, so text holding a date and a time
                                                ' keeps only its date part. Text that does not
                                                ' parse, including Nothing, is stored unchanged.
                                                textValue = String.Empty
                                                dateValue = DateTime.MinValue
                                                ' The mapped key is translated to its RPC internal
                                                ' name before the lookup, as in the generic fallback
                                                ' below.
                                                textValue = CStr(docVersion.Properties(RpcText.GetRpcInternalName(kvj.Key)))
                                                ' The list's LocaleId chooses the culture for both
                                                ' parsing and output. An invalid locale id throws
                                                ' here and, inside this per-field try, costs only
                                                ' this field.
                                                culture = New CultureInfo(field.OwnerList.LocaleId)
                                                If DateTime.TryParse(textValue, culture, DateTimeStyles.None, dateValue) Then
                                                    textValue = dateValue.ToString(culture.DateTimeFormat.ShortDatePattern)
                                                End If
                                                values.Add(field, textValue)
                                            Else
                                                values.Add(field, CStr(docVersion.Properties(RpcText.GetRpcInternalName(kvj.Key))))
                                            End If
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSourceCollector(), ResourceStrings.LogMessageFieldError(), ex.Message)
                                        End Try
                                        Exit For
                                    End If
                                Next
                            Next
                            ' One record per version, keyed by that version's own URL or by its
                            ' list root, depending on ExportOption.
                            AddRecord(docVersion.Context.Url, docVersion.Context.List.RootUrl, values)
                        Next
                    End If

                    ' Current-item record, filled from the document's properties for ItemKind 1
                    ' and from its current version otherwise. There is no per-field try here, so
                    ' one failing field sends the whole item to the outer handler and no current
                    ' record is added.
                    values = New Dictionary(Of FieldDefinition, String)
                    If data.ItemKind = 1 Then
                        For Each kvj In _config.Options.FieldMap
                            For Each field In _config.Options.Fields
                                If field.Name = kvj.Key Then
                                    If field.Name = ResourceStrings.PrimaryFieldName() Then
                                        values.Add(field, CStr(document.Properties(ResourceStrings.PrimaryPropertyKey())))
                                    ElseIf field.Name = ResourceStrings.ModifiedByFieldName() Then
                                        values.Add(field, CStr(document.Properties(ResourceStrings.ModifiedByPropertyKey())))
                                    ElseIf field.Name = ResourceStrings.FileNameFieldName1() Or field.Name = ResourceStrings.FileNameFieldName2() Or field.Name = ResourceStrings.FileNameFieldName3() Then
                                        values.Add(field, document.FileName)
                                    ElseIf field.Name = ResourceStrings.MetadataFieldName() Then
                                        values.Add(field, CStr(document.Metadata(field.Name)))
                                    ElseIf field.Name = ResourceStrings.AuthorFieldName() Then
                                        values.Add(field, CStr(document.Properties(ResourceStrings.AuthorPropertyKey())))
                                    ElseIf field.Name = ResourceStrings.ModifiedFieldName() Then
                                        values.Add(field, CStr(document.Properties(ResourceStrings.TimeStampPropertyKey())))
                                    ElseIf field.Name = ResourceStrings.VersionNumberFieldName() Then
                                        ' Every occurrence of the version suffix resource string
                                        ' is removed from the label before it is stored; a Nothing
                                        ' label is stored as Nothing.
                                        textValue = CStr(document.Properties(ResourceStrings.VersionNumberPropertyKey()))
                                        If textValue IsNot Nothing AndAlso textValue.Contains(ResourceStrings.VersionSuffix()) Then
                                            textValue = textValue.Replace(ResourceStrings.VersionSuffix(), "")
                                        End If
                                        values.Add(field, textValue)
                                    ElseIf field.Name = ResourceStrings.ItemIdFieldName() Then
                                        values.Add(field, document.ItemId.ToString())
                                    ElseIf field.Name = ResourceStrings.SecondaryFieldName() Then
                                        values.Add(field, CStr(document.Properties(ResourceStrings.SecondaryPropertyKey())))
                                    ElseIf String.Equals(field.TypeName, ResourceStrings.DateTimeTypeName(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(field.StaticName, ResourceStrings.DateOnlyStaticName(), StringComparison.InvariantCultureIgnoreCase) Then
                                        textValue = String.Empty
                                        dateValue = DateTime.MinValue
                                        ' Date-time fields other than the date-only kind are
                                        ' parsed with the list culture and shifted by the list's
                                        ' TimeZoneOffset in minutes. They are then written with
                                        ' the culture's date-time format, so an offset of -300
                                        ' moves a parsed 14:00 to 09:00. Text that does not parse
                                        ' is kept raw and not shifted.
                                        textValue = CStr(document.Properties(RpcText.GetRpcInternalName(kvj.Key)))
                                        culture = New CultureInfo(field.OwnerList.LocaleId)
                                        If DateTime.TryParse(textValue, culture, DateTimeStyles.None, dateValue) Then
                                            dateValue = dateValue.AddMinutes(field.OwnerList.TimeZoneOffset)
                                            textValue = dateValue.ToString(culture.DateTimeFormat)
                                        End If
                                        values.Add(field, textValue)
                                    Else
                                        values.Add(field, CStr(document.Properties(RpcText.GetRpcInternalName(kvj.Key))))
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                        ' Keyed by the document URL here, and by the current version's URL in the
                        ' other branch.
                        AddRecord(document.Url, document.List.RootUrl, values)
                    Else
                        ' Items other than kind 1 take their values from the current version node.
                        ' Only primary, modified, version-number and date-time fields get special
                        ' handling; everything else is looked up by internal name.
                        currentVersion = document.CurrentVersion
                        For Each kvj In _config.Options.FieldMap
                            For Each field In _config.Options.Fields
                                If field.Name = kvj.Key Then
                                    If field.Name = ResourceStrings.PrimaryFieldName() Then
                                        values.Add(field, CStr(currentVersion.Values(ResourceStrings.PrimaryPropertyKey())))
                                    ElseIf field.Name = ResourceStrings.ModifiedFieldName() Then
                                        values.Add(field, CStr(currentVersion.Values(ResourceStrings.TimeStampPropertyKey())))
                                    ElseIf field.Name = ResourceStrings.VersionNumberFieldName() Then
                                        textValue = CStr(currentVersion.Values(ResourceStrings.VersionNumberPropertyKey()))
                                        If textValue IsNot Nothing AndAlso textValue.Contains(ResourceStrings.VersionSuffix()) Then
                                            textValue = textValue.Replace(ResourceStrings.VersionSuffix(), "")
                                        End If
                                        values.Add(field, textValue)
                                    ElseIf String.Equals(field.TypeName, ResourceStrings.DateTimeTypeName(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(field.StaticName, ResourceStrings.DateOnlyStaticName(), StringComparison.InvariantCultureIgnoreCase) Then
                                        textValue = String.Empty
                                        dateValue = DateTime.MinValue
                                        textValue = CStr(currentVersion.Values(RpcText.GetRpcInternalName(kvj.Key)))
                                        culture = New CultureInfo(field.OwnerList.LocaleId)
                                        If DateTime.TryParse(textValue, culture, DateTimeStyles.None, dateValue) Then
                                            ' Same minute shift and culture formatting as the
                                            ' document branch above.
                                            dateValue = dateValue.AddMinutes(field.OwnerList.TimeZoneOffset)
                                            textValue = dateValue.ToString(culture.DateTimeFormat)
                                        End If
                                        values.Add(field, textValue)
                                    Else
                                        values.Add(field, CStr(currentVersion.Values(RpcText.GetRpcInternalName(kvj.Key))))
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                        AddRecord(document.CurrentVersion.Url, document.List.RootUrl, values)
                    End If

                ElseIf _config.SiteClient.Site.ServerInfo.VersionFamily >= SPVersionFamily.SharePoint2010 Then

                    ' Fetches the item by web URL, list title, list id, file reference and item
                    ' id. CInt throws for an item id outside Integer range, which sends the item
                    ' to the outer handler.
                    itemNode = _config.SiteClient.GetItemNode(data.WebUrl, data.ListTitle, data.ListId, data.FileRef, CInt(data.ItemId))
                    ' Versions are read here for any item kind, as long as all versions are
                    ' requested.
                    If _config.Options.VersionOption = VersionOptions.AllVersions Then
                        fileVersions = itemNode.Versions
                    End If

                    ' As in the 2003 path, version records need the history, IncludeVersions and
                    ' AllVersions together.
                    If fileVersions IsNot Nothing AndAlso _config.Options.IncludeVersions AndAlso _config.Options.VersionOption = VersionOptions.AllVersions Then
                        For Each fileVersion In fileVersions
                            values = New Dictionary(Of FieldDefinition, String)
                            For Each kvj In _config.Options.FieldMap
                                For Each field In _config.Options.Fields
                                    If field.Name = kvj.Key Then
                                        Try
                                            If field.Name = ResourceStrings.PrimaryFieldName() Then
                                                values.Add(field, CStr(fileVersion.Properties(ResourceStrings.PrimaryPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.CreatedFieldName() Then
                                                ' Created is formatted with the culture of the site
                                                ' client's locale, not the owning list's, and Author
                                                ' comes from the version's CreatedBy rather than
                                                ' from a property.
                                                culture = New CultureInfo(_config.SiteClient.LocaleId)
                                                values.Add(field, fileVersion.Created.ToString(culture))
                                            ElseIf field.Name = ResourceStrings.AuthorFieldName() Then
                                                values.Add(field, fileVersion.CreatedBy)
                                            Else
                                                values.Add(field, CStr(fileVersion.Properties(RpcText.GetRpcInternalName(kvj.Key))))
                                            End If
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSourceCollector(), ResourceStrings.LogMessageFieldError(), ex.Message)
                                        End Try
                                        Exit For
                                    End If
                                Next
                            Next
                            AddRecord(fileVersion.Context.Url, fileVersion.Context.List.RootUrl, values)
                        Next
                    End If

                    ' Current-item values in this path are read from itemNode.Values by the mapped
                    ' key itself, without RPC name translation or date reformatting, unlike the
                    ' other two paths.
                    values = New Dictionary(Of FieldDefinition, String)
                    For Each kvj In _config.Options.FieldMap
                        For Each field In _config.Options.Fields
                            If field.Name = kvj.Key Then
                                values.Add(field, CStr(itemNode.Values(kvj.Key)))
                                Exit For
                            End If
                        Next
                    Next
                    AddRecord(itemNode.Url, itemNode.List.RootUrl, values)

                Else

                    ' Builds the node from the item XML already delivered instead of fetching it
                    ' again.
                    itemNode = _config.SiteClient.LoadItemNode(data.ItemXml)
                    If _config.Options.VersionOption = VersionOptions.AllVersions Then
                        fileVersions = itemNode.Versions
                    End If

                    If fileVersions IsNot Nothing AndAlso _config.Options.IncludeVersions AndAlso _config.Options.VersionOption = VersionOptions.AllVersions Then
                        For Each fileVersion In fileVersions
                            values = New Dictionary(Of FieldDefinition, String)
                            For Each kvj In _config.Options.FieldMap
                                For Each field In _config.Options.Fields
                                    If field.Name = kvj.Key Then
                                        Try
                                            If field.Name = ResourceStrings.PrimaryFieldName() Then
                                                values.Add(field, CStr(fileVersion.Properties(ResourceStrings.PrimaryPropertyKey())))
                                            ElseIf field.Name = ResourceStrings.CreatedFieldName() Then
                                                culture = New CultureInfo(_config.SiteClient.LocaleId)
                                                ' Created uses the site locale's date-time format.
                                                ' This path has no Author case, so the author field
                                                ' goes through the property lookup by internal name.
                                                values.Add(field, fileVersion.Created.ToString(culture.DateTimeFormat))
                                            Else
                                                values.Add(field, CStr(fileVersion.Properties(RpcText.GetRpcInternalName(kvj.Key))))
                                            End If
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSourceCollector(), ResourceStrings.LogMessageFieldError(), ex.Message)
                                        End Try
                                        Exit For
                                    End If
                                Next
                            Next
                            AddRecord(fileVersion.Context.Url, fileVersion.Context.List.RootUrl, values)
                        Next
                    End If

                    ' Current-item record: date-time fields other than date-only are parsed with
                    ' the list culture and shifted by TimeZoneOffset minutes, as in the 2003 path.
                    ' All other fields are read by internal name.
                    values = New Dictionary(Of FieldDefinition, String)
                    For Each kvj In _config.Options.FieldMap
                        For Each field In _config.Options.Fields
                            If field.Name = kvj.Key Then
                                If String.Equals(field.TypeName, ResourceStrings.DateTimeTypeName(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(field.StaticName, ResourceStrings.DateOnlyStaticName(), StringComparison.InvariantCultureIgnoreCase) Then
                                    textValue = String.Empty
                                    dateValue = DateTime.MinValue
                                    textValue = CStr(itemNode.Values(RpcText.GetRpcInternalName(kvj.Key)))
                                    culture = New CultureInfo(field.OwnerList.LocaleId)
                                    If DateTime.TryParse(textValue, culture, DateTimeStyles.None, dateValue) Then
                                        dateValue = dateValue.AddMinutes(field.OwnerList.TimeZoneOffset)
                                        textValue = dateValue.ToString(culture.DateTimeFormat)
                                    End If
                                    values.Add(field, textValue)
                                Else
                                    values.Add(field, CStr(itemNode.Values(RpcText.GetRpcInternalName(kvj.Key))))
                                End If
                                Exit For
                            End If
                        Next
                    Next
                    ' Added after this item's version records.
                    AddRecord(itemNode.Url, itemNode.List.RootUrl, values)

                End If
            Else
                ' No record is built in this case; the request manager is told to collect files
                ' only.
                _config.Processor.RequestMgr.Notify(RequestType.CollectFilesOnly)
            End If

        Catch ex As Exception
            ' Catches anything not handled per field, such as a failed lookup, a Nothing document
            ' or node, or a repeated Add in a current-item loop. The item is skipped after
            ' logging.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSourceCollector(), ResourceStrings.LogMessageCollectError(), ex.Message)
        Finally
            ' The item node is set only in the two item-node paths; in the 2003 path it stays
            ' Nothing and nothing is disposed.
            If (itemNode IsNot Nothing) Then
                itemNode.Dispose()
                itemNode = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is prepared from the announced total.
    ''' </summary>
    Public Sub OnPrepareCollect(ByVal total As Integer) Implements IListCollectSink.OnPrepareCollect
    End Sub

    Public Sub OnEndCollect() Implements IListCollectSink.OnEndCollect
    End Sub

    ''' <summary>
    ''' Picks the record key by ExportOption: AbsoluteURL uses the item or version URL, and BaseURL
    ''' uses the list root URL. Any other option adds no record and logs nothing. Failures while
    ''' adding are logged and swallowed, so the caller goes on with the next version or item.
    ''' </summary>
    Private Sub AddRecord(ByVal path As String, ByVal rootPath As String, ByVal values As Dictionary(Of FieldDefinition, String))

        Try
            If _config.Options.ExportOption = ExportOptions.AbsoluteURL Then
                _config.AddRecord(path, values)
            ElseIf _config.Options.ExportOption = ExportOptions.BaseURL Then
                _config.AddRecord(rootPath, values)
            End If
        Catch ex As Exception
            ' The logged message carries only the exception text, not the path or the field
            ' values.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSourceAddRecord(), ResourceStrings.LogMessageMappingError(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' No work at the end of collection; every record was already handed to the ExportContext
    ''' during OnCollect.
    ''' </summary>
    Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
    End Sub

    Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
    End Sub

    ''' <summary>
    ''' Constant False: this sink never limits collection to folders.
    ''' </summary>
    Public ReadOnly Property CollectFolderOnly As Boolean Implements IListCollectSink.CollectFolderOnly
        Get
            Return False
        End Get

    End Property

    ''' <summary>
    ''' Starts each run with the item counter at zero.
    ''' </summary>
    Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
        _currentItemNum = 0
    End Sub

    ''' <summary>
    ''' Relative path of the list, as given to the constructor.
    ''' </summary>
    Public ReadOnly Property RelativeUrl As String Implements IListCollectSink.RelativeUrl
        Get
            Return _listPath
        End Get
    End Property

    ''' <summary>
    ''' No view id is supplied; the field list is carried by ViewQuery.
    ''' </summary>
    Public ReadOnly Property ViewGuid As System.Guid Implements IListCollectSink.ViewGuid
        Get
            Return Guid.Empty
        End Get
    End Property

    ''' <summary>
    ''' Exposes the settings built in the constructor, whose Domain lists the mapped fields.
    ''' </summary>
    Public ReadOnly Property ViewQuery As ConnectionSettings Implements IListCollectSink.ViewQuery
        Get
            Return _viewQuery
        End Get
    End Property

    Public ReadOnly Property ListGuid As System.Guid Implements IListCollectSink.ListGuid
        Get
            Return _listGuid
        End Get
    End Property

    Public ReadOnly Property Url As String Implements IListCollectSink.Url
        Get
            Return _listUrl
        End Get
    End Property

    ''' <summary>
    ''' Results are requested in data-row form.
    ''' </summary>
    Public ReadOnly Property CollectResultType As RequestResultType Implements IListCollectSink.CollectResultType
        Get
            Return RequestResultType.DataRow
        End Get
    End Property

    ''' <summary>
    ''' Ignored items produce no record and no log entry.
    ''' </summary>
    Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore

    End Sub

End Class
End Namespace
