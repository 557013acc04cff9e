' Builds the pages of an export activity report from the task's log folder into grid, browser or
' HTML views. Load takes a page name and sends it to one builder, mostly by wrapping that page's
' content view in an ExportGridTarget and handing it to a fill method. BuildSummaryRows reads two
' XML logs into the datasets of an ActivityLogStore, sums per-library statistics into overall
' totals, then writes a summary section and one detail block per library. Grid builders follow a
' fixed order on the target: OnPrepare, rows, OnEndPage, then OnEnd in a Finally block. Progress
' goes to ProgressReporter as a percentage.
Imports System.IO
Imports System.Windows.Forms
Imports ExportWizard
Imports GridControls

Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Schema

Namespace ActivityLogExport

    Partial Public Class ActivityLogReport
        Inherits AppHost.ExportTaskBase

        ''' <summary>
        ''' Picks one page builder by matching the page name against the Strings2 page names. A name
        ''' that matches no case builds nothing. Each grid case casts its page view to ActivityPage
        ''' and uses its ContentView, so that view must be an ActivityPage or the DirectCast throws.
        ''' Several pages share a title string, and the Boolean flags differ between builders.
        ''' </summary>
        Public Overrides Sub Load(ByVal pageViewName As String)

            ' Cleared on every call, before any branch runs, so no page starts with the heading
            ' state left by the page built before it.
            m_isHeadingApplied = False

            Select Case pageViewName

                Case Strings2.SummaryPageName

                    ' The summary page is the one case built in this file; the other grid cases
                    ' call fill methods defined elsewhere in the class.
                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(SummaryPageView, ActivityPage).ContentView, Strings2.SummaryPageTitle)
                    BuildSummaryRows(processLogBase)

                Case Strings2.ComparisonPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(ComparisonPageView, ActivityPage).ContentView, Strings2.ComparisonPageTitle)
                    BuildComparisonReport(processLogBase)

                Case Strings2.ReportPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(ReportPageView, ActivityPage).ContentView, Strings2.ReportPageTitle)
                    BuildReport(processLogBase)

                Case Strings2.PopulatePageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(PopulatePageView, ActivityPage).ContentView, Strings2.ItemsPageTitle)
                    PopulateReport(processLogBase, True, True, True, True)

                Case Strings2.OptionsPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(OptionsPageView, ActivityPage).ContentView, Strings2.ItemsPageTitle)
                    FillReportWithOptions(processLogBase, True, True, True, True)

                Case Strings2.FillPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(FillPageView, ActivityPage).ContentView, Strings2.RowsPageTitle)
                    FillReport(processLogBase, True, True)

                Case Strings2.ActivityRowsPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(ActivityRowsPageView, ActivityPage).ContentView, Strings2.RowsPageTitle)
                    LoadActivityRows(processLogBase, True, True)

                Case Strings2.AllActivityRowsPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(AllActivityRowsPageView, ActivityPage).ContentView, Strings2.AllActivityRowsPageTitle)
                    LoadAllActivityRows(processLogBase)

                Case Strings2.FillReportPageName

                    Dim processLogBase As New ExportGridTarget(Me, DirectCast(FillReportPageView, ActivityPage).ContentView, Strings2.FillReportPageTitle)
                    FillReport(processLogBase)

                ' The activity log and document pages need no ExportGridTarget: one passes its
                ' view to a TaskReportBuilder, the other loads a browser.
                Case Strings2.ActivityLogPageName

                    ShowActivityLog()

                Case Strings2.DocumentPageName

                    LoadDocumentResource()

            End Select

        End Sub

        ''' <summary>
        ''' The base serialization runs first. LoadHtmlFile then gets the same file name, so it
        ''' works on whatever the base call left at that path.
        ''' </summary>
        Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
            MyBase.Serialize(pageViewName, fileName)
            LoadHtmlFile(fileName)
        End Sub

        ''' <summary>
        ''' Returns the inherited title when the flag is True and the unique title otherwise, with
        ''' no other cases.
        ''' </summary>
        Private Function ChooseSummaryTitle(ByVal inherit As Boolean) As String
            If inherit Then
                Return Strings2.InheritedSummaryTitle
            Else
                Return Strings2.UniqueSummaryTitle
            End If
        End Function

        ''' <summary>
        ''' Brackets the report build with two progress calls, 0 before and 100 after. Nothing
        ''' between them reports progress, so the bar jumps straight from start to end.
        ''' </summary>
        Private Sub ShowActivityLog()

            ProgressReporter.ReportProgress(Strings2.ActivityLogProgressText, 0)

            ' The output path joins ActivityLogPath and the file name directly with no separator
            ' added, so any separator must come from one of the two strings.
            Dim activityLogBuilder As New TaskReportBuilder(Me.TaskName, Me.TaskType, DirectCast(ActivityLogPageView, ActivityPage).ContentView, Me.ActivityLogPath & Strings2.ActivityLogFileName)

            activityLogBuilder.BuildReport()

            ProgressReporter.ReportProgress(Strings2.ActivityLogProgressText, 100)

        End Sub
        ''' <summary>
        ''' Shows an embedded document in the page's WebBrowser and picks one of two manifest
        ''' resources from the task type. Failures show an error page in the browser and are logged
        ''' instead of being thrown.
        ''' </summary>
        Private Sub LoadDocumentResource()

            Dim afterOpenWebBrowser As WebBrowser = Nothing
            Dim documentStream As Stream = Nothing

            Try

                afterOpenWebBrowser = DirectCast(DocumentPageView, ActivityPage).ContentView

                ' The check is a plain substring test on TaskType: any task type that contains the
                ' marker anywhere gets the alternate resource.
                If Not Me.TaskType.Contains(Strings2.DocumentTaskTypeMarker) Then
                    documentStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.DefaultDocumentResourceName)
                Else
                    documentStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.AlternateDocumentResourceName)
                End If

                ' GetManifestResourceStream returns Nothing when no resource has that name, so
                ' this branch is what shows the missing-document text instead of an empty browser.
                If (documentStream IsNot Nothing) Then
                    afterOpenWebBrowser.DocumentStream = documentStream

                    ' The browser reads the stream after this method returns, so it keeps the stream.
                    documentStream = Nothing
                Else
                    afterOpenWebBrowser.DocumentText = Strings2.DocumentMissingText
                End If

            Catch ex As Exception

                ' The exception message is placed between a fixed prefix and suffix to form the
                ' page text, then the full exception is logged.
                afterOpenWebBrowser.DocumentText = Strings2.DocumentErrorPrefix & ex.Message & Strings2.DocumentErrorSuffix
                Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.DocumentLogContext, ex)
            Finally
                ' The stream is closed here unless it was handed to the browser, which reads it
                ' after this method returns.
                If (documentStream IsNot Nothing) Then
                    documentStream.Close()
                    documentStream.Dispose()
                    documentStream = Nothing
                End If
            End Try


        End Sub


        ''' <summary>
        ''' Builds the summary page in two passes over the library settings rows. The first pass
        ''' sums each library's statistics rows into overall totals for the summary section. The
        ''' second pass sums them again per library and writes a detail block for each library that
        ''' has statistics. Rows go to the target in the order they are added, so the summary
        ''' section always comes before the details.
        ''' </summary>
        Private Sub BuildSummaryRows(ByVal processLogBase As ReportBuilder)

            ' Becomes True only after the statistics XML has been read without an exception. When
            ' it is True, the store was constructed and its process result is filled, which the
            ' code after the inner Try relies on.
            Dim displayTaskStatistics As Boolean = False
            Dim sharePointHelper As ActivityLogStore
            Dim ex As Exception
            Dim listProcessStatisticsDataTable As ExportProcessResult.ListProcessStatisticsDataTable
            Dim taskProcessDetailsRow As ExportProcessResult.TaskProcessDetailsRow
            Dim taskProcessDetailsDataTable As ExportProcessResult.TaskProcessDetailsDataTable

            Dim totalSize As Double
            Dim totalErrors As Integer
            Dim totalViews As Integer

            Dim exportedFolders As Integer
            Dim importedFiles As Integer
            Dim itemsUpdated As Integer
            Dim exportedFileVersions As Integer

            Dim sourceFoldersForExportedFolders As Integer
            Dim exportedFilesInsideExportedFiles As Integer
            Dim importedFileVersionsInsideImportedFiles As Integer
            Dim exportedSizeInsideExportedFiles As Double
            Dim overWrittenFiles As Integer
            Dim ignoredFilesDuringImport As Integer

            Dim sourceViewsOfExportedViews As Integer
            Dim ignoredViewsInExportedFolders As Integer
            Dim overWrittenViewsOnImportFolders As Integer
            Dim attachmentsForImportedFilteredSites As Integer

            Dim totalSizeInString As String = String.Empty
            Dim exportedSizeInString As String = String.Empty

            Dim filteredLibrary As LibrarySettings.LibraryDataTable

            Dim listLibraryCount As Integer = 0
            Dim exportedLibraryCount As Integer = 0
            Dim overallLibraryCount As Integer = 0
            Dim totalProcessingItems As Integer = 0

            Dim totalExportedFolders As Integer = 0
            Dim totalExportedFiles As Integer = 0
            Dim totalExportedFileVersions As Integer = 0
            Dim totalExportedViews As Integer = 0
            Dim totalExportedSize As Double = 0
            Dim totalFoldersCreated As Integer = 0
            Dim totalFilesExported As Integer = 0
            Dim totalFileVersionsExported As Integer = 0
            Dim totalFilesOverwritten As Integer = 0
            Dim totalFilesIgnored As Integer = 0
            Dim totalExportedFileSize As Double = 0
            Dim totalViewsCreated As Integer = 0
            Dim totalViewsOverWritten As Integer = 0
            Dim totalViewsIgnored As Integer = 0
            Dim totalAttachmentsExported As Integer = 0

            Dim listProcessStatisticsRows() As DataRow
            Dim listProcessStatisticsRow As ExportProcessResult.ListProcessStatisticsRow

            Dim libraryRow As LibrarySettings.LibraryRow

            ' Counts every settings row in the second pass, including libraries without
            ' statistics, and drives the progress percentage.
            Dim currentLibraryIndex As Integer = 0

            Dim sizeInString As String = String.Empty
            Dim sizeInMB As Double

            'declared the variable to iterate the expanded library
            Dim expandedLibraryIndex As Integer = 0

            'declared the variable to hold the added list Process statistics summary for the expanded library
            Dim listProcessStatisticsSummaryRow As DataRow

            Try

                ' Must come before any AddRow. This includes the error row the inner Catch may
                ' add.
                processLogBase.OnPrepare()

                Try
                    ' Built with empty strings and Nothing credentials, and used here only to hold
                    ' the two typed datasets that the XML files are read into.
                    sharePointHelper = New ActivityLogStore(String.Empty, String.Empty, DirectCast(Nothing, Net.ICredentials), DirectCast(Nothing, Net.ICredentials), Nothing, Nothing)

                    Dim exportStatisticsLogPath = Me.ActivityLogPath & Strings2.ProcessStatisticsFileName

                    ' If the statistics file is missing, the flag stays False and the page gets
                    ' only the no-statistics row further down.
                    If File.Exists(exportStatisticsLogPath) Then
                        CType(sharePointHelper.GetProcessResult(), DataSet).ReadXml(exportStatisticsLogPath)
                        displayTaskStatistics = True
                    End If

                    Dim importStatisticsLogPath = Me.ActivityLogPath & Strings2.LibrarySettingsFileName

                    ' The library settings file is optional here. If it is absent, only the
                    ' statistics dataset is loaded and the settings dataset stays as the store
                    ' provides it.
                    If File.Exists(importStatisticsLogPath) Then
                        CType(sharePointHelper.GetLibrarySettings(), DataSet).ReadXml(importStatisticsLogPath)
                    End If
                Catch ex
                    ' A failure in either read, or in constructing the store, is logged and its
                    ' message becomes a grid row. If the statistics read had already succeeded,
                    ' the summary is still built.
                    Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.SummaryLogContext, ex.Message)
                    processLogBase.AddRow(New Object() {ex.Message})
                End Try

                If displayTaskStatistics Then

                    listProcessStatisticsDataTable = sharePointHelper.GetProcessResult().ListProcessStatistics
                    taskProcessDetailsDataTable = sharePointHelper.GetProcessResult().TaskProcessDetails

                    taskProcessDetailsRow = Nothing
                    overallLibraryCount = 0
                    totalExportedFolders = 0
                    totalExportedFiles = 0
                    totalExportedViews = 0
                    totalExportedFileVersions = 0
                    totalExportedSize = 0.0
                    totalProcessingItems = 0
                    itemsUpdated = 0
                    exportedLibraryCount = 0
                    totalFoldersCreated = 0
                    totalFilesExported = 0
                    totalFileVersionsExported = 0
                    totalFilesIgnored = 0
                    totalFilesOverwritten = 0
                    totalExportedFileSize = 0.0
                    totalViewsCreated = 0
                    totalViewsOverWritten = 0
                    totalViewsIgnored = 0
                    totalAttachmentsExported = 0

                    ' The error figure for the summary comes from the single task details row.
                    ' With zero rows or more than one, it stays 0.
                    If taskProcessDetailsDataTable.Rows.Count = 1 Then
                        taskProcessDetailsRow = CType(taskProcessDetailsDataTable.Rows(0), ExportProcessResult.TaskProcessDetailsRow)
                        If taskProcessDetailsRow IsNot Nothing Then
                            itemsUpdated = taskProcessDetailsRow.TotalTaskErrorCount
                        End If
                    End If

                    If sharePointHelper.GetLibrarySettings() IsNot Nothing Then

                        filteredLibrary = sharePointHelper.GetLibrarySettings().Library()

                        currentLibraryIndex = 0

                        ' Also the progress denominator. It is only divided by inside the loop,
                        ' where at least one row exists, so it is never zero there.
                        listLibraryCount = filteredLibrary.Rows.Count
                        totalProcessingItems = listLibraryCount

                        For Each libraryRow In filteredLibrary.Rows

                            ' The library name goes through QuoteValue before it is appended to
                            ' the filter prefix. One library can match zero, one or several
                            ' statistics rows, and all matches are summed.
                            listProcessStatisticsRows = listProcessStatisticsDataTable.Select(Strings2.LibraryFilterPrefix & RemotingHelpers.CsvFormatter.QuoteValue(libraryRow.Name))

                            ' Per-library counters go back to zero for each library, so each
                            ' library's sums start fresh before they are added to the running
                            ' totals.
                            exportedFolders = 0
                            importedFiles = 0
                            exportedFileVersions = 0
                            totalSize = 0.0
                            totalErrors = 0
                            sourceFoldersForExportedFolders = 0
                            exportedFilesInsideExportedFiles = 0
                            importedFileVersionsInsideImportedFiles = 0
                            ignoredFilesDuringImport = 0
                            overWrittenFiles = 0
                            exportedSizeInsideExportedFiles = 0.0
                            totalViews = 0
                            sourceViewsOfExportedViews = 0
                            overWrittenViewsOnImportFolders = 0
                            ignoredViewsInExportedFolders = 0
                            attachmentsForImportedFilteredSites = 0

                            For Each listProcessStatisticsRow In listProcessStatisticsRows

                                ' Each statistics row has its own Try. If reading one field fails,
                                ' the fields already added from that row stay in the sums, the
                                ' remaining fields of that row are skipped, and the loop goes on
                                ' with the next row.
                                Try
                                    exportedFolders = exportedFolders + listProcessStatisticsRow.TotalFolders
                                    importedFiles = importedFiles + listProcessStatisticsRow.TotalFiles
                                    exportedFileVersions = exportedFileVersions + listProcessStatisticsRow.TotalFileVersions
                                    totalSize = totalSize + listProcessStatisticsRow.TotalSize
                                    totalErrors = totalErrors + listProcessStatisticsRow.TotalErrors

                                    sourceFoldersForExportedFolders = sourceFoldersForExportedFolders + listProcessStatisticsRow.FoldersCreated
                                    exportedFilesInsideExportedFiles = exportedFilesInsideExportedFiles + listProcessStatisticsRow.FilesExported
                                    importedFileVersionsInsideImportedFiles = importedFileVersionsInsideImportedFiles + listProcessStatisticsRow.FileVersionsExported
                                    ignoredFilesDuringImport = ignoredFilesDuringImport + listProcessStatisticsRow.FilesIgnored
                                    overWrittenFiles = overWrittenFiles + listProcessStatisticsRow.FilesOverwritten
                                    exportedSizeInsideExportedFiles = exportedSizeInsideExportedFiles + listProcessStatisticsRow.ExportedSize

                                    totalViews = totalViews + listProcessStatisticsRow.TotalViews
                                    sourceViewsOfExportedViews = sourceViewsOfExportedViews + listProcessStatisticsRow.ViewsCreated
                                    ignoredViewsInExportedFolders = ignoredViewsInExportedFolders + listProcessStatisticsRow.ViewsIgnored
                                    overWrittenViewsOnImportFolders = overWrittenViewsOnImportFolders + listProcessStatisticsRow.ViewsOverwritten

                                    attachmentsForImportedFilteredSites = attachmentsForImportedFilteredSites + listProcessStatisticsRow.AttachmentsCreated

                                Catch ex
                                    Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.SummaryLogContext, New Object() {Strings2.StatisticsErrorPrefix, ex.Message})
                                End Try

                            Next

                            ' Only libraries with at least one statistics row count as exported
                            ' and add to the totals. For example, five settings rows with
                            ' statistics for three of them give exportedLibraryCount 3, and only
                            ' those three add to the totals.
                            If listProcessStatisticsRows.Length() > 0 Then

                                exportedLibraryCount = exportedLibraryCount + 1

                                totalExportedFolders = totalExportedFolders + exportedFolders
                                totalExportedFiles = totalExportedFiles + importedFiles
                                totalExportedFileVersions = totalExportedFileVersions + exportedFileVersions
                                totalExportedSize = totalExportedSize + totalSize
                                totalFoldersCreated = totalFoldersCreated + sourceFoldersForExportedFolders
                                totalFilesExported = totalFilesExported + exportedFilesInsideExportedFiles
                                totalFileVersionsExported = totalFileVersionsExported + importedFileVersionsInsideImportedFiles
                                totalFilesOverwritten = totalFilesOverwritten + overWrittenFiles
                                totalFilesIgnored = totalFilesIgnored + ignoredFilesDuringImport
                                totalExportedFileSize = totalExportedFileSize + exportedSizeInsideExportedFiles
                                totalExportedViews = totalExportedViews + totalViews
                                totalViewsCreated = totalViewsCreated + sourceViewsOfExportedViews
                                totalViewsOverWritten = totalViewsOverWritten + overWrittenViewsOnImportFolders
                                totalViewsIgnored = totalViewsIgnored + ignoredViewsInExportedFolders
                                totalAttachmentsExported = totalAttachmentsExported + attachmentsForImportedFilteredSites

                            End If

                        Next


                        ' Sizes are first formatted with the kilobyte suffix. The checks below
                        ' switch to megabytes from 1024 upward.
                        totalSizeInString = String.Concat(totalExportedSize.ToString(Strings2.CountFormat), Strings2.KilobyteSuffix)

                        exportedSizeInString = String.Concat(totalExportedFileSize.ToString(Strings2.CountFormat), Strings2.KilobyteSuffix)

                        ' Divides by 1024 and rounds to one decimal. For example, 1536 becomes 1.5
                        ' and 2600 becomes 2.5390625, which rounds to 2.5. Below 1024 the kilobyte
                        ' text stays.
                        If totalExportedSize >= 1024 Then
                            sizeInMB = Math.Round(totalExportedSize / 1024, 1)
                            totalSizeInString = String.Concat(sizeInMB.ToString(Strings2.MegabyteFormat), Strings2.MegabyteSuffix)
                        End If

                        If totalExportedFileSize >= 1024 Then
                            sizeInMB = Math.Round(totalExportedFileSize / 1024, 1)
                            exportedSizeInString = String.Concat(sizeInMB.ToString(Strings2.MegabyteFormat), Strings2.MegabyteSuffix)
                        End If

                        ' Libraries without statistics are counted as the settings total minus the
                        ' exported ones. With 5 libraries and 3 exported this gives 2. With 3
                        ' libraries and all 3 exported it gives 0, and the check below then gives
                        ' 3 instead. The libraries row of the source section shows the settings total.
                        overallLibraryCount = totalProcessingItems - exportedLibraryCount
                        'Added code to handle if overall library count shows 0 and exported library count shows greater than 0 value.

                        If (overallLibraryCount <= 0) Then
                            overallLibraryCount = exportedLibraryCount
                        End If

                        ' Heading rows use the single-argument AddRow. Label and value rows pass
                        ' three False flags, and the two-column empty rows act as separators
                        ' between sections.
                        processLogBase.AddRow(New Object() {Strings2.SummaryHeading})
                        processLogBase.AddRow(New Object() {Strings2.SourceHeading})
                        ' Shows the number of settings rows, whether or not a library has
                        ' statistics.
                        processLogBase.AddRow(New Object() {Strings2.LibraryCountLabel, totalProcessingItems.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.TotalFoldersLabel, totalExportedFolders.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.TotalFilesLabel, totalExportedFiles.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.TotalFileVersionsLabel, totalExportedFileVersions.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.TotalViewsLabel, totalExportedViews.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.TotalSizeLabel, totalSizeInString}, False, False, False)
                        ' The errors row shows the task-level count from the task details row, not
                        ' a sum of the per-library error columns.
                        processLogBase.AddRow(New Object() {Strings2.TotalErrorsLabel, itemsUpdated.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {"", ""}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.ExportedHeading})
                        processLogBase.AddRow(New Object() {Strings2.ExportedLibrariesLabel, exportedLibraryCount.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.FoldersCreatedLabel, totalFoldersCreated.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.FilesExportedLabel, totalFilesExported.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.AttachmentsCreatedLabel, totalAttachmentsExported.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.FileVersionsExportedLabel, totalFileVersionsExported.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.FilesOverwrittenLabel, totalFilesOverwritten.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.FilesIgnoredLabel, totalFilesIgnored.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.ViewsCreatedLabel, totalViewsCreated.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.ViewsIgnoredLabel, totalViewsIgnored.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.ViewsOverwrittenLabel, totalViewsOverWritten.ToString(Strings2.CountFormat)}, False, False, False)
                        processLogBase.AddRow(New Object() {Strings2.ExportedSizeLabel, exportedSizeInString}, False, False, False)
                        processLogBase.AddRow(New Object() {"", ""}, False, False, False)

                        ' The details heading is written only when the settings table had at least
                        ' one library. An empty table yields just the summary section.
                        If listLibraryCount > 0 Then
                            processLogBase.AddRow(New Object() {Strings2.LibraryDetailsHeading}, True, False, False)
                        End If

                        expandedLibraryIndex = 0

                        ' The second pass repeats the same filter and sums, because the first pass
                        ' kept only overall totals. Detail blocks therefore follow the order of
                        ' the settings table.
                        For Each libraryRow In filteredLibrary.Rows

                            ' Unlike the first pass, this loop does not reset or add totalViews,
                            ' so the detail blocks have no views-total row.
                            listProcessStatisticsRows = listProcessStatisticsDataTable.Select(Strings2.LibraryFilterPrefix & RemotingHelpers.CsvFormatter.QuoteValue(libraryRow.Name))

                            exportedFolders = 0
                            importedFiles = 0
                            exportedFileVersions = 0
                            totalSize = 0.0
                            totalErrors = 0
                            sourceFoldersForExportedFolders = 0
                            exportedFilesInsideExportedFiles = 0
                            importedFileVersionsInsideImportedFiles = 0
                            ignoredFilesDuringImport = 0
                            overWrittenFiles = 0
                            exportedSizeInsideExportedFiles = 0.0
                            sourceViewsOfExportedViews = 0
                            ignoredViewsInExportedFolders = 0
                            overWrittenViewsOnImportFolders = 0
                            attachmentsForImportedFilteredSites = 0

                            For Each listProcessStatisticsRow In listProcessStatisticsRows

                                Try
                                    exportedFolders = exportedFolders + listProcessStatisticsRow.TotalFolders
                                    importedFiles = importedFiles + listProcessStatisticsRow.TotalFiles
                                    exportedFileVersions = exportedFileVersions + listProcessStatisticsRow.TotalFileVersions
                                    totalSize = totalSize + listProcessStatisticsRow.TotalSize
                                    totalErrors = totalErrors + listProcessStatisticsRow.TotalErrors

                                    sourceFoldersForExportedFolders = sourceFoldersForExportedFolders + listProcessStatisticsRow.FoldersCreated
                                    exportedFilesInsideExportedFiles = exportedFilesInsideExportedFiles + listProcessStatisticsRow.FilesExported
                                    importedFileVersionsInsideImportedFiles = importedFileVersionsInsideImportedFiles + listProcessStatisticsRow.FileVersionsExported
                                    ignoredFilesDuringImport = ignoredFilesDuringImport + listProcessStatisticsRow.FilesIgnored
                                    overWrittenFiles = overWrittenFiles + listProcessStatisticsRow.FilesOverwritten

                                    sourceViewsOfExportedViews = sourceViewsOfExportedViews + listProcessStatisticsRow.ViewsCreated
                                    overWrittenViewsOnImportFolders = overWrittenViewsOnImportFolders + listProcessStatisticsRow.ViewsOverwritten
                                    ignoredViewsInExportedFolders = ignoredViewsInExportedFolders + listProcessStatisticsRow.ViewsIgnored
                                    exportedSizeInsideExportedFiles = exportedSizeInsideExportedFiles + listProcessStatisticsRow.ExportedSize

                                    attachmentsForImportedFilteredSites = attachmentsForImportedFilteredSites + listProcessStatisticsRow.AttachmentsCreated

                                Catch ex
                                    Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.LibraryDetailsLogContext, New Object() {Strings2.StatisticsErrorPrefix, ex.Message})
                                End Try

                            Next

                            ' A library without statistics rows gets no detail block but still
                            ' moves the progress forward below.
                            If listProcessStatisticsRows.Length() > 0 Then

                                listProcessStatisticsSummaryRow = listProcessStatisticsRows(0)
                                ' Per-library sizes use the same kilobyte and megabyte rule as the
                                ' summary. exportedSizeInString is reused, so the summary's value
                                ' is overwritten only after it has been written.
                                sizeInString = String.Concat(totalSize.ToString(Strings2.CountFormat), Strings2.KilobyteSuffix)

                                exportedSizeInString = String.Concat(exportedSizeInsideExportedFiles.ToString(Strings2.CountFormat), Strings2.KilobyteSuffix)

                                If totalSize >= 1024 Then
                                    sizeInMB = Math.Round(totalSize / 1024, 1)
                                    sizeInString = String.Concat(sizeInMB.ToString(Strings2.MegabyteFormat), Strings2.MegabyteSuffix)
                                End If

                                If exportedSizeInsideExportedFiles >= 1024 Then
                                    sizeInMB = Math.Round(exportedSizeInsideExportedFiles / 1024, 1)
                                    exportedSizeInString = String.Concat(sizeInMB.ToString(Strings2.MegabyteFormat), Strings2.MegabyteSuffix)
                                End If


                                ' Counts only libraries that have statistics. With libraries A
                                ' (statistics), B (none) and C (statistics), the headings read 1
                                ' for A and 2 for C.
                                expandedLibraryIndex = expandedLibraryIndex + 1

                                ' Reads the name through the row indexer with a column name,
                                ' unlike the filter above, which uses the typed Name property.
                                processLogBase.AddRow(New Object() {expandedLibraryIndex & Strings2.LibraryNameSeparator & libraryRow(Strings2.LibraryNameColumn)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.SourceHeading}, True)
                                processLogBase.AddRow(New Object() {Strings2.TotalFoldersLabel, exportedFolders.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.TotalFilesLabel, importedFiles.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.TotalFileVersionsLabel, exportedFileVersions.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibrarySizeLabel, sizeInString}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryErrorsLabel, totalErrors.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {"", ""}, False, False, False)

                                processLogBase.AddRow(New Object() {Strings2.LibraryExportedHeading})
                                processLogBase.AddRow(New Object() {Strings2.LibraryFoldersCreatedLabel, sourceFoldersForExportedFolders.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryFilesExportedLabel, exportedFilesInsideExportedFiles.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryAttachmentsCreatedLabel, attachmentsForImportedFilteredSites.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryFileVersionsExportedLabel, importedFileVersionsInsideImportedFiles.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryFilesOverwrittenLabel, overWrittenFiles.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryFilesIgnoredLabel, ignoredFilesDuringImport.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryViewsCreatedLabel, sourceViewsOfExportedViews.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryViewsIgnoredLabel, ignoredViewsInExportedFolders.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryViewsOverwrittenLabel, overWrittenViewsOnImportFolders.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {Strings2.LibraryExportedSizeLabel, exportedSizeInString}, False, False, False)
                                ' The same per-library error sum appears twice in the block, once
                                ' under the library errors label and once under the total errors
                                ' label.
                                processLogBase.AddRow(New Object() {Strings2.TotalErrorsLabel, totalErrors.ToString(Strings2.CountFormat)}, False, False, False)
                                processLogBase.AddRow(New Object() {"", ""}, False, False, False)

                            End If

                            currentLibraryIndex = currentLibraryIndex + 1
                            ' Uses floating division and CInt rounding. With three libraries, the
                            ' steps report 33, 67 and 100, one per settings row.
                            ProgressReporter.ReportProgress(processLogBase.ProcessText, CInt(currentLibraryIndex / listLibraryCount * 100))

                        Next

                    End If

                Else
                    ' Written when the statistics file was missing or could not be read. Any read
                    ' error row added earlier stays above it.
                    processLogBase.AddRow(New Object() {Strings2.NoStatisticsText}, False, False, False)
                End If

                ' Reached only on the normal path. OnEnd in the Finally block runs either way.
                processLogBase.OnEndPage()

                ProgressReporter.ReportProgress(processLogBase.ProcessText, 100)

            Catch ex
                ' An exception here is only logged. No error row is added, and the page keeps any
                ' rows written before the failure.
                Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.SummaryLogContext, ex.Message)
            Finally
                sharePointHelper = Nothing
                ' Runs even after an exception, so the target is always closed, including when
                ' OnPrepare itself threw.
                processLogBase.OnEnd()
            End Try

        End Sub

    End Class

End Namespace
