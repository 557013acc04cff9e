' Builds a statistics report for an export task from two XML files under ActivityLogPath: the
' result file fills the session's Current data set and the settings file fills TaskSettings.
' RunExport prepares the writer and loads both files. When libraries are configured, it walks them
' twice: first to sum each library's statistics rows into overall totals, then to write one block
' per library while reporting progress to UpdateHost. TaskType decides whether the totals block is
' written and which layout the library blocks use. Failures are logged through ErrorLog, and the
' writer's OnEnd runs however the method exits.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings
Imports Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult

Namespace ActivityLogExport
    Partial Public Class ActivityLogExporter
        Inherits AppUtilities.ExportJobBase


        ''' <summary>
        ''' Writes the whole report through pageWriter in the order OnPrepare, AddRow calls,
        ''' OnEndPage, OnEnd. OnEnd sits in Finally, so it runs after a normal end, after the outer
        ''' catch's early Return, or after any exception.
        ''' </summary>
        Private Sub RunExport(ByVal pageWriter As ReportWriter)
            Dim taskSession As SharePointSession = Nothing
            ' hasResult becomes True only after the result file has been read without an
            ' exception, and it alone decides between building statistics and writing the single
            ' cqr row.
            Dim hasResult As Boolean = False
            Try
                pageWriter.OnPrepare()
                Dim resultFile As String = Nothing
                Dim settingsFile As String = Nothing
                ' The inner Try keeps a load failure from ending the report: the message is logged
                ' and written as a row, and the code below still runs with whatever was loaded
                ' before the failure. If the settings file fails to load, for example, hasResult
                ' is already True and statistics are still built from the result data.
                Try
                    ' The session serves here only as the holder of the Current and TaskSettings
                    ' data sets that the two files are read into.
                    taskSession = New SharePointSession("", "", Nothing, CType(4, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode))
                    resultFile = ActivityLogPath & ResourceStrings.crq
                    ' A missing activity log is not an error: hasResult stays False and the report holds
                    ' only the cqr row.
                    If IO.File.Exists(resultFile) Then
                        taskSession.Current.ReadXml(resultFile)
                        hasResult = True
                    End If
                    ' The settings file is optional; when it is absent TaskSettings keeps whatever
                    ' the session was constructed with, and its library table decides whether any
                    ' per-library output appears.
                    settingsFile = ActivityLogPath & ResourceStrings.crr
                    If (IO.File.Exists(settingsFile)) Then
                        taskSession.TaskSettings.ReadXml(settingsFile)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Д, ResourceStrings.crs, ex.Message)
                    ' The error text goes into the report as a one-cell row with the first flag
                    ' True, the same form the heading rows below use.
                    pageWriter.AddRow(New Object() {ex.Message}, True, False, False, "")
                End Try
                If (hasResult) Then
                    Dim statisticsTable As ListProcessStatisticsDataTable = taskSession.Current.ListProcessStatistics
                    Dim detailsTable As TaskProcessDetailsDataTable = taskSession.Current.TaskProcessDetails
                    Dim detailsRow As TaskProcessDetailsRow = Nothing
                    Dim allFolders As Integer = 0
                    Dim processedLibraries As Integer = 0
                    Dim allFiles As Integer = 0
                    Dim allVersions As Integer = 0
                    Dim allSize As Double = 0
                    Dim remainingLibraries As Integer = 0
                    Dim taskErrors As Integer = 0
                    Dim allFoldersCreated As Integer = 0
                    Dim allFoldersDeleted As Integer = 0
                    Dim allFilesExported As Integer = 0
                    Dim allFilesDeleted As Integer = 0
                    Dim allVersionsExported As Integer = 0
                    Dim allFilesIgnored As Integer = 0
                    Dim allErrors As Integer = 0
                    Dim otherSize As Double = 0
                    ' The task-wide error count is taken only when the details table has exactly
                    ' one row; an empty table or several rows leave taskErrors at 0.
                    If (detailsTable.Rows.Count = 1) Then
                        detailsRow = DirectCast(detailsTable.Rows(0), TaskProcessDetailsRow)
                        If (Not (detailsRow Is Nothing)) Then
                            taskErrors = detailsRow.TotalTaskErrorCount
                        End If
                    End If
                    ' When TaskSettings is Nothing, no further rows are written before OnEndPage,
                    ' not even the cqr row.
                    If (Not (taskSession.TaskSettings) Is Nothing) Then
                        Dim libraryTable As LibraryDataTable = taskSession.TaskSettings.Library
                        ' libraryCount is the divisor for progress. It is used only inside the libraryCount > 0
                        ' branch, so it is never zero there.
                        Dim libraryCount As Integer = libraryTable.Rows.Count
                        Dim libraryIndex As Integer = 0
                        If (libraryCount > 0) Then
                            ' First pass: totals every library's statistics so the summary block
                            ' can be written before any per-library block.
                            For Each settingsLibrary As LibraryRow In libraryTable.Rows
                                ' Statistics rows are matched to a settings library by a
                                ' DataTable.Select filter made from ResourceStrings.crt followed
                                ' by the quoted library name. A library with no statistics gives
                                ' an empty array, not an error.
                                Dim libraryRows As DataRow() = statisticsTable.Select(ResourceStrings.crt & Pelvera.Windows.Application.Text.StringFormat.Quotes(settingsLibrary.Name))
                                Dim libraryFolders As Integer = 0
                                Dim libraryFiles As Integer = 0
                                Dim libraryVersions As Integer = 0
                                Dim librarySize As Double = 0
                                Dim libraryErrors As Integer = 0
                                Dim libraryCreatedFolders As Integer = 0
                                Dim libraryDeletedFolders As Integer = 0
                                Dim libraryExportedFiles As Integer = 0
                                Dim libraryExportedVersions As Integer = 0
                                Dim libraryIgnoredFiles As Integer = 0
                                Dim libraryCreatedFiles As Integer = 0
                                Dim libraryDeletedFiles As Integer = 0
                                Dim ac As Double = 0
                                For Each statRow As ListProcessStatisticsRow In libraryRows
                                    ' A failure on one statistics row is logged and the loop moves
                                    ' to the next row. Fields summed from that row before the
                                    ' failing property stay in the library's counters, and the
                                    ' rest of that row is skipped.
                                    Try
                                        libraryFolders += statRow.TotalFolders
                                        libraryFiles += statRow.TotalFiles
                                        libraryVersions += statRow.TotalFileVersions
                                        libraryErrors += statRow.TotalErrors
                                        libraryCreatedFolders += statRow.FoldersCreated
                                        libraryDeletedFolders += statRow.FoldersDeleted
                                        libraryExportedFiles += statRow.FilesExported
                                        libraryExportedVersions += statRow.FileVersionsExported
                                        libraryIgnoredFiles += statRow.FilesIgnored
                                        libraryCreatedFiles += statRow.FilesCreated
                                        libraryDeletedFiles += statRow.FilesDeleted
                                    Catch statError As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Д, ResourceStrings.crs, ResourceStrings.cru, statError.Message)
                                    End Try
                                Next

                                ' Only libraries with at least one statistics row count toward processedLibraries
                                ' and the overall totals.
                                If (libraryRows.Length > 0) Then
                                    processedLibraries += 1
                                    allFolders += libraryFolders
                                    allFiles += libraryFiles
                                    allVersions += libraryVersions
                                    allSize += librarySize
                                    allFoldersCreated += libraryCreatedFolders
                                    allFoldersDeleted += libraryDeletedFolders
                                    ' Exported and created files are reported as one figure: a
                                    ' library with 4 exported and 2 created files adds 6 here.
                                    allFilesExported += libraryExportedFiles + libraryCreatedFiles
                                    allFilesDeleted += libraryDeletedFiles
                                    allVersionsExported += libraryExportedVersions
                                    allFilesIgnored += libraryIgnoredFiles
                                    allErrors += libraryErrors
                                End If
                            Next
                            Dim sizeText As String = CStr(allSize) & ResourceStrings.crv
                            Dim otherSizeText As String = CStr(otherSize) & ResourceStrings.crv

                            ' With 5 libraries of which 3 have statistics this gives 2. When all 4
                            ' of 4 have statistics the result 0 is replaced by 4.
                            remainingLibraries = libraryCount - processedLibraries
                            If (remainingLibraries <= 0) Then
                                remainingLibraries = processedLibraries
                            End If
                            ' This heading row is written for every task type once libraries
                            ' exist; only the figures under it depend on TaskType.
                            pageWriter.AddRow(New Object() {ResourceStrings.crw}, True, False, False, "")
                            ' The overall summary rows are written only for the К task type; other
                            ' task types go straight to the per-library blocks.
                            If (TaskType = ResourceStrings.К) Then
                                pageWriter.AddRow(New Object() {ResourceStrings.crx, processedLibraries}, False, False, False, "")
                                pageWriter.AddRow(New Object() {ResourceStrings.cry, allFoldersCreated}, False, False, False, "")
                                pageWriter.AddRow(New Object() {ResourceStrings.crz, allFoldersDeleted}, False, False, False, "")
                                pageWriter.AddRow(New Object() {ResourceStrings.csa, allFilesExported}, False, False, False, "")
                                pageWriter.AddRow(New Object() {ResourceStrings.csb, allFilesDeleted}, False, False, False, "")
                                pageWriter.AddRow(New Object() {ResourceStrings.csc, allFilesIgnored}, False, False, False, "")
                                pageWriter.AddRow(New Object() {ResourceStrings.csd, allErrors}, False, False, False, "")
                                ' A row of two empty cells separates the summary from the
                                ' per-library section.
                                pageWriter.AddRow(New Object() {"", ""}, False, False, False, "")
                                If (libraryCount > 0) Then
                                    pageWriter.AddRow(New Object() {ResourceStrings.cse}, True, False, False, "")
                                End If
                            End If
                            ' Second pass repeats the same Select and sums for each library, with
                            ' all counters restarting at zero, this time to write one block per
                            ' library that has statistics rows.
                            For Each sectionLibrary As LibraryRow In libraryTable.Rows
                                Dim libraryRows As DataRow() = statisticsTable.Select(ResourceStrings.crt & Pelvera.Windows.Application.Text.StringFormat.Quotes(sectionLibrary.Name))
                                Dim sectionCount As Integer = 0
                                Dim libraryFolders As Integer = 0
                                Dim sectionFiles As Integer = 0
                                Dim sectionVersions As Integer = 0
                                Dim sectionErrors As Integer = 0
                                Dim sectionCreatedFolders As Integer = 0
                                Dim sectionExportedFiles As Integer = 0
                                Dim ah As Integer = 0
                                Dim sectionCreatedFiles As Integer = 0
                                Dim sectionDeletedFiles As Integer = 0
                                Dim sectionDeletedFolders As Integer = 0
                                Dim sectionIgnoredFiles As Integer = 0
                                Dim ac As Double = 0
                                For Each sectionStat As ListProcessStatisticsRow In libraryRows
                                    Try
                                        libraryFolders += sectionStat.TotalFolders
                                        sectionFiles += sectionStat.TotalFiles
                                        sectionVersions += sectionStat.TotalFileVersions
                                        sectionErrors += sectionStat.TotalErrors
                                        sectionCreatedFolders += sectionStat.FoldersCreated
                                        sectionExportedFiles += sectionStat.FilesExported
                                        sectionIgnoredFiles += sectionStat.FilesIgnored
                                        sectionCreatedFiles += sectionStat.FilesCreated
                                        sectionDeletedFiles += sectionStat.FilesDeleted
                                        sectionDeletedFolders += sectionStat.FoldersDeleted
                                    Catch sectionError As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Д, ResourceStrings.csf, ResourceStrings.cru, sectionError.Message)
                                    End Try
                                Next

                                ' The cha task type gets a layout with csj and csm heading rows
                                ' and errors before ignored files. Other task types get a flat
                                ' list that labels ignored files and errors with csq and csr and
                                ' lists them in that order.
                                If TaskType = ResourceStrings.cha Then
                                    If (libraryRows.Length > 0) Then
                                        Dim firstRow As DataRow = libraryRows(0)
                                        sectionCount += 1
                                        pageWriter.AddRow(New Object() {ResourceStrings.csg, sectionLibrary(ResourceStrings.bqs)}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csh, libraryFolders}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csi, sectionFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csj}, True, False, False, "")
                                        ' As in the totals, exported and created files are shown
                                        ' as a single figure.
                                        pageWriter.AddRow(New Object() {ResourceStrings.csk, sectionExportedFiles + sectionCreatedFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csl, sectionDeletedFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csm}, True, False, False, "") 'folder creation section
                                        pageWriter.AddRow(New Object() {ResourceStrings.csn, sectionCreatedFolders}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.cso, sectionDeletedFolders}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {"", ""}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csp, sectionErrors}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csc, sectionIgnoredFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {"", ""}, False, False, False, "")
                                    End If
                                    ' libraryIndex counts every library, including those with no statistics,
                                    ' so progress reaches 100 at the last one. With 3 libraries it
                                    ' reports 33, 67 and 100.
                                    libraryIndex += 1
                                    ' VB's CInt rounds halves to even, so with 8 libraries the
                                    ' first step, 12.5, reports 12 and the fourth, 50, reports 50.
                                    UpdateHost.OnProcessStatusUpdate(pageWriter.ProcessText, CInt(libraryIndex / libraryCount * 100))
                                Else
                                    If (libraryRows.Length > 0) Then
                                        Dim firstRow As DataRow = libraryRows(0)
                                        sectionCount += 1
                                        ' Same block content as the cha branch, in a different
                                        ' order, with the library's name cell read through the bqs
                                        ' column of the settings row.
                                        pageWriter.AddRow(New Object() {ResourceStrings.csg, sectionLibrary(ResourceStrings.bqs)}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csh, libraryFolders}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csi, sectionFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csn, sectionCreatedFolders}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.cso, sectionDeletedFolders}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csk, sectionExportedFiles + sectionCreatedFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csl, sectionDeletedFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {"", ""}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csq, sectionIgnoredFiles}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {ResourceStrings.csr, sectionErrors}, False, False, False, "")
                                        pageWriter.AddRow(New Object() {"", ""}, False, False, False, "")
                                    End If
                                    libraryIndex += 1
                                    ' Progress follows the same rule as the cha branch, advancing
                                    ' for every configured library whether or not it had
                                    ' statistics rows.
                                    UpdateHost.OnProcessStatusUpdate(pageWriter.ProcessText, CInt(libraryIndex / libraryCount * 100))
                                End If
                            Next
                        Else
                            ' Settings exist but list no libraries, so the report gets only the
                            ' cqr row under the page.
                            pageWriter.AddRow(New Object() {ResourceStrings.cqr}, False, False, False, "")
                        End If
                    End If
                Else
                    pageWriter.AddRow(New Object() {ResourceStrings.cqr}, False, False, False, "")
                End If
                ' The closing 100 makes progress finish at 100 even when no library loop ran, such
                ' as when the result file is missing.
                pageWriter.OnEndPage()
                UpdateHost.OnProcessStatusUpdate(pageWriter.ProcessText, 100)
                Return
            Catch ex As Exception
                ' Any exception outside the load step lands here. It is logged and Return skips
                ' OnEndPage and the final progress update, but the Finally block still calls
                ' OnEnd.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.Д, ResourceStrings.crs, ex.Message)
                Return
            Finally
                ' Drops the method's reference to the session once the report is finished or
                ' abandoned.
                taskSession = Nothing
                pageWriter.OnEnd()
            End Try
        End Sub

    End Class
End Namespace
