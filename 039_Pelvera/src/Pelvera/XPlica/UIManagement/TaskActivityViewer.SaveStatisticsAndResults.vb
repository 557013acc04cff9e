' Builds two report tables from files left in the activity log folder and hands each to
' OpenXmlManager.Write for the given file. SaveTaskStatistics reads one XML file of per-pair
' counts and turns each child element into a row, then adds a totals row. SaveTaskResults loads up
' to three XML datasets into a TaskRunnerCore instance and writes sections in a fixed order: task
' details, list and library pairs with their content types and column mappings, then user property
' mapping. Both report progress through processStatusUpdater, going from 0 to 100, and both build
' rows through AddRow. Both log exceptions instead of raising them, so one bad file or row does
' not stop the export. Every input path is ActivityLogPath joined to a file name by plain string
' concatenation, so ActivityLogPath must already end with a directory separator.
Imports System.IO
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Controls
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.Schema.ExportProcessResult
Imports Pelvera.XPlica.Exporting.Schema.LibrarySettings
Imports My.Resources
Imports StringFormat = Pelvera.Windows.Application.Text.StringFormat

Namespace Pelvera.XPlica.UIManagement
Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

#Region " Private Methods "


#Region " Execute Task Reporting "

    ''' <summary>
    ''' Writes the statistics table under the Summary name. Column labels are stored as the first
    ''' data row, so the written table starts with its own header. The inner Try covers reading and
    ''' parsing. The outer Try covers the progress calls and the write. The Finally disposes the
    ''' table on every path.
    ''' </summary>
    Private Sub SaveTaskStatistics(ByVal fileName As String)
        ' Created before the Try so the Finally block can dispose it even when building the rows
        ' fails.
        Dim statisticsTable As DataTable = New DataTable

        Try
            ' A failure anywhere while building rows is logged here, and execution still reaches
            ' the write below. The file then holds the header and any rows added before the
            ' failure.
            Try
                ' Progress starts at 0 and is set to 100 just before writing. No intermediate
                ' values are reported while elements are processed.
                processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessManagementPreparingStatistics, 0)

                statisticsTable.Columns.Add(MessageConstants.Source)
                statisticsTable.Columns.Add(MessageConstants.Destination)
                statisticsTable.Columns.Add(MessageConstants.ListItems)
                statisticsTable.Columns.Add(MessageConstants.Documents)
                statisticsTable.Columns.Add(MessageConstants.Folders)
                statisticsTable.Columns.Add(MessageConstants.Webparts)

                Dim headerRow As DataRow = statisticsTable.NewRow
                headerRow(MessageConstants.Source) = MessageConstants.Source
                headerRow(MessageConstants.Destination) = MessageConstants.Destination
                ' Only the list item column shows a label (ListItems_Text) that differs from its
                ' column name. Every other column uses its own name as its label.
                headerRow(MessageConstants.ListItems) = MessageConstants.ListItems_Text
                headerRow(MessageConstants.Documents) = MessageConstants.Documents
                headerRow(MessageConstants.Folders) = MessageConstants.Folders
                headerRow(MessageConstants.Webparts) = MessageConstants.Webparts
                statisticsTable.Rows.Add(headerRow)

                ' If this file does not exist, no data rows are added and only the header row is
                ' written.
                Dim listResultFilePath As String = ActivityLogPath & XPlicaTaskConstants.TaskStatisticsResultFileName

                If File.Exists(listResultFilePath) Then
                    Dim result As XElement = XElement.Load(listResultFilePath)
                    ' Only direct children of the root are read. Each child describes one source
                    ' and destination pair and becomes one row.
                    Dim itemElements As IEnumerable(Of XElement) = result.Elements

                    ' These totals are summed across every element whose attributes all parsed. An
                    ' element that fails adds nothing to them.
                    Dim totalListItemsCreated As Double = 0
                    Dim totalListItemsUpdated As Double = 0
                    Dim totalListItemsUnchanged As Double = 0

                    Dim totalDocumentsCreated As Double = 0
                    Dim totalDocumentsUpdated As Double = 0
                    Dim totalDocumentsUnChanged As Double = 0

                    Dim totalFoldersCreated As Double = 0
                    Dim totalFoldersUpdated As Double = 0
                    Dim totalFoldersUnChanged As Double = 0

                    Dim totalWebPartsCreated As Double = 0
                    Dim totalWebPartsUpdated As Double = 0
                    Dim totalWebPartsUnChanged As Double = 0

                    If Not itemElements Is Nothing AndAlso itemElements.Count() > 0 Then
                        For Each sourceItem As XElement In itemElements.ToList()
                            ' The per-element counters are declared inside the loop, so each
                            ' element starts from zero.
                            Dim itemListItemCreatedCount As Double = 0
                            Dim itemListItemUpdatedCount As Double = 0
                            Dim itemListItemUnchangedCount As Double = 0

                            Dim itemDocumentsCreatedCount As Double = 0
                            Dim itemDocumentsUpdatedCount As Double = 0
                            Dim itemDocumentsUnChangedCount As Double = 0

                            Dim itemFoldersCreatedCount As Double = 0
                            Dim itemFoldersUpdatedCount As Double = 0
                            Dim itemFoldersUnChangedCount As Double = 0

                            Dim itemWebPartsCreatedCount As Double = 0
                            Dim itemWebPartsUpdatedCount As Double = 0
                            Dim itemWebPartsUnChangedCount As Double = 0

                            Dim sourceName As String = String.Empty
                            Dim destinationName As String = String.Empty

                            ' The whole element is handled as one unit. A missing attribute makes
                            ' .Value throw on Nothing, and non-numeric text makes Double.Parse
                            ' throw. In either case the element gets no row and adds nothing to
                            ' the totals, because AddRow and the summing come after all twelve
                            ' parses. For example, an element with RecordsCreated="5" but no
                            ' DocumentsCreated attribute is skipped entirely.
                            Try
                                sourceName = sourceItem.Attribute(XMLValues.Source).Value
                                destinationName = sourceItem.Attribute(XMLValues.Destination).Value

                                ' An attribute that is present but empty counts as 0, while a
                                ' missing attribute throws. Double.Parse uses the current culture,
                                ' so RecordsCreated="12" gives 12.
                                itemListItemCreatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.RecordsCreated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.RecordsCreated).Value))
                                itemListItemUpdatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.RecordsUpdated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.RecordsUpdated).Value))
                                itemListItemUnchangedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.RecordsUnchanged).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.RecordsUnchanged).Value))

                                itemDocumentsCreatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.DocumentsCreated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.DocumentsCreated).Value))
                                itemDocumentsUpdatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.DocumentsUpdated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.DocumentsUpdated).Value))
                                itemDocumentsUnChangedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.DocumentsUnchanged).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.DocumentsUnchanged).Value))

                                itemFoldersCreatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.FoldersCreated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.FoldersCreated).Value))
                                itemFoldersUpdatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.FoldersUpdated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.FoldersUpdated).Value))
                                itemFoldersUnChangedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.FoldersUnChanged).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.FoldersUnChanged).Value))

                                itemWebPartsCreatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.WebPartsCreated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.WebPartsCreated).Value))
                                itemWebPartsUpdatedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.WebPartsUpdated).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.WebPartsUpdated).Value))
                                itemWebPartsUnChangedCount = If(String.IsNullOrEmpty(sourceItem.Attribute(XMLValues.WebPartsUnChanged).Value), 0, Double.Parse(sourceItem.Attribute(XMLValues.WebPartsUnChanged).Value))

                                ' Each category cell is one string. It combines the created,
                                ' updated and unchanged counts through
                                ' ProcessManagementStatisticsFormat, with each number formatted by
                                ' StatisticsNumberFormat. The table therefore holds text, not
                                ' numeric values.
                                AddRow(statisticsTable, _
                                    New Object() {sourceName, _
                                        destinationName, _
                                        String.Format(Messages.ProcessManagementStatisticsFormat, _
                                        itemListItemCreatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemListItemUpdatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemListItemUnchangedCount.ToString(MessageConstants.StatisticsNumberFormat)), _
                                        String.Format(Messages.ProcessManagementStatisticsFormat, _
                                        itemDocumentsCreatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemDocumentsUpdatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemDocumentsUnChangedCount.ToString(MessageConstants.StatisticsNumberFormat)), _
                                        String.Format(Messages.ProcessManagementStatisticsFormat, _
                                        itemFoldersCreatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemFoldersUpdatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemFoldersUnChangedCount.ToString(MessageConstants.StatisticsNumberFormat)), _
                                         String.Format(Messages.ProcessManagementStatisticsFormat, _
                                        itemWebPartsCreatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemWebPartsUpdatedCount.ToString(MessageConstants.StatisticsNumberFormat), _
                                        itemWebPartsUnChangedCount.ToString(MessageConstants.StatisticsNumberFormat))})

                                ' Totals are added only after AddRow succeeds, so the totals row
                                ' equals the sum of the rows shown. For example, two elements with
                                ' RecordsCreated 3 and 4 give a list item created total of 7.
                                totalListItemsCreated += itemListItemCreatedCount
                                totalListItemsUpdated += itemListItemUpdatedCount
                                totalListItemsUnchanged += itemListItemUnchangedCount

                                totalDocumentsCreated += itemDocumentsCreatedCount
                                totalDocumentsUpdated += itemDocumentsUpdatedCount
                                totalDocumentsUnChanged += itemDocumentsUnChangedCount

                                totalFoldersCreated += itemFoldersCreatedCount
                                totalFoldersUpdated += itemFoldersUpdatedCount
                                totalFoldersUnChanged += itemFoldersUnChangedCount

                                totalWebPartsCreated += itemWebPartsCreatedCount
                                totalWebPartsUpdated += itemWebPartsUpdatedCount
                                totalWebPartsUnChanged += itemWebPartsUnChangedCount

                            Catch ex As Exception
                                ' The failure is logged and the loop moves on to the next element.
                                ' Elements already added are kept.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                                       Messages.ProcessManagementContinuingTaskActivityLogExport, ex.Message)
                            End Try
                        Next

                        ' The totals row has an empty Source cell and the ListItems label in the
                        ' Destination cell. It is added whenever the file had at least one child
                        ' element, even if every element failed; all totals are then 0.
                        AddRow(statisticsTable, _
                            New Object() {String.Empty, MessageConstants.ListItems, _
                                String.Format(Messages.ProcessManagementStatisticsFormat, _
                                totalListItemsCreated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalListItemsUpdated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalListItemsUnchanged.ToString(MessageConstants.StatisticsNumberFormat)), _
                                 String.Format(Messages.ProcessManagementStatisticsFormat, _
                                totalDocumentsCreated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalDocumentsUpdated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalDocumentsUnChanged.ToString(MessageConstants.StatisticsNumberFormat)), _
                                 String.Format(Messages.ProcessManagementStatisticsFormat, _
                                totalFoldersCreated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalFoldersUpdated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalFoldersUnChanged.ToString(MessageConstants.StatisticsNumberFormat)), _
                                  String.Format(Messages.ProcessManagementStatisticsFormat, _
                                totalWebPartsCreated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalWebPartsUpdated.ToString(MessageConstants.StatisticsNumberFormat), _
                                totalWebPartsUnChanged.ToString(MessageConstants.StatisticsNumberFormat))})
                    End If
                End If

            Catch ex As Exception
                ' Catches failures such as malformed XML from XElement.Load, then falls through to
                ' write the rows built so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                       Messages.ProcessManagementContinuingTaskActivityLogExport, ex.Message)
            End Try

            ' Progress is set to 100 before the write starts. The bar then switches to marquee
            ' style because the write reports no progress of its own.
            processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessManagementCompilingStatistics, 100)
            processStatusUpdater.MarqueeStyle = True
            ' The table is written under the Summary name to the file passed in by the caller.
            OpenXmlManager.Write(fileName, MessageConstants.Summary, statisticsTable)

        Catch ex As Exception
            ' This outer handler covers the progress calls and the write. Failures from row
            ' building were already handled by the inner block.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                   Messages.ProcessManagementContinuingTaskActivityLogExport, ex.Message)
        Finally
            ' The table is released on every path, including when the write throws.
            If (Not statisticsTable Is Nothing) Then
                statisticsTable.Dispose()
                statisticsTable = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Writes the results table under the Results name. Sections are added only when the list item
    ''' results file was loaded. Otherwise a single no-data row is written. The table is written
    ''' only when it holds more than its header row.
    ''' </summary>
    Private Sub SaveTaskResults(ByVal fileName As String)
        ' Used only as a container for three typed datasets. It is built with empty strings, False
        ' flags, Nothing and default authentication modes, and no task is run with it.
        Dim taskCore As TaskRunnerCore = Nothing
        ' Becomes True only when the list item results file exists and loads. The library settings
        ' and mapping files alone do not produce any report sections.
        Dim taskResultsPresent As Boolean = False
        Dim resultTable As DataTable = New DataTable

        Try
            processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessManagementPreparingResult, 0)

            resultTable.Columns.Add(MessageConstants.Category)
            resultTable.Columns.Add(MessageConstants.Items)
            resultTable.Columns.Add(MessageConstants.DataSets)
            resultTable.Columns.Add(MessageConstants.Remarks)

            Dim headerRow As DataRow = resultTable.NewRow
            headerRow(MessageConstants.Category) = MessageConstants.Category
            headerRow(MessageConstants.Items) = MessageConstants.Items
            headerRow(MessageConstants.DataSets) = MessageConstants.DataSets
            ' The header leaves the Remarks column empty. Later rows use that column for pair
            ' remarks and content type origin.
            resultTable.Rows.Add(headerRow)


            ' Loading failures are logged and whatever loaded before the failure is kept. If the
            ' constructor or the first ReadXml throws, taskResultsPresent stays False and only the
            ' no-data row is written.
            Try
                taskCore = New TaskRunnerCore("", "", False, False, False, Nothing, Nothing, SPAuthenticationMode.Default, SPAuthenticationMode.Default, Nothing, Nothing)


                ' The flag is set after ReadXml returns, so a file that exists but fails to load
                ' still counts as absent.
                If (File.Exists(ActivityLogPath & ResultFileConstants.ListItemResultsFileName)) Then
                    taskCore.ListItemProcessCountSet.ReadXml(ActivityLogPath & ResultFileConstants.ListItemResultsFileName)
                    taskResultsPresent = True
                End If

                If (File.Exists(ActivityLogPath & ResultFileConstants.LibrarySettingsFileName)) Then
                    taskCore.LibrarySettingsSet.ReadXml(ActivityLogPath & ResultFileConstants.LibrarySettingsFileName)
                End If

                If (File.Exists(ActivityLogPath & ResultFileConstants.MappingFileName)) Then
                    taskCore.MappingDataSet.ReadXml(ActivityLogPath & ResultFileConstants.MappingFileName)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                       Messages.ProcessManagementContinuingAPISettingsLogExport, ex.Message)
            End Try

            ' Every section below reads from taskCore, which exists whenever this flag is True.
            If (taskResultsPresent) Then
                Dim listProcessStats = taskCore.ListItemProcessCountSet.ListProcessStatistics
                Dim taskProcessDetails As TaskProcessDetailsDataTable = taskCore.ListItemProcessCountSet.TaskProcessDetails
                Dim taskDetailsRow As TaskProcessDetailsRow = Nothing

                ' The task details section appears only when there is exactly one details row.
                ' Zero or several rows skip the section without a message.
                If taskProcessDetails.Rows.Count = 1 Then
                    taskDetailsRow = DirectCast(taskProcessDetails.Rows.Item(0), TaskProcessDetailsRow)
                    If (Not taskDetailsRow Is Nothing) Then
                        Dim containsExtractionError As Boolean = taskDetailsRow.DoesContainExtractionError
                        Dim errorCount As Integer = taskDetailsRow.TotalTaskErrorCount
                        ' This value is stored as text. A null field stays empty and so never
                        ' matches MessageConstants.Yes.
                        Dim doesMetadataFileExist As String = String.Empty
                        If (Not taskDetailsRow.IsDoesMetadataFileExistNull()) Then
                            doesMetadataFileExist = taskDetailsRow.DoesMetadataFileExist
                        End If
                        ' Controls whether the metadata extraction rows are shown. Only the exact
                        ' text MessageConstants.Yes turns them on.
                        Dim showDocumentMetaDetails As Boolean = IIf(doesMetadataFileExist = MessageConstants.Yes, True, False)

                        ' Section layout: a row with the category in the first column, then rows
                        ' with an empty first cell and the property and value in the next two
                        ' columns.
                        AddRow(resultTable, New Object() {MessageConstants.TaskDetails}) ' Category,Property,Value
                        AddRow(resultTable, New Object() {String.Empty, MessageConstants.TaskProperty, MessageConstants.Items})
                        ' Null user names are shown as MessageConstants.NotAvailable instead of an
                        ' empty cell.
                        Dim sourceUser As String = MessageConstants.NotAvailable
                        Dim destinationUser As String = MessageConstants.NotAvailable
                        If Not taskDetailsRow.IsSourceDomainUserNameNull Then
                            sourceUser = taskDetailsRow.SourceDomainUserName
                        End If
                        If Not taskDetailsRow.IsDestinationDomainUserNameNull Then
                            destinationUser = taskDetailsRow.DestinationDomainUserName
                        End If
                        AddRow(resultTable, New Object() {String.Empty, MessageConstants.SourceUser, sourceUser})
                        AddRow(resultTable, New Object() {String.Empty, MessageConstants.DestinationUser, destinationUser})

                        ' The batch file row appears only for the folder content update task type.
                        ' A null field is shown as an empty value.
                        If TaskType = MessageConstants.ScheduledTaskFolderContentUpdate Then
                            Dim batchFileExist As String = String.Empty
                            If (Not taskDetailsRow.IsDoesBatchFileExistNull()) Then
                                batchFileExist = taskDetailsRow.DoesBatchFileExist
                            End If
                            AddRow(resultTable, New Object() {String.Empty, MessageConstants.BatchFileExist, batchFileExist})
                        End If

                        AddRow(resultTable, New Object() {String.Empty, MessageConstants.DoesMetadataFileExist, doesMetadataFileExist})

                        ' The error location points to the extraction error file in the activity
                        ' log folder when errors occurred. Otherwise it shows the
                        ' NoDocumentMetadataExtractionError text.
                        If showDocumentMetaDetails Then
                            AddRow(resultTable, New Object() {String.Empty, MessageConstants.DocumentMetadataExtractionError, IIf(containsExtractionError, MessageConstants.YesValue, MessageConstants.NoValue)})
                            If containsExtractionError = True Then
                                AddRow(resultTable, New Object() {String.Empty, MessageConstants.DocumentMetadataFailureLogLocation, ActivityLogPath & ResultFileConstants.DocumentMetadataExtractionErrors})
                            Else
                                AddRow(resultTable, New Object() {String.Empty, MessageConstants.DocumentMetadataFailureLogLocation, MessageConstants.NoDocumentMetadataExtractionError})
                            End If
                        End If
                        ' A one-cell empty row separates the task details from the library
                        ' section.
                        AddRow(resultTable, New Object() {String.Empty})
                    End If
                End If


                ' When the settings file was absent, every table below is empty, so the loop adds
                ' nothing.
                If Not taskCore.LibrarySettingsSet Is Nothing Then


                    Dim exportLibraryPairRows As ExportLibraryPairDataTable = taskCore.LibrarySettingsSet.ExportLibraryPair
                    Dim exportLibraryPairRowCount As Integer = exportLibraryPairRows.Rows.Count
                    Dim libRows As LibraryDataTable = taskCore.LibrarySettingsSet.Library
                    Dim contentTypeRows As ContentTypeDataTable = taskCore.LibrarySettingsSet.ContentType
                    Dim libraryColumnRows As LibraryColumnDataTable = taskCore.LibrarySettingsSet.LibraryColumn
                    Dim associatedFieldRows As AssociatedFieldDataTable = taskCore.LibrarySettingsSet.AssociatedField
                    Dim externalContentTypeRows As ExternalContentTypeDataTable = taskCore.LibrarySettingsSet.ExternalContentType


                    ' Reassigned from ExportIndex for each pair so that labels are one-based. For
                    ' example, ExportIndex 0 gives count 1 and the label "1" followed by
                    ' MessageConstants.Pair.
                    Dim count As Integer = 1
                    ' The library heading is added only when at least one pair exists.
                    If exportLibraryPairRowCount > 0 Then
                        AddRow(resultTable, New Object() {MessageConstants.ListLibrary, String.Empty, String.Empty})
                    End If
                    For Each exportLibRow As ExportLibraryPairRow In exportLibraryPairRows.Rows

                        Dim exportIndex As Integer = exportLibRow.ExportIndex
                        Dim sourceLibraryUrl As String = exportLibRow.SourceName
                        Dim destinationLibraryUrl As String = exportLibRow.DestinationName

                        ' Rows.Find looks up the Library table by its primary key using the URL.
                        ' If either library is not found, the pair is left out together with its
                        ' content type and column sections.
                        Dim sourceLibRow As LibraryRow = DirectCast(libRows.Rows.Find(sourceLibraryUrl), LibraryRow)
                        Dim destLibRow As LibraryRow = DirectCast(libRows.Rows.Find(destinationLibraryUrl), LibraryRow)
                        If Not sourceLibRow Is Nothing AndAlso Not destLibRow Is Nothing Then

                            ' The label follows the stored export index, not the loop position.
                            ' Gaps or out-of-order indexes therefore appear in the labels as they
                            ' are.
                            count = exportIndex + 1
                            AddRow(resultTable, New Object() {count & MessageConstants.Pair, sourceLibraryUrl, destinationLibraryUrl, exportLibRow.Remarks})

                            ' External content type rows are matched by the pair's export index.
                            ' Content types are matched by the destination library's name. Both
                            ' lists are sorted by name.
                            Dim exportedColumnList As DataRow() = externalContentTypeRows.Select(FilterExpr.IndexMapping & StringFormat.Quotes(exportIndex), SortLiteral.Name_ASC)

                            Dim exportedContentTypeList As DataRow() = contentTypeRows.Select(FilterExpr.Library_ID & StringFormat.Quotes(destLibRow.Name), SortLiteral.Name_ASC)

                            ' The section depends on the external content type rows. The content
                            ' type list only serves to decide each row's Yes or No.
                            If exportedColumnList.Length > 0 Then
                                ' Names are lower-cased on both sides, so "Title" and "title"
                                ' match.
                                Dim contentTypeNames As New List(Of String)
                                AddRow(resultTable, New Object() {MessageConstants.ContentTypes, MessageConstants.ExportedContentTypes})
                                AddRow(resultTable, New Object() {String.Empty, MessageConstants.Name, MessageConstants.ExportStatus})

                                For Each contentType As ContentTypeRow In exportedContentTypeList
                                    contentTypeNames.Add(contentType.Name.ToLowerInvariant)
                                Next

                                For Each column As ExternalContentTypeRow In exportedColumnList
                                    Try
                                        Dim exported As String = IIf(contentTypeNames.Contains(column.Name.ToLowerInvariant), MessageConstants.Yes, MessageConstants.No)
                                        ' columns whose names exists in exported content types are considered as exported because the only way to export a content type column is by attaching it to content type
                                        Dim exportheader As String = ""
                                        ' Fills the Remarks column with the origin of the content
                                        ' type column. A type not listed here leaves that cell
                                        ' empty.
                                        Select Case column.Type
                                            Case ExternalContentTypeRowType.Site
                                                exportheader = MessageConstants.ContentTypes_Site
                                            Case ExternalContentTypeRowType.SourceList
                                                exportheader = MessageConstants.ContentTypes_List_Source
                                            Case ExternalContentTypeRowType.DestinationList
                                                exportheader = MessageConstants.ContentTypes_List_Destination
                                        End Select
                                        AddRow(resultTable, New Object() {String.Empty, column.Name, exported, exportheader})
                                    Catch ex As Exception
                                        ' Logs the failure and moves on to the next column. Rows
                                        ' already added stay in the table.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                                           Messages.ProcessManagementContinuingAPISettingsLogExport, ex.Message)
                                    End Try
                                Next
                            End If

                            ' Column mappings are matched by the same export index and sorted by
                            ' source column name.
                            Dim mappedFieldList As DataRow() = associatedFieldRows.Select(FilterExpr.IndexMapping & StringFormat.Quotes(exportIndex), SortLiteral.SourceColumnName_ASC)
                            If mappedFieldList.Length > 0 Then
                                AddRow(resultTable, New Object() {MessageConstants.ColumnExportHeading, MessageConstants.TargetColumn})
                                AddRow(resultTable, New Object() {String.Empty, MessageConstants.SourceColumn, MessageConstants.TargetColumn, MessageConstants.ExportStatus})
                                ' Declared outside the loop but reassigned at the start of each
                                ' iteration. A row that throws mid-way is skipped, so stale values
                                ' never reach a later row.
                                Dim required As Boolean = False
                                Dim columnSourceType As SourceType = SourceType.List
                                Dim libColName As String
                                For Each libColumn As AssociatedFieldRow In mappedFieldList
                                    Try
                                        required = libColumn.Required
                                        columnSourceType = libColumn.SourceType
                                        libColName = libColumn.Name
                                        ' The target type is added in brackets only when it is not
                                        ' empty. The source type is always bracketed, even when
                                        ' empty. For example, name Title with type Text gives
                                        ' Title, OpeningBracket, Text, ClosingBracket.
                                        If libColumn.Type <> String.Empty Then
                                            libColName = libColName & MessageConstants.OpeningBracket & libColumn.Type & MessageConstants.ClosingBracket
                                        End If
                                        ' Fourth column: SourceType.List shows the source list
                                        ' label, and any other value shows the destination list
                                        ' label. The Mandatory text follows the target name when
                                        ' Required is set.
                                        AddRow(resultTable, New Object() {String.Empty, _
                                                                             libColumn.SourceColumnName & MessageConstants.OpeningBracket & libColumn.SourceColumnType & MessageConstants.ClosingBracket, _
                                                                             libColName & IIf(required, MessageConstants.Mandatory, ""),
                                                                             IIf(columnSourceType = SourceType.List, MessageConstants.ContentTypes_List_Source, MessageConstants.ContentTypes_List_Destination)})
                                    Catch ex As Exception
                                        ' Logs the failure and continues with the next mapped
                                        ' column.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                                            Messages.ProcessManagementContinuingAPISettingsLogExport, ex.Message)
                                    End Try
                                Next
                            End If
                        End If

                    Next

                End If

                ' This section runs for every pair-independent mapping dataset, even when the
                ' mapping file was not loaded.
                If Not taskCore.MappingDataSet Is Nothing Then
                    Try
                        ' DataTableCollection returns Nothing for an unknown table name. In that
                        ' case the heading below is added before the Rows access throws, and the
                        ' error is logged, leaving a heading with no rows.
                        Dim userPropertyMappingRows = taskCore.MappingDataSet.Tables(TableNameValues.UserPropertyMapping)
                        AddRow(resultTable, New Object() {MessageConstants.UserPropertyMapping, String.Empty, String.Empty, String.Empty})
                        If userPropertyMappingRows.Rows.Count > 0 Then
                            AddRow(resultTable, New Object() {String.Empty, MessageConstants.SourceProperty, MessageConstants.TargetProperty, String.Empty})
                            For Each row As DataRow In userPropertyMappingRows.Rows
                                AddRow(resultTable, New Object() {String.Empty, row(ColumnNameValues.SourceProperty), row(ColumnNameValues.TargetProperty), String.Empty})
                            Next
                        Else
                            ' An empty mapping table still gets a row stating no data is
                            ' available, so the heading never stands alone.
                            AddRow(resultTable, New Object() {String.Empty, Messages.ProcessManagementNoDataAvailable, String.Empty, String.Empty})
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                           Messages.ProcessManagementContinuingUserPropertyMappingExport, ex.Message)
                    End Try
                End If
            Else
                ' With no list item results, this single row is the only content. That gives the
                ' table two rows, so it is still written.
                AddRow(resultTable, New Object() {Messages.ProcessManagementNoDataToExport})
            End If

            processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessManagementCompilingResult, 100)
            ' A table holding only its header row is not written. The file is then left unchanged
            ' by this method.
            If resultTable.Rows.Count > 1 Then
                OpenXmlManager.Write(fileName, MessageConstants.Results, resultTable)
            End If
        Catch ex As Exception
            ' Covers table building, the progress call and the write. Failures are logged and the
            ' method returns normally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.XPlicaTaskUIManagement, _
                       Messages.ProcessManagementContinuingAPISettingsLogExport, ex.Message)
        Finally
            ' Only the reference is dropped. The result table is not disposed here, unlike the
            ' statistics table.
            taskCore = Nothing
        End Try

    End Sub

#End Region ' Execute Task Reporting

#End Region ' Private Methods

End Class
End Namespace
