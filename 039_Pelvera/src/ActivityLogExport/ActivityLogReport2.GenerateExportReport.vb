' Builds an export summary report from two XML files in the activity log folder: a process-result
' dataset with per-list statistics and task details, and a library-settings dataset listing the
' libraries. Both are loaded into an ActivityLogStore. The library settings are then walked twice.
' The first pass sums the statistics rows matched to each library by name into grand totals, and
' the second pass writes a numbered section for each library that has matching rows. Sizes are
' written with a megabyte suffix, or divided by 1024 and given a gigabyte suffix from 1024 upward.
' Report output is bracketed by OnPrepare and OnEnd, and progress goes to ProgressReporter after
' each library.
Imports System.IO

Imports ExportWizard
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Exporting.Schema

Namespace ActivityLogExport
Partial Public Class ActivityLogReport2
    Inherits AppHost.ExportTaskBase

    ''' <summary>
    ''' The method that handles the report generation.
    ''' </summary>
    ''' <param name="report">The report object being used to generate the reports.</param>
    Private Sub GenerateExportReport(ByVal report As ReportWriter)
        ' Becomes True only once the result file exists and its ReadXml call returns without
        ' throwing. It gates the whole summary; while it is False, the report gets only the
        ' no-data row. A failure while reading the settings file later leaves it True.
        Dim bSingleSiteCollection As Boolean = False
        Dim processDB As ActivityLogStore = Nothing
        Try
            ' OnPrepare runs before any row is added, and the outer Finally pairs it with OnEnd
            ' even when the body throws.
            report.OnPrepare()

            Try
                ' The store is built with empty strings and Nothing arguments. Here it is used
                ' only as a holder for the two datasets read from disk.
                processDB = New ActivityLogStore("", "", Nothing, Nothing, SPAuthenticationMode.Default, SPAuthenticationMode.Default)
                ' The path is joined by plain concatenation, so any directory separator must
                ' already be part of one of the two parts.
                Dim resultXML As String = ActivityLogPath & Strings2.ProcessResultFileName()

                If File.Exists(resultXML) Then
                    processDB.GetProcessResult().ReadXml(resultXML)
                    ' The flag is set after the read, so a read that throws leaves it False and
                    ' the report falls through to the no-data branch.
                    bSingleSiteCollection = True
                End If
                Dim exportedConfigXML As String = ActivityLogPath & Strings2.LibrarySettingsFileName()
                If File.Exists(exportedConfigXML) Then
                    processDB.GetLibrarySettings().ReadXml(exportedConfigXML)
                End If

            Catch exp As Exception
                ' The exception message is both logged and written into the report as a
                ' header-style row. The method then goes on, so a settings-file failure after a
                ' good result read still produces the summary, with that message above it.
                Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ReportMethodName(), exp.Message)
                report.AddRow(New Object() {exp.Message}, True, False, False)
            End Try

            If bSingleSiteCollection Then
                ' Both tables come from the same result dataset: per-list statistics for the
                ' library totals, and task details for the overall error count.
                Dim exportProcess As ExportProcessResult.ListProcessStatisticsDataTable = processDB.GetProcessResult().ListProcessStatistics
                Dim errors As ExportProcessResult.TaskProcessDetailsDataTable = processDB.GetProcessResult().TaskProcessDetails
                Dim errorrow As ExportProcessResult.TaskProcessDetailsRow = Nothing

                Dim totalFolderCount As Integer = 0
                Dim totalFileCount As Integer = 0
                Dim totalfileVersionCount As Integer = 0
                Dim totalFileSize As Double = 0
                Dim viewCount As Integer = 0
                Dim totalErrorCount As Integer = 0
                Dim totalWarnings As Integer = 0
                Dim totalLibCount As Integer = 0
                Dim totalLibCountSpecified As Integer = 0
                Dim FoldersCreated As Integer = 0
                Dim FilesCreated As Integer = 0
                Dim FileVersionsCreated As Integer = 0
                Dim FilesIgnored As Integer = 0
                Dim FilesOverwritten As Integer = 0
                Dim totalFolderExportSize As Double = 0.0

                Dim ViewsCreated As Integer = 0
                Dim ViewsIgnored As Integer = 0
                Dim ViewsOverwritten As Integer = 0

                Dim attachmentFilesTotal As Integer = 0

                ' The error total is read only when exactly one task-detail row exists. With zero
                ' or several rows it stays 0, even when per-library statistics carry errors.
                If errors.Rows.Count = 1 Then
                    errorrow = errors.Rows(0)
                    If errorrow IsNot Nothing Then
                        totalErrorCount = errorrow.TotalTaskErrorCount
                    End If
                End If

                If processDB.GetLibrarySettings() IsNot Nothing Then

                    Dim libRows As LibrarySettings.LibraryDataTable = processDB.GetLibrarySettings().Library
                    Dim libIndex As Integer = 0

                    ' This count is the settings row count, not the number of libraries exported.
                    ' It is the divisor for progress in the second loop, which runs only when the
                    ' count is above zero.
                    Dim librowscount = libRows.Rows.Count
                    totalLibCount = librowscount
                    For Each libRow As LibrarySettings.LibraryRow In libRows.Rows
                        ' Selects the statistics rows for this library, using a filter prefix plus
                        ' the name passed through ToFilter. A library can match several rows, and
                        ' all of them are summed.
                        Dim processRows As DataRow() = exportProcess.Select(Strings2.LibraryNameFilter() _
                            & RemotingHelpers.CsvFormatter.ToFilter(libRow.Name))

                        Dim libtotalFolderCount As Integer = 0
                        Dim libtotalFileCount As Integer = 0
                        Dim libtotalfileVersionCount As Integer = 0
                        Dim libtotalFileSize As Double = 0
                        Dim libviewCount As Integer = 0

                        Dim libTotalErrors As Integer = 0
                        Dim libFoldersCreated As Integer = 0
                        Dim libFilesCreated As Integer = 0
                        Dim libFileVersionsCreated As Integer = 0
                        Dim libFilesIgnored As Integer = 0
                        Dim libFilesOverwritten As Integer = 0
                        Dim libtotalFolderExportSize As Double = 0.0
                        Dim libViewsCreated As Integer = 0
                        Dim lilibViewsIgnored As Integer = 0
                        Dim libViewsOverwritten As Integer = 0
                        Dim libattachmentFilesTotal As Integer = 0

                        ' The fields are added one by one inside the Try. If a field accessor
                        ' throws part way through a row, the fields before it stay added and the
                        ' rest of that row is skipped. The error is logged and the loop moves to
                        ' the next row.
                        For Each processrw As ExportProcessResult.ListProcessStatisticsRow In processRows
                            Try
                                libtotalFolderCount += processrw.TotalFolders
                                libtotalFileCount += processrw.TotalFiles
                                libtotalfileVersionCount += processrw.TotalFileVersions
                                libtotalFileSize += processrw.TotalSize

                                libTotalErrors += processrw.TotalErrors
                                libFoldersCreated += processrw.FoldersCreated
                                libFilesCreated += processrw.FilesExported
                                libFileVersionsCreated += processrw.FileVersionsExported
                                libFilesIgnored += processrw.FilesIgnored
                                libFilesOverwritten += processrw.FilesOverwritten
                                libtotalFolderExportSize += processrw.ExportedSize
                                libviewCount += processrw.TotalViews
                                libViewsCreated += processrw.ViewsCreated
                                lilibViewsIgnored += processrw.ViewsIgnored
                                libViewsOverwritten += processrw.ViewsOverwritten
                                libattachmentFilesTotal += processrw.AttachmentsCreated
                            Catch exSub As Exception
                                Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ReportMethodName(), Strings2.ErrorPrefix(), exSub.Message)
                            End Try

                        Next

                        ' Only libraries with at least one matching row count as exported and feed
                        ' the grand totals. For example, 5 settings rows of which 3 have
                        ' statistics give totalLibCount 5 and totalLibCountSpecified 3.
                        If processRows.Length > 0 Then
                            totalLibCountSpecified += 1
                            totalFolderCount += libtotalFolderCount
                            totalFileCount += libtotalFileCount
                            totalfileVersionCount += libtotalfileVersionCount
                            totalFileSize += libtotalFileSize
                            FoldersCreated += libFoldersCreated
                            FilesCreated += libFilesCreated
                            FileVersionsCreated += libFileVersionsCreated
                            FilesIgnored += libFilesIgnored
                            FilesOverwritten += libFilesOverwritten
                            totalFolderExportSize += libtotalFolderExportSize
                            viewCount += libviewCount
                            ViewsCreated += libViewsCreated
                            ViewsIgnored += lilibViewsIgnored
                            ViewsOverwritten += libViewsOverwritten
                            attachmentFilesTotal += libattachmentFilesTotal
                        End If

                    Next

                    ' Each size is formatted as megabytes first and replaced below once it reaches
                    ' 1024. For example, 1536 becomes 1.5 with the gigabyte suffix, while 1023.9
                    ' keeps the megabyte suffix. The format string is applied after the
                    ' one-decimal rounding.
                    Dim totalSize As String = totalFileSize.ToString(Strings2.SizeFormat()) + Strings2.MegabyteSuffix()
                    Dim folderTotalSize As String = totalFolderExportSize.ToString(Strings2.SizeFormat()) + Strings2.MegabyteSuffix()

                    If totalFileSize >= 1024 Then
                        Dim totalSize1 As Double = Math.Round((CDbl(totalFileSize) / CDbl(1024)), 1)
                        totalSize = totalSize1.ToString(Strings2.SizeFormat()) + Strings2.GigabyteSuffix()
                    End If
                    If totalFolderExportSize >= 1024 Then
                        Dim totalSize1 As Double = Math.Round((CDbl(totalFolderExportSize) / CDbl(1024)), 1)
                        folderTotalSize = totalSize1.ToString(Strings2.SizeFormat()) + Strings2.GigabyteSuffix()
                    End If

                    ' Libraries in the settings with no matching result rows are counted here.
                    ' When there are none, the exported count is used instead. For example, 5
                    ' settings rows with 3 matched gives 2, and 3 rows with all 3 matched gives 3.
                    ' The libraries row of the source statistics shows the total settings count.
                    totalWarnings = totalLibCount - totalLibCountSpecified
                    If totalWarnings <= 0 Then
                        totalWarnings = totalLibCountSpecified
                    End If

                    ' Header rows pass True as the first flag and value rows pass False. The three
                    ' trailing flags are the same in every call except that first one.
                    report.AddRow(New Object() {Strings2.ExportSummaryHeader()}, True, False, False)

                    report.AddRow(New Object() {Strings2.SourceStatisticsHeader()}, True, False, False)

                    ' Add statistic rows to the report
                    report.AddRow(New Object() {Strings2.LibrariesLabel(), totalLibCount}, False, False, False)
                    ' The source figures are the summed source-side statistics of the matched
                    ' libraries. Only the libraries row above uses the full settings count.
                    report.AddRow(New Object() {Strings2.FoldersLabel(), totalFolderCount}, False, False, False)
                    report.AddRow(New Object() {Strings2.FilesLabel(), totalFileCount}, False, False, False)
                    report.AddRow(New Object() {Strings2.FileVersionsLabel(), totalfileVersionCount}, False, False, False)
                    report.AddRow(New Object() {Strings2.ViewsLabel(), viewCount}, False, False, False)
                    report.AddRow(New Object() {Strings2.TotalSizeLabel(), totalSize}, False, False, False)
                    ' This is the task-level count taken from the single task-detail row, not a
                    ' sum of the per-library TotalErrors values.
                    report.AddRow(New Object() {Strings2.ErrorsLabel(), totalErrorCount}, False, False, False)
                    ' A two-cell empty row acts as the blank separator between sections, here and
                    ' after each library block.
                    report.AddRow(New Object() {"", ""}, False, False, False)

                    ' Add statistic rows to the report
                    report.AddRow(New Object() {Strings2.ExportStatisticsHeader()}, True, False, False)

                    ' Counts the libraries that had at least one statistics row, the same value as
                    ' the detail sections numbered below.
                    report.AddRow(New Object() {Strings2.LibrariesExportedLabel(), totalLibCountSpecified}, False, False, False)
                    report.AddRow(New Object() {Strings2.FoldersCreatedLabel(), FoldersCreated}, False, False, False)
                    report.AddRow(New Object() {Strings2.FilesExportedLabel(), FilesCreated}, False, False, False)
                    report.AddRow(New Object() {Strings2.AttachmentsExportedLabel(), attachmentFilesTotal}, False, False, False)
                    report.AddRow(New Object() {Strings2.FileVersionsExportedLabel(), FileVersionsCreated}, False, False, False)
                    report.AddRow(New Object() {Strings2.FilesOverwrittenLabel(), FilesOverwritten}, False, False, False)
                    report.AddRow(New Object() {Strings2.FilesIgnoredLabel(), FilesIgnored}, False, False, False)
                    report.AddRow(New Object() {Strings2.ViewsCreatedLabel(), ViewsCreated}, False, False, False)
                    report.AddRow(New Object() {Strings2.ViewsIgnoredLabel(), ViewsIgnored}, False, False, False)
                    report.AddRow(New Object() {Strings2.ViewsOverwrittenLabel(), ViewsOverwritten}, False, False, False)
                    report.AddRow(New Object() {Strings2.ExportedSizeLabel(), folderTotalSize}, False, False, False)
                    report.AddRow(New Object() {"", ""}, False, False, False)

                    ' The detail header is written whenever the settings list any library, even if
                    ' none of them matched a statistics row and no sections follow.
                    If librowscount > 0 Then
                        report.AddRow(New Object() {Strings2.LibraryDetailsHeader()}, True, False, False)
                    End If
                    Dim exportedlibcount As Integer = 0

                    ' The second pass runs the same select and the same sums again per library.
                    ' Any change to the filter or to the fields summed must be made in both loops,
                    ' or the sections will disagree with the totals.
                    For Each libRow As LibrarySettings.LibraryRow In libRows.Rows

                        Dim processRows As DataRow() = exportProcess.Select(Strings2.LibraryNameFilter() _
                            & RemotingHelpers.CsvFormatter.ToFilter(libRow.Name))

                        Dim folderLocalCount As Integer = 0
                        Dim fileLocalCount As Integer = 0
                        Dim fileVersionLocalCount As Integer = 0
                        Dim totalLocalFileSize As Double = 0

                        Dim localErrors As Integer = 0
                        Dim foldersLocalCreated As Integer = 0
                        Dim filesLocalIgnored As Integer = 0
                        Dim filesLocalOverwritten As Integer = 0
                        Dim filesLocalExported As Integer = 0
                        Dim fileVersionsLocalExported As Integer = 0
                        Dim totalLocalFolderExportSize As Double = 0.0
                        Dim viewsLocalCreated As Integer = 0
                        Dim viewsLocalIgnored As Integer = 0
                        Dim viewsLocalOverwritten As Integer = 0
                        Dim attachmentLocalTotal As Integer = 0

                        For Each processrw As ExportProcessResult.ListProcessStatisticsRow In processRows
                            Try
                                folderLocalCount += processrw.TotalFolders
                                fileLocalCount += processrw.TotalFiles
                                fileVersionLocalCount += processrw.TotalFileVersions
                                totalLocalFileSize += processrw.TotalSize

                                localErrors += processrw.TotalErrors
                                foldersLocalCreated += processrw.FoldersCreated
                                filesLocalExported += processrw.FilesExported
                                fileVersionsLocalExported += processrw.FileVersionsExported
                                filesLocalIgnored += processrw.FilesIgnored
                                filesLocalOverwritten += processrw.FilesOverwritten
                                viewsLocalCreated += processrw.ViewsCreated
                                viewsLocalIgnored += processrw.ViewsIgnored
                                viewsLocalOverwritten += processrw.ViewsOverwritten
                                totalLocalFolderExportSize += processrw.ExportedSize
                                attachmentLocalTotal += processrw.AttachmentsCreated
                            Catch exSub As Exception
                                ' This logs under the library-details method name, so failures in
                                ' this pass can be told apart from those in the totals pass.
                                Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.LibraryDetailsMethodName(), Strings2.ErrorPrefix(), exSub.Message)
                            End Try

                        Next

                        ' Libraries without statistics rows get no section and do not advance
                        ' exportedlibcount. The section numbers therefore stay consecutive: with
                        ' libraries A, B, C where only A and C match, the sections are numbered 1
                        ' and 2.
                        If processRows.Length > 0 Then
                            Dim totalSize1 As String
                            totalSize1 = totalLocalFileSize.ToString(Strings2.SizeFormat()) + Strings2.MegabyteSuffix()
                            Dim folderTotalSize1 As String = totalLocalFolderExportSize.ToString(Strings2.SizeFormat()) + Strings2.MegabyteSuffix()

                            ' The per-library sizes follow the same rule as the totals, switching
                            ' to the gigabyte suffix at 1024 with one-decimal rounding.
                            If totalLocalFileSize >= 1024 Then
                                Dim localSize As Double = Math.Round((CDbl(totalLocalFileSize) / CDbl(1024)), 1)
                                totalSize1 = localSize.ToString(Strings2.SizeFormat()) + Strings2.GigabyteSuffix()
                            End If
                            If totalLocalFolderExportSize >= 1024 Then
                                Dim localSize As Double = Math.Round((CDbl(totalLocalFolderExportSize) / CDbl(1024)), 1)
                                folderTotalSize1 = localSize.ToString(Strings2.SizeFormat()) + Strings2.GigabyteSuffix()
                            End If

                            exportedlibcount += 1

                            ' The heading is the running export number, a separator, then the
                            ' value of the library's title column, read by column name from the
                            ' settings row.
                            report.AddRow(New Object() {exportedlibcount & Strings2.NumberSeparator() & libRow(Strings2.LibraryTitleColumn())}, False, False, False)
                            report.AddRow(New Object() {Strings2.SourceStatisticsHeader()}, True, False, False)
                            report.AddRow(New Object() {Strings2.FoldersLabel(), folderLocalCount}, False, False, False)
                            report.AddRow(New Object() {Strings2.FilesLabel(), fileLocalCount}, False, False, False)
                            report.AddRow(New Object() {Strings2.FileVersionsLabel(), fileVersionLocalCount}, False, False, False)

                            report.AddRow(New Object() {Strings2.LibrarySizeLabel(), totalSize1}, False, False, False)
                            ' The library's summed TotalErrors value is written here under the
                            ' source heading, and again at the end of the export block.
                            report.AddRow(New Object() {Strings2.LibraryErrorsLabel(), localErrors}, False, False, False)
                            report.AddRow(New Object() {"", ""}, False, False, False)

                            report.AddRow(New Object() {Strings2.LibraryExportHeader()}, True, False, False)
                            ' Add statistic rows to the report
                            report.AddRow(New Object() {Strings2.LibraryFoldersCreatedLabel(), foldersLocalCreated}, False, False, False)

                            report.AddRow(New Object() {Strings2.LibraryFilesExportedLabel(), filesLocalExported}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryAttachmentsLabel(), attachmentLocalTotal}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryFileVersionsLabel(), fileVersionsLocalExported}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryFilesOverwrittenLabel(), filesLocalOverwritten}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryFilesIgnoredLabel(), filesLocalIgnored}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryViewsCreatedLabel(), viewsLocalCreated}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryViewsIgnoredLabel(), viewsLocalIgnored}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryViewsOverwrittenLabel(), viewsLocalOverwritten}, False, False, False)
                            report.AddRow(New Object() {Strings2.LibraryExportedSizeLabel(), folderTotalSize1}, False, False, False)
                            report.AddRow(New Object() {Strings2.ErrorsLabel(), localErrors}, False, False, False)
                            report.AddRow(New Object() {"", ""}, False, False, False)

                        End If

                        ' libIndex advances for every settings row, matched or not, so progress
                        ' reaches 100 on the last library. With 4 libraries it reports 25, 50, 75,
                        ' 100. With 3 libraries, 1/3*100 is 33.33, and CInt rounds it to 33.
                        libIndex += 1
                        ProgressReporter.SetWorkDone(report.ProcessText, CInt(libIndex / librowscount * 100))
                    Next

                End If
            Else
                ' Reached when the result file was missing or failed to load. The report then
                ' holds just this one row between OnPrepare and OnEnd.
                report.AddRow(New Object() {Strings2.NoDataMessage()}, False, False, False)
            End If
            ' OnEndPage and the final 100 percent update run on both branches. An exception
            ' earlier in the body skips both of them, but the Finally still calls OnEnd.
            report.OnEndPage()
            ProgressReporter.SetWorkDone(report.ProcessText, 100)
        Catch exp As Exception
            ' Unlike the load-time catch, this one only logs and writes nothing into the report,
            ' so a failure while writing rows leaves the report truncated at that point.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogSource(), Strings2.ReportMethodName(), exp.Message)

        Finally
            ' Clearing the local reference is the only handling of the store. OnEnd is called on
            ' every path, after success or after a logged exception.
            processDB = Nothing
            report.OnEnd()
        End Try

    End Sub

End Class
End Namespace
