' Exports an activity log job's data to a file in one of two ways. The OLE DB path opens a
' connection on the target file and hands the connection string to four writer objects in turn.
' The sheet path writes a summary sheet and then three export sheets to the same file. Both entry
' points delete any existing file first and report progress 0 at the start and 100 only if no
' exception reaches their Catch; on failure they log the error and show a message box owned by
' UpdateHost.UpdaterUI. The summary sheet is built from two XML logs under ActivityLogPath:
' process statistics matched by library name, and library settings that list the libraries.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text


Imports Pelvera.DocKIT.AllList.Updating
Imports System.IO


Imports Pelvera.SharePoint.Remoting.RequestManagement


Namespace ActivityLogExport

    Partial Public Class ActivityLogExporter
        Inherits AppUtilities.ExportJobBase

#Region "Process Methods"

        ''' <summary>
        ''' Perform Export All Data task
        ''' </summary>
        ''' <param name="strFilePath">Export File Path</param>
        Private Sub CreateReportDatabase(ByVal strFilePath As String)
            ' Declared outside the Try so the Finally can dispose whichever of the command and
            ' connection were created; either may still be Nothing if an earlier step threw.
            Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
            Dim cn As System.Data.OleDb.OleDbConnection = Nothing
            Try
                ' Progress starts at 0 here, and the matching 100 comes only after all four
                ' writers finish, so any failure skips the 100 update.
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.UpdateProfile(), 0)
                ' Any existing file at the path is deleted first, so nothing from an earlier run
                ' remains there before the connection is opened.
                If File.Exists(strFilePath) = True Then
                    File.Delete(strFilePath)
                End If
                ' The connection string is the path placed between two resource fragments; the
                ' same finished string is reused for every writer below, so all of them target
                ' this one file.
                Dim conString As New System.Text.StringBuilder(ResourceStrings.OLECon1())
                conString.Append(strFilePath)
                conString.Append(ResourceStrings.OLECon2())
                cn = New System.Data.OleDb.OleDbConnection(conString.ToString())
                cn.Open()

                cmd = New System.Data.OleDb.OleDbCommand()
                cmd.Connection = cn
                ' The command text comes from resources and runs once as a non-query on the open
                ' connection, before any writer is constructed.
                cmd.CommandText = ResourceStrings.ProcessTable()
                cmd.ExecuteNonQuery()

                ' Each writer is created, filled and disposed in its own Try/Finally, so a writer
                ' is disposed even when its fill method throws; that throw then skips the
                ' remaining writers and goes to the outer Catch.
                Dim objExportedData As New ActivityLogWriter(Me, conString.ToString())
                Try
                    RunExport(objExportedData)
                Finally
                    objExportedData.Dispose()
                End Try

                Dim objLisData As New PagedNamedTableWriter(Me, conString.ToString())
                Try
                    FillFilteredReport(objLisData, True, True)
                Finally
                    objLisData.Dispose()
                End Try

                ' Unlike the second writer, this one is constructed with the resource name from
                ' PName1 as an extra argument.
                Dim objActivityData As New PagedNamedTableWriter(Me, conString.ToString(), ResourceStrings.PName1())
                Try
                    FillRecentReport(objActivityData)
                Finally
                    objActivityData.Dispose()
                End Try

                ' Last step; WriteDataRows gets four True flags, the same pattern ExportAllSheets
                ' passes to its export methods.
                Dim obExprtFile As New PagedReportWriter(Me, conString.ToString())
                Try
                    WriteDataRows(obExprtFile, True, True, True, True)
                Finally
                    obExprtFile.Dispose()
                End Try

                UpdateHost.OnProcessStatusUpdate(ResourceStrings.UpdateProfile(), 100)

            Catch ex As Exception
                ' The error is logged with the exception message only and then shown to the user;
                ' nothing is rethrown, so the caller cannot tell from this method whether the
                ' export completed.
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationCode(), ResourceStrings.OperationCode(), ResourceStrings.constMessage(), ex.Message)


                MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, ResourceStrings.ApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The command is disposed before the connection it was bound to.
                If cmd Is Nothing = False Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If Not cn Is Nothing Then
                    ' Close runs only when the connection is not already closed; Dispose then runs
                    ' in every case once a connection object exists.
                    If cn.State <> ConnectionState.Closed Then
                        cn.Close()
                    End If
                    cn.Dispose()
                    cn = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Perform End to End task
        ''' </summary>
        ''' <param name="strFilePath">Output File Path</param>
        Private Sub ExportAllSheets(ByVal strFilePath As String)

            Try
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.UpdateProfile(), 0)

                ' Same deletion as in CreateReportDatabase, so every sheet written below goes into
                ' a file with nothing left from an earlier run.
                If File.Exists(strFilePath) = True Then
                    File.Delete(strFilePath)
                End If

                ' The summary sheet goes first; BuildSummarySheet logs and absorbs its own
                ' exceptions, so a failure there does not stop the three exports that follow.
                BuildSummarySheet(strFilePath)

                ' The three exports get the same path and flags and run in this fixed order; an
                ' exception from any of them skips the rest and the 100 update.
                ExportActivityLog(strFilePath, True, True, True, True)

                ExportUnfilteredActivityLog(strFilePath, True, True, True, True)

                ExportRecords(strFilePath, True, True, True, True)

                UpdateHost.OnProcessStatusUpdate(ResourceStrings.UpdateProfile(), 100)

            Catch ex As Exception
                ' Same handling as CreateReportDatabase: log, show the message owned by UpdaterUI,
                ' and do not rethrow.
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationCode(), ResourceStrings.OperationCode(), ResourceStrings.constMessage(), ex.Message)

                System.Windows.Forms.MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, ResourceStrings.ApplicationName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Perform Get Activity Log task
        ''' </summary>
        ''' <param name="strFilePath">Output File Path</param>
        Private Sub BuildSummarySheet(ByVal strFilePath As String)
            ' Set only after the active log file exists and its XML has loaded; it decides between
            ' building the summary and writing the single no-tasks row.
            Dim IsProcessLogsAvailable As Boolean = False
            Dim objExportDataSet As New DataTable
            ' The session is created with empty strings, no extra object and anonymous mode; in
            ' this method it is used only through GetProcessResult and GetLibrarySettings.
            Dim updateMgr As SharePointSession = Nothing
            Try
                Dim strActiveLogPath As String, strHistoryLogPath As String
                Try
                    updateMgr = New SharePointSession("", "", Nothing, SPAuthenticationMode.Anonymous)
                    ' Plain string concatenation; no path separator is inserted between
                    ' ActivityLogPath and the resource name.
                    strActiveLogPath = ActivityLogPath & ResourceStrings.ActiveLogName()

                    If System.IO.File.Exists(strActiveLogPath) = True Then
                        updateMgr.GetProcessResult().ReadXml(strActiveLogPath)
                        IsProcessLogsAvailable = True
                    End If

                    ' The history log is optional: if it is missing, the library settings are not
                    ' loaded from disk and IsProcessLogsAvailable is unaffected.
                    strHistoryLogPath = ActivityLogPath & ResourceStrings.HTName()
                    If System.IO.File.Exists(strHistoryLogPath) = True Then
                        updateMgr.GetLibrarySettings().ReadXml(strHistoryLogPath)
                    End If
                Catch ex As Exception
                    ' A failure while creating the session or reading either log is logged and
                    ' recorded as a one-cell row; execution continues, so if the active log had
                    ' already loaded, the summary rows are appended after this error row.
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.constFolder_VAUCM(), ResourceStrings.constMessage_GetActivityData(), ex.Message)
                    EnsureSummaryColumns(objExportDataSet)
                    objExportDataSet.Rows.Add(ex.Message)

                End Try
                If IsProcessLogsAvailable Then
                    Dim objTaskProcessRows As Schema.ExportProcessResult.ListProcessStatisticsDataTable = updateMgr.GetProcessResult().ListProcessStatistics
                    Dim objProcessDetailRows As Schema.ExportProcessResult.TaskProcessDetailsDataTable = updateMgr.GetProcessResult().TaskProcessDetails
                    Dim objProcessRow As Schema.ExportProcessResult.TaskProcessDetailsRow = Nothing
                    Dim LibNotProcessed As Integer = 0, intLibProcessed As Integer = 0
                    Dim sumTotalFiles As Integer = 0, sumTotalFolders As Integer = 0, sumTotalFileVersions As Integer = 0
                    Dim sumTotalErrors As Integer = 0
                    Dim sumFoldersCreated As Integer = 0, sumFoldersDeleted As Integer = 0, sumFilesExported As Integer = 0, sumFilesDeleted As Integer = 0, sumFileVersionsImported As Integer = 0, sumFilesIgnored As Integer = 0
                    Dim TotalTasksListed As Integer = 0, sumFileSize As Double = 0, sumFileVersionsSize As Double = 0, intTaskErrorCount As Integer = 0
                    ' The task error count is taken only when there is exactly one detail row;
                    ' zero or several rows leave it at 0.
                    If objProcessDetailRows.Rows.Count = 1 Then
                        objProcessRow = CType(objProcessDetailRows.Rows(0), Schema.ExportProcessResult.TaskProcessDetailsRow)
                        If Not objProcessRow Is Nothing Then
                            intTaskErrorCount = objProcessRow.TotalTaskErrorCount
                        End If
                    End If
                    If Not updateMgr.GetLibrarySettings() Is Nothing Then
                        Dim objLibSettings As Schema.LibrarySettings.LibraryDataTable = updateMgr.GetLibrarySettings().Library
                        Dim libIndex As Integer = 0
                        ' The library row count is the total for the not-processed figure and the
                        ' divisor for progress in the second loop; both loops run only when it is
                        ' above zero, so that division never sees zero.
                        Dim intTotalLibraries As Integer = objLibSettings.Rows.Count
                        TotalTasksListed = intTotalLibraries
                        If intTotalLibraries > 0 Then
                            For Each objLibRow As Schema.LibrarySettings.LibraryRow In objLibSettings.Rows
                                ' The filter is the resource column prefix joined to the library
                                ' name wrapped by StringFormat.Quotes; every statistics row for
                                ' that library matches, so several rows for one library are summed
                                ' together.
                                Dim foundLibRows() As System.Data.DataRow = objTaskProcessRows.Select(ResourceStrings.LibColName() & StringFormat.Quotes(objLibRow.Name))
                                Dim totalFolders As Integer = 0, totalFiles As Integer = 0, totalFileVersions As Integer = 0, fileSize As Double = 0
                                Dim totalErrors As Integer = 0
                                Dim foldersCreated As Integer = 0, foldersdeleted As Integer = 0, filesExported As Integer = 0, filesImported As Integer = 0, filesdeleted As Integer = 0, fileVersionsExported As Integer = 0, filesIgnored As Integer = 0
                                For Each objProcessedLibRow As Schema.ExportProcessResult.ListProcessStatisticsRow In foundLibRows
                                    ' Fields are added one at a time inside the Try, so if reading
                                    ' one throws, the fields before it in that row stay counted
                                    ' and the rest of that row is skipped; for example,
                                    ' TotalFolders added and then TotalFiles throwing leaves the
                                    ' folder count in but no file counts.
                                    Try
                                        totalFolders += objProcessedLibRow.TotalFolders
                                        totalFiles += objProcessedLibRow.TotalFiles
                                        totalFileVersions += objProcessedLibRow.TotalFileVersions
                                        totalErrors += objProcessedLibRow.TotalErrors
                                        foldersCreated += objProcessedLibRow.FoldersCreated
                                        foldersdeleted += objProcessedLibRow.FoldersDeleted
                                        filesExported += objProcessedLibRow.FilesExported
                                        fileVersionsExported += objProcessedLibRow.FileVersionsExported
                                        filesIgnored += objProcessedLibRow.FilesIgnored
                                        filesImported += objProcessedLibRow.FilesCreated
                                        filesdeleted += objProcessedLibRow.FilesDeleted
                                    Catch ex As Exception
                                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.constFolder_VAUCM(), ResourceStrings.constMessage_GetActivityData(), ResourceStrings.constMessage_DatamayType(), ex.Message)
                                    End Try
                                Next
                                ' Libraries with no matching statistics rows are left out of the
                                ' processed count and the grand totals.
                                If foundLibRows.Length > 0 Then
                                    intLibProcessed += 1
                                    sumTotalFolders += totalFolders
                                    sumTotalFiles += totalFiles
                                    sumTotalFileVersions += totalFileVersions
                                    sumFileSize += fileSize
                                    sumFoldersCreated += foldersCreated
                                    sumFoldersDeleted += foldersdeleted
                                    ' Exported and created files are reported as one figure; for
                                    ' example, 5 exported plus 3 created adds 8.
                                    sumFilesExported += filesExported + filesImported
                                    sumFilesDeleted += filesdeleted
                                    sumFileVersionsImported += fileVersionsExported
                                    sumFilesIgnored += filesIgnored
                                    sumTotalErrors += totalErrors
                                End If
                            Next
                            Dim sfileSize As String = sumFileSize & ResourceStrings.FileSizeMBLabel()
                            Dim sfileVersionsSize As String = sumFileVersionsSize & ResourceStrings.FileSizeMBLabel()
                            LibNotProcessed = TotalTasksListed - intLibProcessed
                            If LibNotProcessed <= 0 Then
                                LibNotProcessed = intLibProcessed
                            End If

                            Try
                                UpdateHost.OnProcessStatusUpdate(ResourceStrings.msgCollectTasks(), 0)
                                ' Columns are added here, before the first Rows.Add; if the error
                                ' path above already added them, this call changes nothing.
                                EnsureSummaryColumns(objExportDataSet)
                            Finally
                            End Try
                            Dim newRowBlank As DataRow = objExportDataSet.NewRow()
                            ' A single value fills only the first column, so this is a heading row
                            ' with the second cell empty.
                            objExportDataSet.Rows.Add(ResourceStrings.msgOverAllSummary())
                            ' Its cells hold the column names themselves, acting as a header row
                            ' inside the data.
                            Dim newRow2 As DataRow = objExportDataSet.NewRow
                            newRow2.Item(ResourceStrings.msgState()) = ResourceStrings.msgState()
                            newRow2.Item(ResourceStrings.msgTasks()) = ResourceStrings.msgTasks()
                            objExportDataSet.Rows.Add(newRow2)
                            ' Grand totals are written only for the export task type; other task
                            ' types go straight to the per-library blocks.
                            If TaskType = ResourceStrings.constTask_Export() Then
                                objExportDataSet.Rows.Add(ResourceStrings.msgTotalTasks(), intLibProcessed)
                                objExportDataSet.Rows.Add(ResourceStrings.msgTotalFoldersCreated(), sumFoldersCreated)
                                objExportDataSet.Rows.Add(ResourceStrings.msgTotalFoldersDeleted(), sumFoldersDeleted)
                                objExportDataSet.Rows.Add(ResourceStrings.msgTotalFilesExported(), sumFilesExported)
                                objExportDataSet.Rows.Add(ResourceStrings.msgTotalFilesDeleted(), sumFilesDeleted)
                                objExportDataSet.Rows.Add(ResourceStrings.msgFilesIgnored(), sumFilesIgnored)
                                objExportDataSet.Rows.Add(ResourceStrings.msgTotalErrors(), sumTotalErrors)
                                ' The empty-string pair adds a blank spacer row; the same pattern
                                ' separates the blocks below.
                                objExportDataSet.Rows.Add("", "")
                                If intTotalLibraries > 0 Then
                                    objExportDataSet.Rows.Add(ResourceStrings.msgLibraries())
                                End If
                            End If
                            ' The second pass repeats the same filter and sums per library, this
                            ' time writing one block for each library that has statistics rows.
                            For Each objLibRow As Schema.LibrarySettings.LibraryRow In objLibSettings.Rows
                                Dim foundLibRows() As System.Data.DataRow = objTaskProcessRows.Select(ResourceStrings.LibColName() & StringFormat.Quotes(objLibRow.Name))
                                Dim totalProcessedLibs As Integer = 0, totalFolders As Integer = 0, totalFiles As Integer = 0, totalFileVersions As Integer = 0
                                Dim totalErrors As Integer = 0
                                Dim foldersCreated As Integer = 0, filesExported As Integer = 0, filesCreated As Integer = 0, filesDeleted As Integer = 0, foldersDeleted As Integer = 0, filesIgnored As Integer = 0
                                For Each objProcessedLibRow As Schema.ExportProcessResult.ListProcessStatisticsRow In foundLibRows
                                    Try
                                        totalFolders += objProcessedLibRow.TotalFolders
                                        totalFiles += objProcessedLibRow.TotalFiles
                                        totalFileVersions += objProcessedLibRow.TotalFileVersions
                                        totalErrors += objProcessedLibRow.TotalErrors
                                        foldersCreated += objProcessedLibRow.FoldersCreated
                                        filesExported += objProcessedLibRow.FilesExported
                                        filesIgnored += objProcessedLibRow.FilesIgnored
                                        filesCreated += objProcessedLibRow.FilesCreated
                                        filesDeleted += objProcessedLibRow.FilesDeleted
                                        foldersDeleted += objProcessedLibRow.FoldersDeleted
                                    Catch ex As Exception
                                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.constFolder_VAUCM(), ResourceStrings.constMessage_CollectActivityData(), ResourceStrings.constMessage_DatamayType(), ex.Message)
                                    End Try
                                Next
                                ' The import layout inserts file and folder section headings and
                                ' lists errors before ignored files; the other layout has no
                                ' headings and lists ignored files before errors.
                                If TaskType = ResourceStrings.constTask_Import() Then
                                    If foundLibRows.Length > 0 Then
                                        totalProcessedLibs += 1
                                        ' The displayed library name is read from the library row
                                        ' column named by the msgDirectories resource.
                                        objExportDataSet.Rows.Add(ResourceStrings.msgLibraryName(), objLibRow.Item(ResourceStrings.msgDirectories()))
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFolders(), totalFolders)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFiles(), totalFiles)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFileSection())
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFilesExported(), filesExported + filesCreated)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFilesDeleted(), filesDeleted)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFolderSection())
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFoldersCreated(), foldersCreated)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFoldersDeleted(), foldersDeleted)
                                        objExportDataSet.Rows.Add("", "")
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryErrors(), totalErrors)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgFilesIgnored(), filesIgnored)
                                        objExportDataSet.Rows.Add("", "")
                                    End If
                                    libIndex += 1
                                    ' Progress counts every library, including ones with no block,
                                    ' so it reaches 100 on the last one; with 3 libraries, 1/3*100
                                    ' = 33.33 becomes 33 and 2/3*100 = 66.67 becomes 67 after CInt
                                    ' rounding.
                                    UpdateHost.OnProcessStatusUpdate("", CInt(libIndex / intTotalLibraries * 100))
                                Else
                                    If foundLibRows.Length > 0 Then
                                        totalProcessedLibs += 1
                                        objExportDataSet.Rows.Add(ResourceStrings.msgLibraryName(), objLibRow.Item(ResourceStrings.msgDirectories()))
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFolders(), totalFolders)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFiles(), totalFiles)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFoldersCreated(), foldersCreated)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFoldersDeleted(), foldersDeleted)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFilesExported(), filesExported + filesCreated)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFilesDeleted(), filesDeleted)
                                        objExportDataSet.Rows.Add("", "")
                                        objExportDataSet.Rows.Add(ResourceStrings.msgProcessLibraryFilesIgnored(), filesIgnored)
                                        objExportDataSet.Rows.Add(ResourceStrings.msgLibraryErrors(), totalErrors)
                                        objExportDataSet.Rows.Add("", "")
                                    End If
                                    libIndex += 1
                                    UpdateHost.OnProcessStatusUpdate("", CInt(libIndex / intTotalLibraries * 100))
                                End If
                            Next
                        Else
                            ' The library settings exist but list no libraries, so the sheet gets
                            ' one no-tasks row.
                            EnsureSummaryColumns(objExportDataSet)
                            objExportDataSet.Rows.Add(ResourceStrings.msgNoTasksAvailable())
                        End If
                    End If
                Else
                    ' Reached when the active log was not found or could not be read.
                    EnsureSummaryColumns(objExportDataSet)
                    objExportDataSet.Rows.Add(ResourceStrings.msgNoTasksAvailable())
                End If
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.msgReJobLogData(), 100)
                ' The table is written as a sheet with the resource sheet name into the file at
                ' strFilePath; an exception before this point skips the write and is only logged
                ' below.
                OpenXmlManager.Write(strFilePath, ResourceStrings.ProcessInfoSheetName(), objExportDataSet)
            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.constFolder_VAUCM(), ResourceStrings.constMessage_CollectActivityData(), ex.Message)
            Finally
                updateMgr = Nothing
                ' The DataTable is disposed here in every outcome; the session is released only by
                ' clearing the reference.
                If Not objExportDataSet Is Nothing Then
                    objExportDataSet.Dispose()
                    objExportDataSet = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Adds the two columns named by msgState and msgTasks only when the table has none, so
        ''' calling it again on the same table is harmless; every Rows.Add in BuildSummarySheet
        ''' passes at most two values to fit this layout.
        ''' </summary>
        Private Sub EnsureSummaryColumns(ByVal objTable As DataTable)
            If objTable.Columns.Count = 0 Then
                objTable.Columns.Add(ResourceStrings.msgState())
                objTable.Columns.Add(ResourceStrings.msgTasks())
            End If
        End Sub

#End Region

    End Class

End Namespace
