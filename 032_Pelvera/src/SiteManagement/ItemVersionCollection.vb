Imports System.Globalization
Imports System.Xml
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace SiteManagement
    ''' <summary>
    ''' InnerList receives entries only from OnCollect, in the order the collector delivers them;
    ''' SaveSequenceNumbers pairs that order with sequence positions 1, 2, 3 and so on in the
    ''' moderation history, and the other Friend methods rely on each entry's Created, VersionNumber
    ''' and Properties.
    ''' </summary>
    Public Class ItemVersionCollection
        Inherits CollectionBase
        Implements IItemCollection, IDisposable

        ''' <summary>
        ''' Change records for every column and history entry, filled by ProcessColumnsParallel and
        ''' read by BuildVersionRow. It stays Nothing until ProcessColumnsParallel runs; while it is
        ''' Nothing the FieldDefinition overload of ReadFieldVersions records nothing, and
        ''' BuildVersionRow's query throws and returns an empty row.
        ''' </summary>
        Private _changes As List(Of ChangeRecord)
        ''' <summary>
        ''' Internal column names whose history did not return exactly one entry per stored version
        ''' plus the current one. Entries are only ever added, never removed, so the set carries
        ''' over between ProcessColumnsParallel runs; BuildVersionRow treats these columns
        ''' separately when several versions share a Created date.
        ''' </summary>
        Private _partialColumns As New List(Of String)
        ''' <summary>
        ''' The item whose versions this collection holds; every IItemCollection property and every
        ''' history request goes through it, so each of them throws if it is Nothing.
        ''' </summary>
        Private _item As ItemNode
        Private _disposed As Boolean = False
        Private _enabled As Boolean = True
        ''' <summary>
        ''' Lock object that serializes ReadFieldVersions calls from the parallel field loop,
        ''' because _changes and _partialColumns are plain List instances that only one thread at a
        ''' time may write.
        ''' </summary>
        Private _syncRoot As New Object

        ''' <summary>
        ''' Only records the owning item; the list stays empty until the collector calls OnCollect.
        ''' </summary>
        Friend Sub New(item As ItemNode)
            _item = item
        End Sub

        ''' <summary>
        ''' Typed view of InnerList; the cast holds because OnCollect adds only FileVersionInfo
        ''' objects, and an index outside 0 to Count - 1 throws from the underlying ArrayList.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As FileVersionInfo
            Get
                Return CType(InnerList(index), FileVersionInfo)
            End Get
        End Property

        ''' <summary>
        ''' The IItemCollection properties read straight from _item and its owner list on every
        ''' call, with nothing cached, so they report whatever the item holds at that moment.
        ''' </summary>
        Public ReadOnly Property ListGuid As Guid Implements IItemCollection.ListGuid
            Get
                Return _item.OwnerList.ListId
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl As String Implements IItemCollection.ServerRelativeUrl
            Get
                Return _item.OwnerList.ParentFolder
            End Get
        End Property

        Public ReadOnly Property RelativeUrl As String Implements IItemCollection.RelativeUrl
            Get
                Return _item.RelativeUrl
            End Get
        End Property

        ''' <summary>
        ''' The collector's start and end notifications need no work here; versions are added one
        ''' result at a time in OnCollect.
        ''' </summary>
        Public Sub OnPrepareCollect(total As Integer) Implements IItemCollection.OnPrepareCollect
        End Sub

        Public Sub OnEndCollect() Implements IItemCollection.OnEndCollect
        End Sub

        Public ReadOnly Property ItemID As Integer Implements IItemCollection.ItemID
            Get
                Return _item.ItemId
            End Get
        End Property

        Public ReadOnly Property Url As String Implements IItemCollection.Url
            Get
                Return _item.Site.SiteUrl
            End Get
        End Property

        Public ReadOnly Property FolderUrl As String Implements IItemCollection.FolderUrl
            Get
                Return _item.OwnerList.RootUrl
            End Get
        End Property

        Public ReadOnly Property ListTemplate As Integer Implements IItemCollection.ListTemplate
            Get
                Return _item.OwnerList.TemplateType
            End Get
        End Property

        Public ReadOnly Property FileUrl As String Implements IItemCollection.FileUrl
            Get
                Return _item.FileUrl
            End Get
        End Property

        ''' <summary>
        ''' Called once per collected result; decides whether the result becomes a stored version
        ''' and appends it to InnerList.
        ''' </summary>
        Public Sub OnCollect(result As CollectResult2) Implements IItemCollection.OnCollect
            ' The cast sits before the Try, so a result whose runtime type is not CollectResult
            ' throws to the caller instead of being logged.
            Dim collected As CollectResult = CType(CObj(result), CollectResult)
            Try
                ' When the context's server type value is above 1, the result already carries a
                ' FileVersion object, which is wrapped without any attribute check, and the
                ' element path below is skipped.
                If CInt(_item.OwnerList.Context.Version.ServerType) > 1 Then
                    InnerList.Add(New FileVersionInfo(collected.FileVersion))
                    Return
                End If
                ' Otherwise only elements that carry the version attribute are kept, and those
                ' whose value starts with CurrentVersionPrefix are dropped so the current version
                ' is not stored among the earlier ones; an element without the attribute is
                ' dropped without a log entry.
                If collected.Element.HasAttribute(ResourceStrings.VersionAttribute()) AndAlso Not collected.Element.Attributes(ResourceStrings.VersionAttribute()).Value.StartsWith(ResourceStrings.CurrentVersionPrefix()) Then
                    InnerList.Add(New FileVersionInfo(collected.Element, collected.Source, _item))
                End If
            Catch ex As Exception
                ' A failure while building the FileVersionInfo is logged and that result is
                ' skipped, so the collector carries on with the next one.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CollectError(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Looks up the modified date of one version in a table filled by ReadFieldVersions. The
        ''' result is Date.MinValue when the filter matches no row, matches more than one row, or
        ''' the lookup throws, and callers test for that value to decide whether to write a date.
        ''' </summary>
        Friend Function ReadVersionDate(table As DataTable, versionId As String) As Date
            Dim versionDate As Date = Date.MinValue
            Try
                Dim rows As ItemHistory.FieldVersionRow() = Nothing
                ' The filter is VersionFilterPrefix, the version text and VersionFilterSuffix
                ' joined together.
                rows = CType(table.Select(ResourceStrings.VersionFilterPrefix() & versionId & ResourceStrings.VersionFilterSuffix()), ItemHistory.FieldVersionRow())
                ' Exactly one matching row is required; two history entries with the same version
                ' text leave the date at MinValue rather than picking one of them.
                If rows IsNot Nothing AndAlso rows.Length = 1 Then
                    versionDate = CDate(rows(0)(ResourceStrings.ModifiedField()))
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ReadVersionDateError(), ex.Message)
            End Try
            Return versionDate
        End Function

        ''' <summary>
        ''' Reads the history of the version field and copies each version's modified date into the
        ''' ModifiedKey entry of the item's Properties and of every stored version's Properties.
        ''' UpdateItemFields uses ModifiedKey entries as its lookup date, so running this first
        ''' gives it dates taken from the version history.
        ''' </summary>
        Friend Sub SyncVersionHistory()
            Dim versionTable As ItemHistory.FieldVersionDataTable
            Dim fieldName As String
            Dim versionsElement As XmlElement
            Dim web As SharePointWeb = Nothing
            fieldName = ResourceStrings.VersionField()
            versionsElement = Nothing
            Try
                web = _item.Site
                ' One server request loads the whole history of the version field for this item;
                ' the item's ID entry must convert to an integer, or the general catch logs the
                ' failure and nothing below runs.
                versionsElement = web.Connection.Collector.LoadVersionCollection(web.SiteUrl, _item.OwnerList.ListId, CInt(_item(ResourceStrings.IdField()).ToString()), fieldName)
            Catch ex As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SyncServiceError(), ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SyncError(), ex.Message)
            End Try
            ' A failed or empty load leaves versionsElement as Nothing, and the method then
            ' changes no properties.
            If versionsElement IsNot Nothing Then
                Dim version As FileVersionInfo = Nothing
                Dim sequence As Integer
                Dim versionDate As Date
                Dim properties As Hashtable = Nothing
                sequence = -1
                versionDate = Date.Now
                Dim currentDate As Date = Date.Now
                Try
                    versionTable = New ItemHistory.FieldVersionDataTable()
                    ReadFieldVersions(fieldName, versionsElement, versionTable)
                    ' The item's own entry is looked up by CurrentVersion, so the current
                    ' version's date lands on the item while the stored versions get theirs in the
                    ' loop below.
                    versionDate = ReadVersionDate(versionTable, _item.CurrentVersion.ToString())
                    ' MinValue is the not-found result from ReadVersionDate; in that case the
                    ' existing ModifiedKey value is kept and a message is logged instead.
                    If Date.Compare(versionDate, Date.MinValue) <> 0 Then
                        properties = _item.Properties
                        If properties IsNot Nothing Then
                            properties(ResourceStrings.ModifiedKey()) = versionDate
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SyncError(), ResourceStrings.CurrentVersionDateMissing())
                    End If
                    ' Each stored version is looked up by its VersionNumber text in the same
                    ' table; a failure for one version is logged and the loop moves on to the
                    ' next.
                    For Each version In InnerList
                        Try
                            versionDate = ReadVersionDate(versionTable, version.VersionNumber.ToString())
                            If Date.Compare(versionDate, Date.MinValue) <> 0 Then
                                properties = version.Properties
                                If properties IsNot Nothing Then
                                    properties(ResourceStrings.ModifiedKey()) = versionDate
                                End If
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SyncError(), version.VersionNumber, ResourceStrings.VersionDateMissing())
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SyncError(), ResourceStrings.VersionSyncError(), ex.Message, fieldName)
                        End Try
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SyncError(), ex.Message, fieldName)
                Finally
                    If versionTable IsNot Nothing Then
                        versionTable.Dispose()
                        versionTable = Nothing
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' For every date-time column other than Modified, fetches that column's history and sets
        ''' the column on the item and on each stored version to the history value selected for the
        ''' date in its ModifiedKey entry. Each column costs one server request, and a failure on
        ''' one column is logged without stopping the others.
        ''' </summary>
        Friend Sub UpdateItemFields()
            Dim list As ListDefinition
            Dim itemId As String
            Dim listId As Guid
            Dim columnName As String
            Dim culture As CultureInfo
            Dim collector As ListCollector
            Dim versionsElement As XmlElement
            Dim web As SharePointWeb = Nothing
            versionsElement = Nothing
            columnName = String.Empty
            Dim siteUrl As String = String.Empty
            collector = Nothing
            list = Nothing
            listId = Nothing
            itemId = String.Empty
            culture = CultureInfo.InvariantCulture
            Dim field As FieldDefinition
            Dim versionTable As ItemHistory.FieldVersionDataTable
            Dim sequence As Integer
            Dim versionDate As Date
            Dim properties As Hashtable
            Dim currentDate As Date
            Dim label As String, value As String
            Dim parsedDate As Date
            Dim version As FileVersionInfo
            Dim versionLabel As String
            Dim modifiedDate As Date
            Dim versionValue As String
            Dim versionParsedDate As Date
            Try
                web = _item.Site
                siteUrl = web.SiteUrl
                collector = _item.Site.Connection.Collector
                list = _item.OwnerList
                listId = list.ListId
                itemId = _item(ResourceStrings.IdField()).ToString()
                ' Dates are parsed and formatted with the list's locale with user overrides turned
                ' off, so the output does not depend on the settings of the machine's user
                ' profile.
                culture = New CultureInfo(list.LocaleId, False)
                For Each field In list.Fields
                    ' The empty Then branch skips the column; only columns whose TypeName is the
                    ' date-time type and whose Name is not Modified reach the Else branch.
                    If Not (field.TypeName = ResourceStrings.DateTimeFieldType()) Or field.Name = ResourceStrings.ModifiedField() Then
                    Else
                        versionsElement = Nothing
                        columnName = RpcText.GetRpcInternalName(field.Name)
                        Try
                            ' A failed load leaves versionsElement as Nothing, which skips this
                            ' column but lets the loop go on to the next field.
                            versionsElement = collector.LoadVersionCollection(siteUrl, listId, CInt(itemId), field.Name)
                        Catch ex As SharePointException
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateServiceError(), ex.InnerException.Message)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateFieldError(), ex.Message)
                        End Try
                        If versionsElement IsNot Nothing Then
                            properties = Nothing
                            sequence = -1
                            versionDate = Date.Now
                            currentDate = Date.Now
                            Try
                                versionTable = New ItemHistory.FieldVersionDataTable()
                                ReadFieldVersions(field.Name, versionsElement, versionTable)
                                properties = _item.Properties
                                ' The stored Modified text is read back in the thread culture it
                                ' was written in, without any shift.
                                If properties IsNot Nothing AndAlso properties.ContainsKey(ResourceStrings.ModifiedKey()) AndAlso Date.TryParse(CStr(properties(ResourceStrings.ModifiedKey())), CultureInfo.CurrentCulture, DateTimeStyles.None, versionDate) Then
                                    ' Passing True selects with OnOrBeforeFilter and
                                    ' OnOrBeforeSort and takes the first row; an empty result
                                    ' means no row matched or that row's value was DBNull, and the
                                    ' column is then left alone.
                                    label = GetVersionValue(versionDate, versionTable, True)
                                    If label <> String.Empty Then
                                        value = ItemNode.CleanRpcValue(label)
                                        ' Columns whose StaticName matches DateOnlyFieldName are
                                        ' parsed in the list culture, shifted and written back in
                                        ' the short date pattern; other date-time columns keep the
                                        ' cleaned text.
                                        If String.Equals(field.StaticName, ResourceStrings.DateOnlyFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                                            parsedDate = DateParser.ParseDate(value, culture)
                                            ' The shift subtracts TimeZoneOffset minus 60 minutes:
                                            ' an offset of 180 moves the date back 120 minutes, 60
                                            ' leaves it unchanged and 0 moves it forward 60
                                            ' minutes, which can change the calendar day shown.
                                            parsedDate = parsedDate.AddMinutes(-(list.TimeZoneOffset - 60))
                                            value = parsedDate.ToString(culture.DateTimeFormat.ShortDatePattern)
                                        End If
                                        ' The value is stored under the RPC internal column name,
                                        ' not the display name, so ApplyColumnValues finds it
                                        ' under the same key later.
                                        properties(columnName) = value
                                    End If
                                End If
                                ' Stored versions go through the same lookup, each with its own
                                ' ModifiedKey date; one failing version is logged and the rest
                                ' still run.
                                For Each version In InnerList
                                    Try
                                        properties = version.Properties
                                        If properties IsNot Nothing AndAlso properties.ContainsKey(ResourceStrings.ModifiedKey()) AndAlso Date.TryParse(CStr(properties(ResourceStrings.ModifiedKey())), CultureInfo.CurrentCulture, DateTimeStyles.None, versionDate) Then
                                            versionLabel = GetVersionValue(versionDate, versionTable, True)
                                            If versionLabel <> String.Empty Then
                                                versionValue = ItemNode.CleanRpcValue(versionLabel)
                                                modifiedDate = Date.Now
                                                If String.Equals(field.StaticName, ResourceStrings.DateOnlyFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                                                    versionParsedDate = DateParser.ParseDate(versionValue, culture)
                                                    versionParsedDate = versionParsedDate.AddMinutes(-(list.TimeZoneOffset - 60))
                                                    versionValue = versionParsedDate.ToString(culture.DateTimeFormat.ShortDatePattern)
                                                End If
                                                properties(columnName) = versionValue
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateError(), ResourceStrings.VersionItemError(), ex.Message, columnName)
                                    End Try
                                Next
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateError(), ex.Message, field.Name, columnName)
                            Finally
                                If versionTable IsNot Nothing Then
                                    versionTable.Dispose()
                                    versionTable = Nothing
                                End If
                            End Try
                        End If
                    End If
                Next
            Catch ex As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateContextError(), ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateError(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Rereads each stored version's values for every list column and passes them through
        ''' SetColumnValue, which normalises them by column type and writes the result back into the
        ''' same Properties table. Author, Editor, Modified and Comment columns are read from their
        ''' Key entries rather than from the column-name entry.
        ''' </summary>
        Friend Sub ApplyColumnValues()
            Dim list As ListDefinition
            Dim properties As Hashtable
            Dim web As SharePointWeb = Nothing
            Dim siteUrl As String = String.Empty
            list = Nothing
            properties = Nothing
            Dim field As FieldDefinition
            Dim columnName As String
            Dim version As FileVersionInfo
            Dim value As String
            Try
                web = _item.Site
                siteUrl = web.SiteUrl
                list = _item.OwnerList
                ' A failure on one field is logged with its InternalName and the next field is
                ' tried; a failure on one version is logged inside and does not stop the field.
                For Each field In list.Fields
                    Try
                        columnName = RpcText.GetRpcInternalName(field.Name)
                        For Each version In InnerList
                            Try
                                properties = version.Properties
                                If properties IsNot Nothing Then
                                    ' Column names are compared case-insensitively in the
                                    ' invariant culture, and the first matching special column
                                    ' decides which key is read.
                                    If String.Equals(columnName, ResourceStrings.AuthorField(), StringComparison.InvariantCultureIgnoreCase) Then
                                        value = CStr(properties(ResourceStrings.AuthorKey()))
                                    ElseIf String.Equals(columnName, ResourceStrings.EditorField(), StringComparison.InvariantCultureIgnoreCase) Then
                                        value = CStr(properties(ResourceStrings.EditorKey()))
                                    ElseIf String.Equals(columnName, ResourceStrings.ModifiedField(), StringComparison.InvariantCultureIgnoreCase) Then
                                        value = CStr(properties(ResourceStrings.ModifiedKey()))
                                    ElseIf String.Equals(columnName, ResourceStrings.CommentField(), StringComparison.InvariantCultureIgnoreCase) Then
                                        value = CStr(properties(ResourceStrings.CommentKey()))
                                    Else
                                        value = CStr(properties(columnName))
                                    End If
                                    ' CStr of a missing entry is Nothing, so absent values are
                                    ' skipped rather than written as empty text; an empty string,
                                    ' though, still goes to SetColumnValue.
                                    If value IsNot Nothing Then
                                        SetColumnValue(field, properties, value)
                                    End If
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ApplyError(), ResourceStrings.VersionItemError(), ex.Message, columnName)
                            End Try
                        Next
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ApplyError(), ResourceStrings.ApplyFieldError(), ex.Message, field.InternalName)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ApplyError(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fetches the version field's history and stores the first history entry's version
        ''' attribute under VersionLabelKey in the item's Properties.
        ''' </summary>
        Friend Sub LoadLabel()
            Dim fieldName As String
            Dim versionsElement As XmlElement
            Dim web As SharePointWeb = Nothing
            fieldName = ResourceStrings.VersionField()
            versionsElement = Nothing
            Try
                web = _item.Site
                versionsElement = web.Connection.Collector.LoadVersionCollection(web.SiteUrl, _item.OwnerList.ListId, CInt(_item(ResourceStrings.IdField()).ToString()), fieldName)
                If versionsElement IsNot Nothing Then
                    ' Only the first child node is read because of the Exit For; an empty history
                    ' leaves VersionLabelKey untouched.
                    For Each node As XmlElement In versionsElement.ChildNodes
                        Dim label As String
                        ' A first node without the version attribute makes the attribute lookup
                        ' return Nothing, and the Value access then throws, which the general
                        ' catch logs.
                        label = CStr(IIf(Not (node.Attributes(ResourceStrings.VersionField()).Value Is DBNull.Value), node.Attributes(ResourceStrings.VersionField()).Value, ""))
                        _item.Properties(ResourceStrings.VersionLabelKey()) = label
                        Exit For
                    Next
                End If
            Catch ex As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LabelServiceError(), ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LabelError(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds _changes from the history of every list column except Modified. Server requests
        ''' for different columns run concurrently, while parsing into _changes and _partialColumns
        ''' is serialized by _syncRoot; BuildVersionGroups and BuildVersionRow consume the result.
        ''' </summary>
        Friend Sub ProcessColumnsParallel()
            Dim web As SharePointWeb = Nothing
            ' A fresh list replaces any records from an earlier call, unlike _partialColumns,
            ' which keeps its entries.
            _changes = New List(Of ChangeRecord)
            Dim siteUrl As String = String.Empty
            Dim list As ListDefinition = Nothing
            Dim listId As Guid = Nothing
            Dim itemKey As String = String.Empty
            web = _item.Site
            siteUrl = web.SiteUrl
            ' Site URL, item ID and list ID are read once, outside the Try, and shared by every
            ' parallel body; the ID text is converted with CInt inside each body, so a non-numeric
            ' ID is logged once per field.
            itemKey = _item(ResourceStrings.IdField()).ToString()
            list = _item.OwnerList
            listId = list.ListId
            Try
                Dim fields As IEnumerable(Of Object) = list.Fields.Cast(Of Object)()
                Dim options As New ParallelOptions()
                ' Up to twice the processor count of bodies may run at once; on an 8-processor
                ' machine that is 16 concurrent history requests.
                options.MaxDegreeOfParallelism = Environment.ProcessorCount * 2
                Parallel.ForEach(fields, options,
                    Sub(fieldObject As Object)
                        Dim field As FieldDefinition = CType(fieldObject, FieldDefinition)
                        Dim columnName As String
                        Dim culture As CultureInfo = CultureInfo.InvariantCulture
                        Dim collector As ListCollector = Nothing
                        Dim versionsElement As XmlElement = Nothing
                        columnName = String.Empty
                        ' Each body keeps its own locals, so only the shared lists need the lock.
                        collector = _item.Site.Connection.Collector
                        culture = New CultureInfo(list.LocaleId, False)
                        versionsElement = Nothing
                        columnName = RpcText.GetRpcInternalName(field.Name)
                        versionsElement = Nothing
                        columnName = RpcText.GetRpcInternalName(field.Name)
                        Try
                            ' The Modified column is never fetched; its values still reach every
                            ' record through the modified date stamped on each history entry.
                            If field.Name <> ResourceStrings.ModifiedField() Then
                                ' The request runs outside the lock so that slow server calls for
                                ' different columns overlap.
                                versionsElement = collector.LoadVersionCollection(siteUrl, listId, CInt(itemKey), field.Name)
                            End If
                        Catch ex As SharePointException
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ColumnServiceError(), ex.InnerException.Message)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ColumnError(), ex.Message)
                        End Try
                        If versionsElement IsNot Nothing Then
                            Dim sequence As Integer
                            Dim versionDate As Date
                            Dim properties As Hashtable = Nothing
                            sequence = -1
                            versionDate = Date.Now
                            Dim currentDate As Date = Date.Now
                            Try
                                ' ReadFieldVersions adds to _changes and _partialColumns, and
                                ' List(Of T) does not support concurrent writers, so only one
                                ' column is parsed at a time.
                                SyncLock _syncRoot
                                    ' Passing the FieldDefinition picks the overload that records
                                    ' ChangeRecords rather than the one that fills a
                                    ' FieldVersionDataTable.
                                    ReadFieldVersions(field.Name, versionsElement, field)
                                End SyncLock
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ParallelError(), ex.Message, field.Name, columnName)
                            End Try
                        End If
                    End Sub)
            Catch ex As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ParallelServiceError(), ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ParallelError(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Turns one column's history XML into ChangeRecords in _changes, converting each entry's
        ''' raw attribute into display text according to the column type. Each entry is recorded
        ''' with its sequence number and modified date, which BuildVersionRow later uses to match
        ''' records to versions.
        ''' </summary>
        Private Sub ReadFieldVersions(fieldName As String, versionsElement As XmlElement, field As FieldDefinition)
            Dim value As String
            ' Nothing is recorded until ProcessColumnsParallel has created _changes.
            If versionsElement IsNot Nothing AndAlso _changes IsNot Nothing Then
                Dim rawValue As String
                Dim modified As Date = Date.Now
                rawValue = String.Empty
                ' Sequence numbers count down from the number of history entries: with 3 entries
                ' the first node gets 3, the second 2 and the last 1.
                Dim sequence As Integer = versionsElement.ChildNodes.Count
                ' A complete history has one entry per stored version plus the current one. With 4
                ' stored versions 5 entries are expected, and a column that returns 3 is added
                ' once to _partialColumns.
                Dim expected As Integer = Count + 1
                If sequence <> expected AndAlso Not _partialColumns.Contains(RpcText.GetRpcInternalName(fieldName)) Then
                    _partialColumns.Add(RpcText.GetRpcInternalName(fieldName))
                End If
                For Each node As XmlElement In versionsElement.ChildNodes
                    Dim dateOnlyValue As Date
                    Dim dateOnlyCulture As CultureInfo
                    Dim dateTimeValue As Date
                    Dim dateTimeCulture As CultureInfo
                    Dim calculatedDate As Date
                    Dim calculatedCulture As CultureInfo
                    Dim termLabel As String, termId As String
                    Dim termGuid As Guid
                    Dim escapedValue As String
                    Dim columnName As String
                    Try
                        ' Each history node's Modified attribute is parsed in the list's locale
                        ' and becomes the record's RecordedAt value; a node without it throws into
                        ' the catch below.
                        modified = DateParser.ParseDate(node.Attributes(ResourceStrings.ModifiedField()).Value, New CultureInfo(_item.OwnerList.LocaleId))
                        rawValue = node.GetAttribute(fieldName)
                        value = rawValue
                        ' Conversion depends on the column's TypeName; a type not listed here
                        ' keeps the raw attribute text.
                        Select Case field.TypeName
                            ' Columns of SkippedFieldType also keep the raw text unchanged.
                            Case ResourceStrings.SkippedFieldType()
                            Case ResourceStrings.DateTimeFieldType()
                                value = ResourceLinkRewriter.StripPrefix(value)
                                ' Date-only columns get the same shift of minus (TimeZoneOffset -
                                ' 60) minutes as in UpdateItemFields and are written in the short
                                ' date pattern.
                                If String.Equals(field.StaticName, ResourceStrings.DateOnlyFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                                    dateOnlyCulture = New CultureInfo(_item.OwnerList.LocaleId, False)
                                    dateOnlyValue = DateParser.ParseDate(value, dateOnlyCulture)
                                    dateOnlyValue = dateOnlyValue.AddMinutes(-(_item.OwnerList.TimeZoneOffset - 60))
                                    value = dateOnlyValue.ToString(dateOnlyCulture.DateTimeFormat.ShortDatePattern)
                                Else
                                    dateTimeCulture = New CultureInfo(_item.OwnerList.LocaleId, False)
                                    dateTimeValue = DateParser.ParseDate(value, dateTimeCulture)
                                    ' Passing the DateTimeFormatInfo as the format provider
                                    ' formats with the culture's general date and time pattern.
                                    value = dateTimeValue.ToString(dateTimeCulture.DateTimeFormat)
                                End If
                            Case ResourceStrings.LookupFieldType(), ResourceStrings.LookupMultiFieldType()
                                value = ResourceLinkRewriter.StripPrefix(value)
                            Case ResourceStrings.CalculatedFieldType()
                                value = ResourceLinkRewriter.StripPrefix(value)
                                ' A calculated column is converted as a date only when its
                                ' LookupList equals the date-time type name; otherwise only the
                                ' prefix is stripped.
                                If field.LookupList = ResourceStrings.DateTimeFieldType() Then
                                    calculatedCulture = New CultureInfo(_item.OwnerList.LocaleId, False)
                                    calculatedDate = DateParser.ParseDate(value, calculatedCulture)
                                    value = calculatedDate.ToString(calculatedCulture.DateTimeFormat)
                                End If
                            ' Single-user values are reduced with ExtractSegment and then mapped
                            ' to an account name by ResolveLookupValue.
                            Case ResourceStrings.UserFieldType()
                                value = _item.Site.Connection.Collector.ExtractSegment(value)
                                value = ResolveLookupValue(value)
                            Case ResourceStrings.UserMultiFieldType()
                                ' Multi-user values go through ResolveLookupIds, which keeps one
                                ' name per numeric ID.
                                value = ResolveLookupIds(value)
                            Case ResourceStrings.ChoiceFieldType()
                                value = ResourceLinkRewriter.EscapeRpcValue(value)
                            Case ResourceStrings.MultiChoiceFieldType()
                                value = ResourceLinkRewriter.JoinRpcValues(value)
                            ' A taxonomy value is escaped first; when a GUID can be parsed from
                            ' its end, the value is replaced by ResolveTermValue for that term,
                            ' and otherwise the escaped text is kept.
                            Case ResourceStrings.TaxonomyFieldType()
                                termId = String.Empty
                                escapedValue = String.Empty
                                escapedValue = ResourceLinkRewriter.EscapeRpcValue(value)
                                value = escapedValue
                                termLabel = String.Empty
                                termGuid = Guid.Empty
                                If Not String.IsNullOrEmpty(escapedValue) Then
                                    termGuid = ResourceLinkRewriter.ParseTrailingGuid(escapedValue)
                                End If
                                If termGuid = Guid.Empty Then
                                Else
                                    termId = termGuid.ToString()
                                End If
                                If Not String.IsNullOrEmpty(termId) Then
                                    value = field.ResolveTermValue(termId, escapedValue)
                                End If
                            ' URL values are rebuilt by FormatFieldValues using the field
                            ' definition.
                            Case ResourceStrings.UrlFieldType()
                                value = ResourceLinkRewriter.FormatFieldValues(field, value)
                        End Select
                    Catch ex As Exception
                        ' A conversion failure is logged and the record is stamped with the
                        ' current UTC time rather than a history date.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.VersionLogSource(), ResourceStrings.ReadVersionsError(), ex.Message)
                        modified = Date.UtcNow
                    Finally
                        columnName = RpcText.GetRpcInternalName(fieldName)
                        ' Moderation status values are codes; they are turned into labels here,
                        ' from the list's ChoiceValues when the list has them and from the fixed
                        ' StatusLabel strings otherwise. Codes not listed keep their text.
                        If fieldName = ResourceStrings.ModerationStatusField() Then
                            If _item.OwnerList.ChoiceValues IsNot Nothing Then
                                Dim choice As KeyValuePair(Of String, Integer)
                                Select Case value
                                    Case ResourceStrings.StatusValue0()
                                        Dim hasStatus0 As Boolean = _item.OwnerList.ChoiceValues.ContainsValue(0)
                                        ' FirstOrDefault over KeyValuePair entries returns a
                                        ' default pair with a Nothing key instead of throwing,
                                        ' which matters because IIf evaluates both branches before
                                        ' choosing.
                                        Dim status0Label As String = _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 0).FirstOrDefault().Key
                                        Dim hasStatus2 As Boolean = _item.OwnerList.ChoiceValues.ContainsValue(2)
                                        choice = _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault()
                                        ' Each code uses the label mapped to its own number when
                                        ' present, otherwise the label mapped to 2, otherwise an
                                        ' empty string; code 0 on a list that maps only 2 gets the
                                        ' label for 2.
                                        value = CStr(IIf(hasStatus0, status0Label, IIf(hasStatus2, choice.Key, String.Empty)))
                                    Case ResourceStrings.StatusValue1()
                                        Dim hasStatus1 As Boolean = _item.OwnerList.ChoiceValues.ContainsValue(1)
                                        choice = _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 1).FirstOrDefault()
                                        value = CStr(IIf(hasStatus1, choice.Key, IIf(_item.OwnerList.ChoiceValues.ContainsValue(2), _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                                    Case ResourceStrings.StatusValue2()
                                        Dim hasPending As Boolean = _item.OwnerList.ChoiceValues.ContainsValue(2)
                                        choice = _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault()
                                        value = CStr(IIf(hasPending, choice.Key, IIf(_item.OwnerList.ChoiceValues.ContainsValue(2), _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                                    Case ResourceStrings.StatusValue3()
                                        Dim hasStatus3 As Boolean = _item.OwnerList.ChoiceValues.ContainsValue(3)
                                        choice = _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 3).FirstOrDefault()
                                        value = CStr(IIf(hasStatus3, choice.Key, IIf(_item.OwnerList.ChoiceValues.ContainsValue(2), _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                                    Case ResourceStrings.StatusValue4()
                                        Dim hasStatus4 As Boolean = _item.OwnerList.ChoiceValues.ContainsValue(4)
                                        choice = _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 4).FirstOrDefault()
                                        value = CStr(IIf(hasStatus4, choice.Key, IIf(_item.OwnerList.ChoiceValues.ContainsValue(2), _item.OwnerList.ChoiceValues.Where(Function(pair) pair.Value = 2).FirstOrDefault().Key, String.Empty)))
                                End Select
                            Else
                                Select Case value
                                    Case ResourceStrings.StatusValue0()
                                        value = ResourceStrings.StatusLabel0()
                                    Case ResourceStrings.StatusValue1()
                                        value = ResourceStrings.StatusLabel1()
                                    Case ResourceStrings.StatusValue2()
                                        value = ResourceStrings.StatusLabel2()
                                    Case ResourceStrings.StatusValue3()
                                        value = ResourceStrings.StatusLabel3()
                                    Case ResourceStrings.StatusValue4()
                                        value = ResourceStrings.StatusLabel4()
                                End Select
                            End If
                        End If
                        ' The record key is the RPC internal column name, matching how
                        ' BuildVersionRow and _partialColumns look records up.
                        _changes.Add(New ChangeRecord(columnName, value, sequence, modified))
                        ' Comment values are recorded a second time under CommentKey, so a row
                        ' gets both keys from one history entry.
                        If fieldName = ResourceStrings.CommentField() Then
                            _changes.Add(New ChangeRecord(ResourceStrings.CommentKey(), value, sequence, modified))
                        End If
                        ' Decrementing in Finally keeps sequence numbers in step with node
                        ' positions whatever happened above.
                        sequence = sequence - 1
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Splits value on RpcSeparator, drops every part that parses as an Integer and returns the
        ''' remaining parts each followed by ListSeparator, the last one included. For parts 7,
        ''' Sales, 9, Ops the result is Sales, separator, Ops, separator; no remaining parts gives
        ''' an empty string, and Nothing as input throws on Split.
        ''' </summary>
        Public Shared Function StripNumericTokens(value As String) As String
            Dim source As String = value
            Dim number As Integer
            Dim result As String
            Dim parts As String()
            Dim part As String
            Dim separators(0) As String
            separators(0) = ResourceStrings.RpcSeparator()
            parts = source.Split(separators, StringSplitOptions.RemoveEmptyEntries)
            result = String.Empty
            For Each part In parts
                If Not Integer.TryParse(part, number) Then
                    result = result & part & ResourceStrings.ListSeparator()
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Maps a single user value to an account name. The text before the marker is looked up
        ''' through the list context; when that text is blank or the lookup gives nothing, the value
        ''' with its prefix stripped is returned instead.
        ''' </summary>
        Public Function ResolveLookupValue(value As String) As String
            Dim account As String = String.Empty
            Dim result As String = String.Empty
            account = ResourceLinkRewriter.GetBeforeMarker(value)
            result = ResourceLinkRewriter.StripPrefix(value)
            If account.Trim() <> String.Empty Then
                Dim resolved As String = _item.OwnerList.Context.LookupAccountName(account)
                If resolved IsNot Nothing AndAlso resolved <> String.Empty Then
                    result = resolved
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Builds a list of account names from a separated value of IDs and texts. Each part that
        ''' parses as an Integer is looked up; an unresolved ID falls back to the part right after
        ''' it, and non-numeric parts are never added on their own. For parts 7, Sales, 9, Ops where
        ''' only 7 resolves, the result holds the account name for 7 and Ops, each followed by
        ''' ListSeparator.
        ''' </summary>
        Public Function ResolveLookupIds(value As String) As String
            Dim source As String = value
            Dim id As Integer
            Dim result As String
            Dim index As Integer
            Dim parts As String()
            Dim part As String, account As String
            Dim separators(0) As String
            separators(0) = ResourceStrings.RpcSeparator()
            parts = source.Split(separators, StringSplitOptions.RemoveEmptyEntries)
            result = String.Empty
            index = 0
            For Each part In parts
                If Integer.TryParse(part, id) Then
                    account = _item.OwnerList.Context.LookupAccountName(CStr(id))
                    If account IsNot Nothing AndAlso account <> String.Empty Then
                        result = result & account & ResourceStrings.ListSeparator()
                    ElseIf index + 1 < parts.Length Then
                        account = parts(index + 1)
                        result = result & account & ResourceStrings.ListSeparator()
                    End If
                End If
                index = index + 1
            Next
            Return result
        End Function

        ''' <summary>
        ''' Reads the moderation status history and writes each status label into the Properties of
        ''' the item and of the stored versions under the moderation status field name. Entries are
        ''' matched by sequence number, not date: the item takes the highest number and the stored
        ''' versions take 1, 2, 3 in InnerList order.
        ''' </summary>
        Friend Sub SaveSequenceNumbers()
            Dim fieldName As String
            Dim versionsElement As XmlElement
            Dim web As SharePointWeb = Nothing
            fieldName = ResourceStrings.ModerationStatusField()
            versionsElement = Nothing
            Try
                web = _item.Site
                versionsElement = web.Connection.Collector.LoadVersionCollection(web.SiteUrl, _item.OwnerList.ListId, CInt(_item(ResourceStrings.IdField()).ToString()), fieldName)
            Catch ex As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SequenceServiceError(), ex.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SequenceError(), ex.Message)
            End Try
            Dim sequence As Integer
            Dim version As FileVersionInfo
            Dim versionTable As ItemHistory.FieldVersionDataTable
            Dim versionDate As Date
            Dim properties As Hashtable
            Dim currentDate As Date
            Dim position As Integer
            Dim currentStatus As String
            Dim versionStatus As String
            If versionsElement IsNot Nothing Then
                version = Nothing
                properties = Nothing
                sequence = -1
                versionDate = Date.Now
                currentDate = Date.Now
                Try
                    versionTable = New ItemHistory.FieldVersionDataTable()
                    ' This call also numbers the history, counting down from the node count, which
                    ' the lookups below depend on.
                    ReadFieldVersions(fieldName, versionsElement, versionTable)
                    properties = _item.Properties
                    If properties IsNot Nothing Then
                        Try
                            ' With 4 history entries the item reads sequence 4, which is the first
                            ' node's value.
                            currentStatus = GetVersionValue(versionsElement.ChildNodes.Count, versionTable)
                            If Not String.IsNullOrEmpty(currentStatus) Then
                                ' The stored status must be numeric; CInt throws on other text,
                                ' and the inner catch logs it without affecting the versions.
                                properties(fieldName) = _item.OwnerList.GetChoiceLabel(CInt(currentStatus))
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SequenceError(), ResourceStrings.CurrentSequenceError(), ex.Message, fieldName)
                        End Try
                    End If
                    ' Position 1 is the last history node: InnerList(0) gets sequence 1,
                    ' InnerList(1) sequence 2, and so on.
                    position = 1
                    For Each version In InnerList
                        Try
                            properties = version.Properties
                            If properties IsNot Nothing Then
                                versionStatus = GetVersionValue(position, versionTable)
                                If Not String.IsNullOrEmpty(versionStatus) Then
                                    properties(fieldName) = _item.OwnerList.GetChoiceLabel(CInt(versionStatus))
                                End If
                                ' A version without Properties, or one whose label lookup threw,
                                ' does not consume a position, so the next version takes that
                                ' sequence number.
                                position = position + 1
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SequenceError(), ResourceStrings.VersionItemError(), ex.Message, fieldName)
                        End Try
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SequenceError(), ex.Message, fieldName)
                Finally
                    If versionTable IsNot Nothing Then
                        versionTable.Dispose()
                        versionTable = Nothing
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Normalises one raw value by column type and writes it into properties under the RPC
        ''' internal column name; moderation status and comment columns are handled by name first.
        ''' </summary>
        Private Sub SetColumnValue(field As FieldDefinition, properties As Hashtable, value As String)
            Dim columnName As String
            Dim cleaned As String = value
            ' Multi-choice and multi-user values keep their raw separators for JoinRpcValues and
            ' ResolveUserValues; all other values pass through CleanRpcValue first.
            If Not (field.TypeName = ResourceStrings.MultiChoiceFieldType()) And Not (field.TypeName = ResourceStrings.UserMultiFieldType()) Then
                cleaned = ItemNode.CleanRpcValue(value)
            End If
            columnName = RpcText.GetRpcInternalName(field.Name)
            Dim parsedDate As Date
            Dim culture As CultureInfo
            Dim calculatedDate As Date
            Dim calculatedCulture As CultureInfo
            Dim queriedValue As String, userValues As String
            Dim termGuid As Guid
            Dim termLabel As String
            Dim markerIndex As Integer
            Select Case field.Name
                Case ResourceStrings.ModerationStatusField()
                    ' The status code must be numeric; CInt throws on other text and
                    ' ApplyColumnValues logs the failure for that version.
                    properties(ResourceStrings.ModerationStatusField()) = _item.OwnerList.GetChoiceLabel(CInt(cleaned))
                ' Both the comment column and CommentKey are stored under CommentKey.
                Case ResourceStrings.CommentField(), ResourceStrings.CommentKey()
                    properties(ResourceStrings.CommentKey()) = cleaned
                Case Else
                    Select Case field.TypeName
                        Case ResourceStrings.DateTimeFieldType()
                            culture = New CultureInfo(_item.OwnerList.LocaleId, False)
                            parsedDate = Date.MinValue
                            ' A value that does not parse in the list culture leaves parsedDate at
                            ' Date.MinValue, which is then formatted and stored as is.
                            Date.TryParse(cleaned, culture, DateTimeStyles.None, parsedDate)
                            If String.Equals(field.StaticName, ResourceStrings.DateOnlyFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                                cleaned = parsedDate.ToString(culture.DateTimeFormat.ShortDatePattern)
                                properties(columnName) = cleaned
                            Else
                                ' Full date-time values are shifted forward by TimeZoneOffset
                                ' minutes, so 120 moves 09:00 to 11:00, and written in the general
                                ' date and time pattern; date-only values are not shifted here.
                                properties(columnName) = parsedDate.AddMinutes(_item.OwnerList.TimeZoneOffset).ToString(culture.DateTimeFormat)
                            End If
                        Case ResourceStrings.CalculatedFieldType()
                            ' Calculated columns are treated as dates only when LookupList equals
                            ' the date-time type name; the formats match the DateTime branch but
                            ' without any time zone shift.
                            Select Case field.LookupList
                                Case ResourceStrings.DateTimeFieldType()
                                    calculatedCulture = New CultureInfo(_item.OwnerList.LocaleId, False)
                                    calculatedDate = DateParser.ParseDate(cleaned, calculatedCulture)
                                    If String.Equals(field.StaticName, ResourceStrings.DateOnlyFieldName(), StringComparison.InvariantCultureIgnoreCase) Then
                                        cleaned = calculatedDate.ToString(calculatedCulture.DateTimeFormat.ShortDatePattern)
                                        properties(columnName) = cleaned
                                    Else
                                        properties(columnName) = calculatedDate.ToString(calculatedCulture.DateTimeFormat)
                                    End If
                                Case Else
                                    properties(columnName) = cleaned
                            End Select
                        Case ResourceStrings.ChoiceFieldType()
                            queriedValue = Nothing
                            ' The stored value is whatever QueryListItemValue leaves in
                            ' queriedValue, which starts as Nothing.
                            field.QueryListItemValue(cleaned, queriedValue)
                            properties(columnName) = queriedValue
                        Case ResourceStrings.MultiChoiceFieldType()
                            properties(columnName) = ItemNode.JoinRpcValues(cleaned)
                        Case ResourceStrings.UserFieldType()
                            ' User values are taken from the raw value, not the cleaned one, cut
                            ' at the marker and mapped through the site's account lookup.
                            cleaned = ItemNode.GetBeforeMarker(value)
                            properties(columnName) = _item.Site.LookupAccountName(cleaned)
                        Case ResourceStrings.UserMultiFieldType()
                            userValues = _item.ResolveUserValues(cleaned)
                            properties(columnName) = userValues
                        Case ResourceStrings.TaxonomyFieldType()
                            If Not String.IsNullOrEmpty(cleaned) Then
                                ' A taxonomy value with a trailing GUID is resolved through
                                ' ResolveTermValue with an empty label; without one, the text
                                ' before the last TermSeparator is stored, or the whole text when
                                ' there is no separator. An empty value writes nothing.
                                termGuid = ResourceLinkRewriter.ParseTrailingGuid(cleaned)
                                termLabel = String.Empty
                                If termGuid = Guid.Empty Then
                                    markerIndex = cleaned.LastIndexOf(ResourceStrings.TermSeparator())
                                    If markerIndex > -1 Then
                                        termLabel = cleaned.Substring(0, markerIndex)
                                        properties(columnName) = termLabel
                                    Else
                                        termLabel = cleaned
                                        properties(columnName) = cleaned
                                    End If
                                Else
                                    properties(columnName) = field.ResolveTermValue(termGuid.ToString(), termLabel)
                                End If
                            End If
                        Case ResourceStrings.UrlFieldType()
                            ' URL columns use the raw value; an empty value leaves the existing
                            ' entry untouched.
                            If Not String.IsNullOrEmpty(value) Then
                                cleaned = ResourceLinkRewriter.FormatFieldValues(field, value)
                                properties(columnName) = cleaned
                            End If
                        Case Else
                            ' Any other type stores the cleaned text.
                            properties(columnName) = cleaned
                    End Select
            End Select
        End Sub

        ''' <summary>
        ''' Fills versionTable with one row per history node holding the column's attribute text,
        ''' the parsed modified date and a sequence number counting down from the node count, so the
        ''' first node gets the highest number. The caller creates and disposes the table.
        ''' </summary>
        Private Sub ReadFieldVersions(fieldName As String, versionsElement As XmlElement, versionTable As ItemHistory.FieldVersionDataTable)
            Dim value As String
            Dim modified As Date
            Dim sequence As Integer
            Dim node As XmlElement
            If versionsElement IsNot Nothing AndAlso versionTable IsNot Nothing Then
                modified = Date.Now
                value = String.Empty
                sequence = versionsElement.ChildNodes.Count
                For Each node In versionsElement.ChildNodes
                    Try
                        modified = DateParser.ParseDate(node.Attributes(ResourceStrings.ModifiedField()).Value, New CultureInfo(_item.OwnerList.LocaleId))
                        ' GetAttribute returns an empty string when the node lacks the attribute,
                        ' so a missing column value becomes empty text rather than an error.
                        value = node.GetAttribute(fieldName)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.VersionLogSource(), ResourceStrings.FillTableError(), ex.Message)
                        modified = Date.UtcNow
                    Finally
                        ' The row is added in Finally, so the row count always equals the node
                        ' count and sequence numbers stay aligned with node positions.
                        versionTable.AddFieldVersionRow(value, modified, sequence)
                        sequence = sequence - 1
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Gives each stored version a new Properties table built from _changes. Versions are
        ''' grouped by Created date so that versions saved at the same instant can be told apart by
        ''' sequence number in BuildVersionRow; the previous Properties entries only fill keys the
        ''' new row lacks.
        ''' </summary>
        Friend Sub BuildVersionGroups()
            Dim hasSeveral As Boolean
            Dim remaining As Integer
            Dim created As Date
            Dim row As Hashtable
            Dim version As FileVersionInfo
            Dim versionId As String, key As String
            Dim contentType As ContentTypeInfo
            ' A single Try wraps both loops, so an exception for one version stops the pass and
            ' later versions keep their old Properties.
            Try
                remaining = 1
                hasSeveral = False
                ' Group By keeps the order in which Created values first appear in InnerList, and
                ' versions within a group keep their list order.
                Dim versionGroups = From item As FileVersionInfo In InnerList
                                    Group By createdKey = item.Created Into group = Group
                For Each versionGroup In versionGroups
                    remaining = versionGroup.group.Count()
                    ' For a group of 3 versions, remaining is passed as 3, 2 and 1 and hasSeveral
                    ' is True for all three; a lone version gets 1 and False.
                    hasSeveral = remaining > 1
                    For Each version In versionGroup.group
                        created = version.Created
                        versionId = version.VersionNumber.ToString()
                        row = BuildVersionRow(created, versionId, remaining, hasSeveral)
                        remaining = remaining - 1
                        If version.Properties IsNot Nothing Then
                            ' Old keys are copied only where the row has no entry, so values from
                            ' the change records win.
                            For Each key In version.Properties.Keys
                                If Not row.ContainsKey(key) Then
                                    row.Add(key, version.Properties(key))
                                End If
                            Next
                        End If
                        ' The Hashtable indexer returns Nothing for a missing key, so these checks
                        ' do not throw when a column entry is absent; each Key entry is derived
                        ' from its column entry only when not already set.
                        If Not row.ContainsKey(ResourceStrings.CreatedKey()) AndAlso row(ResourceStrings.CreatedField()) IsNot Nothing Then
                            row.Add(ResourceStrings.CreatedKey(), row(ResourceStrings.CreatedField()).ToString())
                        End If
                        If Not row.ContainsKey(ResourceStrings.EditorKey()) AndAlso row(ResourceStrings.EditorField()) IsNot Nothing Then
                            row.Add(ResourceStrings.EditorKey(), row(ResourceStrings.EditorField()).ToString())
                        End If
                        If Not row.ContainsKey(ResourceStrings.AuthorKey()) AndAlso row(ResourceStrings.AuthorField()) IsNot Nothing Then
                            row.Add(ResourceStrings.AuthorKey(), row(ResourceStrings.AuthorField()).ToString())
                        End If
                        If Not row.ContainsKey(ResourceStrings.VersionLabelKey()) AndAlso row(ResourceStrings.VersionLabelField()) IsNot Nothing Then
                            row.Add(ResourceStrings.VersionLabelKey(), row(ResourceStrings.VersionLabelField()).ToString())
                        End If
                        ' The content type ID is added from the list's content type matching the
                        ' row's content type name, when one is found and the ID is not already
                        ' set.
                        If row.ContainsKey(ResourceStrings.ContentTypeField()) Then
                            contentType = _item.OwnerList.FindContentTypeByName(row(ResourceStrings.ContentTypeField()).ToString())
                            If contentType IsNot Nothing AndAlso Not row.ContainsKey(ResourceStrings.ContentTypeIdKey()) Then
                                row.Add(ResourceStrings.ContentTypeIdKey(), contentType.Id)
                            End If
                        End If
                        ' The row replaces the version's Properties table outright; later methods
                        ' see only the merged row.
                        version.Properties = row
                    Next
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GroupLogSource(), ResourceStrings.GroupError(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the property row for one version from _changes. Records are selected by exact
        ''' modified date; when several versions share that date, the sequence group holding this
        ''' version's label record supplies the values. Any failure is logged and whatever the row
        ''' holds so far is returned.
        ''' </summary>
        Public Function BuildVersionRow(versionDate As Date, versionId As String, remaining As Integer, hasSeveral As Boolean) As Hashtable
            Dim selectedGroup As Object
            Dim label As String = String.Empty
            Dim row As New Hashtable()
            Dim sameDateRecords As IEnumerable(Of ChangeRecord), labelRecords As IEnumerable(Of ChangeRecord)
            Dim groupIndex As Integer
            Try
                ' A version-label record carrying this version's number gives the version's actual
                ' history date, which replaces the Created date passed in.
                labelRecords = From versiondata In _changes
                               Where String.Equals(versiondata.Key, ResourceStrings.VersionLabelField(), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(versiondata.Label, versionId, StringComparison.CurrentCultureIgnoreCase)
                               Select versiondata
                If labelRecords.Any() Then
                    ' When several records match, the first one in _changes order is used.
                    versionDate = labelRecords.ElementAtOrDefault(0).RecordedAt
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GroupLogSource(), ResourceStrings.VersionDateTrace(), ResourceStrings.VersionDateText(), versionDate)
                End If
                ' Matching needs the dates to be equal to the tick, so a record stamped with
                ' UtcNow after a parse failure is not picked up by any version dated from the
                ' history.
                sameDateRecords = From versiondata In _changes
                                  Where Date.Compare(versiondata.RecordedAt, versionDate) = 0
                                  Select versiondata
                If sameDateRecords IsNot Nothing Then
                    If hasSeveral Then
                        Dim sequenceGroups = From item In sameDateRecords
                                             Group By SequenceID = item.Number Into group = Group
                        groupIndex = 0
                        ' A single sequence group means every same-date record comes from one
                        ' history entry, and it is used directly.
                        If sequenceGroups.Count() = 1 Then
                            selectedGroup = sequenceGroups.ElementAtOrDefault(0)
                        ElseIf sequenceGroups.Count() > 1 Then
                            ' With several groups the one containing a version-label record equal
                            ' to versionId is chosen; if none contains one, selectedGroup stays
                            ' Nothing and the row stays empty.
                            For Each sequenceGroup In sequenceGroups
                                For Each record In sequenceGroup.group
                                    If String.Equals(record.Key, ResourceStrings.VersionLabelField(), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(record.Label, versionId, StringComparison.InvariantCultureIgnoreCase) Then
                                        selectedGroup = sequenceGroup
                                        Exit For
                                    End If
                                Next
                                If selectedGroup IsNot Nothing Then
                                    Exit For
                                End If
                            Next
                        End If
                        If selectedGroup IsNot Nothing Then
                            For Each record As ChangeRecord In selectedGroup.group
                                ' Columns in _partialColumns are left out here because their
                                ' countdown started from a different node count, so their sequence
                                ' numbers do not line up with the other columns; for other keys a
                                ' later record overwrites an earlier one.
                                If Not row.ContainsKey(record.Key) Then
                                    If Not _partialColumns.Contains(record.Key) Then
                                        row.Add(record.Key, record.Label)
                                    End If
                                ElseIf Not _partialColumns.Contains(record.Key) Then
                                    row(record.Key) = record.Label
                                End If
                            Next
                            Try
                                ' Each partial column instead takes the first record found for it
                                ' in any same-date sequence group, searched in group order, so its
                                ' value may come from a different sequence than the rest of the
                                ' row.
                                For Each columnName As String In _partialColumns
                                    For Each sequenceGroup In sequenceGroups
                                        Dim finalRecords = From FinalRes In sequenceGroup.group
                                                           Where String.Equals(FinalRes.Key, columnName, StringComparison.InvariantCultureIgnoreCase)
                                                           Select FinalRes
                                        If finalRecords.FirstOrDefault() IsNot Nothing Then
                                            row.Add(finalRecords.FirstOrDefault().Key, finalRecords.FirstOrDefault().Label)
                                            Exit For
                                        End If
                                    Next
                                Next
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.VersionLogSource(), ResourceStrings.PartialColumnError(), ex.Message)
                            End Try
                        End If
                    Else
                        ' With only one version at this date, every same-date record is copied,
                        ' partial columns included, and a later record for the same key overwrites
                        ' an earlier one.
                        For Each record In sameDateRecords
                            If Not row.ContainsKey(record.Key) Then
                                row.Add(record.Key, record.Label)
                            Else
                                row(record.Key) = record.Label
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.VersionLogSource(), ResourceStrings.BuildRowError(), ex.Message)
            End Try
            Return row
        End Function

        ''' <summary>
        ''' Returns the value column of the first row that the filter and sort select, or an empty
        ''' string when the table is Nothing, no row matches or that first row's value is DBNull;
        ''' later rows are never consulted.
        ''' </summary>
        Private Function GetVersionValue(versionDate As Date, versionTable As ItemHistory.FieldVersionDataTable, Optional onOrBefore As Boolean = False) As String
            Dim value As String = String.Empty
            If versionTable IsNot Nothing Then
                Dim filter As String
                Dim rows As DataRow()
                Dim sort As String
                If onOrBefore Then
                    ' The date is written in the invariant culture because DataTable filter
                    ' expressions read date literals that way whatever the thread culture.
                    filter = ResourceStrings.OnOrBeforeFilter() & versionDate.ToString(CultureInfo.InvariantCulture) & ResourceStrings.FilterEnd()
                    sort = ResourceStrings.OnOrBeforeSort()
                Else
                    filter = ResourceStrings.ExactFilter() & versionDate.ToString(CultureInfo.InvariantCulture) & ResourceStrings.FilterEnd()
                    sort = ResourceStrings.ExactSort()
                End If
                rows = versionTable.Select(filter, sort)
                For Each row As DataRow In rows
                    If row(ResourceStrings.ValueColumn()) Is DBNull.Value Then
                        Exit For
                    End If
                    value = CStr(row(ResourceStrings.ValueColumn()))
                    Exit For
                Next
            End If
            Return value
        End Function

        ''' <summary>
        ''' Returns the value of the first row whose sequence matches, or an empty string when none
        ''' matches or that value is DBNull.
        ''' </summary>
        Private Function GetVersionValue(sequence As Integer, versionTable As ItemHistory.FieldVersionDataTable) As String
            Dim value As String = String.Empty
            If versionTable IsNot Nothing Then
                ' The sequence is wrapped by StringFormat.Quotes before being appended to
                ' SequenceFilter.
                Dim filter As String = ResourceStrings.SequenceFilter() & StringFormat.Quotes(sequence)
                Dim rows As DataRow() = versionTable.Select(filter)
                For Each row As DataRow In rows
                    If row(ResourceStrings.ValueColumn()) Is DBNull.Value Then
                        Exit For
                    End If
                    value = CStr(row(ResourceStrings.ValueColumn()))
                    Exit For
                Next
            End If
            Return value
        End Function

        ''' <summary>
        ''' Disposes every stored version and empties the list when called with disposing True.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            Dim version As FileVersionInfo
            If Not _disposed Then
                If disposing Then
                    For Each version In InnerList
                        version.Dispose()
                    Next
                    InnerList.Clear()
                    InnerList.TrimToSize()
                End If
            End If
            ' The flag is set on every call, so only the first call does any work; a first call
            ' with disposing False means the versions are never disposed by this class.
            _disposed = True
        End Sub

        ''' <summary>
        ''' GC.SuppressFinalize tells the runtime not to run a finalizer for this object after
        ''' explicit disposal.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
