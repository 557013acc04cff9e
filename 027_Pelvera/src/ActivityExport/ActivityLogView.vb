' Builds a text report in the form's grid from two XML files in ActivityLogPath: a task-history
' file that supplies a summary table and a versioning table, and a history file whose rows each
' carry a URL. For each history row, the versioning rows matching its URL are summed, a labelled
' block is appended to the grid, and the sums are added to running totals. After the loop, a
' summary block is inserted at the top of the grid at fixed positions 0 to 14, so it appears above
' the per-URL blocks. Grid painting is suspended for the whole build and resumed in Finally, and
' failures are logged rather than raised.
Imports App.Wizard

Namespace ActivityExport
Partial Class ActivityLogView
    Inherits ApplicationHost.BaseGridForm

    ''' <summary>
    ''' Rebuilds the grid in a single pass: read the files, append the per-URL blocks while
    ''' accumulating totals, then insert the summary at the top. Progress is reported once per
    ''' history row and set to 100 at the end, whether or not any data was found.
    ''' </summary>
    Private Sub LoadActivityReport()
        Dim dgGridControl As DataGridView = Nothing
        Dim bolTaskHistoryData As Boolean = False
        Dim objTaskHistory As ActivityStore.ActivityDataStore
        Dim strDatagridFilePath, strDataTableFilePath As String
        Try

            ' Both casts must succeed before anything else runs; if either fails, control goes
            ' straight to the outer Catch, and dgGridControl is still Nothing when Finally runs.
            dgGridControl = CType(CType(gcMain, ReportData.GridHostControl).ContentView, DataGridView)

            ResetGrid(dgGridControl)
            ' Paired with ResumePainting in Finally, so painting is resumed on every exit path,
            ' including the error paths.
            ApplicationHost.GridPaintSuspender.SuspendPainting(dgGridControl)
            Try
                ' Only the two DataSets of this object are used below; the constructor arguments
                ' are fixed.
                objTaskHistory = New ActivityStore.ActivityDataStore("", "", "", Nothing, True, False, "")
                strDataTableFilePath = ActivityLogPath & Strings2.TaskScheduleHistoryFileName()
                If System.IO.File.Exists(strDataTableFilePath) Then
                    Call objTaskHistory.GetTaskHistoryDataSet().ReadXml(strDataTableFilePath)
                    ' Set only after ReadXml returns, so a missing or unreadable task-history file
                    ' leaves it False and the report shows only the no-records row, even if the
                    ' history file exists.
                    bolTaskHistoryData = True
                End If
                strDatagridFilePath = ActivityLogPath & Strings2.TaskHistoryDataFileName()
                ' The history file is optional; if it is absent, its dataset is used without
                ' having been loaded from disk.
                If System.IO.File.Exists(strDatagridFilePath) Then
                    Call objTaskHistory.GetHistoryDataSet().ReadXml(strDatagridFilePath)
                End If
            Catch ex As Exception
                ' A failure in either read is logged and also written as a row into the grid, and
                ' the build continues. If only the second read fails, bolTaskHistoryData is
                ' already True and the report is still produced.
                Call LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.BackupActivityType(), Strings2.BackupCommonLevel(), ex.Message)
                Call AddReportRow(dgGridControl, New Object() {ex.Message}, True, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
            End Try
            If bolTaskHistoryData Then
                Dim dtTaskHistory As DataTable
                Dim dtVersioningHistory As DataTable

                ' Both tables come from the task-history file, while the rows that drive the loop
                ' come from the history file.
                dtTaskHistory = objTaskHistory.GetTaskHistoryDataSet().Tables(Strings2.TaskHistoryTableName())
                dtVersioningHistory = objTaskHistory.GetTaskHistoryDataSet().Tables(Strings2.VersioningHistoryTableName())

                Dim dr As DataRow = Nothing
                Dim intTotalExaminedLibs As Integer = 0
                Dim intTotalLibs As Integer = 0

                Dim intTotalSuccessScheduledFolders As Integer = 0
                Dim intTotalFailureScheduledFolders As Integer = 0
                Dim intTotalFailureScheduledFiles As Integer = 0
                Dim dblTotaltime As Double = 0
                Dim intTotalVersioningFolders As Integer = 0
                Dim intTotalVersioningFiles As Integer = 0
                Dim intTotalVersions As Integer = 0
                Dim intTotalSkippedFolders As Integer = 0
                Dim dblTotalVersioningTime As Double = 0
                ' The selected-libraries figure is read only when the summary table holds exactly
                ' one row; with zero or several rows, intTotalLibs stays 0 and the summary shows
                ' 0.
                If dtTaskHistory.Rows.Count = 1 Then
                    dr = dtTaskHistory.Rows(0)
                    If dr IsNot Nothing Then
                        intTotalLibs = CInt(dr(Strings2.TotalSelectedLibsColumn()))
                    End If
                End If
                If objTaskHistory.GetHistoryDataSet() IsNot Nothing Then
                    Dim dtHistoryData As DataTable = objTaskHistory.GetHistoryDataSet().Tables(Strings2.HistoryTableName())
                    Dim intCount As Integer = 0
                    ' Serves as the divisor for the progress percentage; the loop body runs only
                    ' when this is above zero, so that division never sees zero.
                    Dim intHistoryCount As Integer = dtHistoryData.Rows.Count
                    If intHistoryCount > 0 Then
                        Call AddReportRow(dgGridControl, New Object() {Strings2.LibraryHistoryHeader()}, True, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                    End If
                    For Each drHistory As DataRow In dtHistoryData.Rows
                        ' Finds the versioning rows for this URL by joining the filter prefix with
                        ' the quoted URL value. An empty result means this URL gets no block and
                        ' adds nothing to the totals, although it still counts toward progress and
                        ' numbering.
                        Dim drHistoryValues() As DataRow = dtVersioningHistory.Select(Strings2.TaskHistoryFilterPrefix() & TextUtilities.FilterQuoter.Quote(drHistory(Strings2.UrlColumn())))

                        Dim intSuccessScheduledFolders As Integer = 0
                        Dim intFailureScheduledFolders As Integer = 0
                        Dim dblContentSize As Double = 0
                        Dim intSuccessScheduledFiles As Integer = 0
                        Dim intFailureScheduledFiles As Integer = 0
                        Dim intVersioningFolders As Integer = 0
                        Dim intVersioningFiles As Integer = 0
                        Dim intVersions As Integer = 0
                        Dim intSkippedFolders As Integer = 0
                        Dim dblTotalVersioningSize As Double = 0
                        Dim strTotalSize As String
                        Dim strTotalVersioningSize As String

                        ' Sums every matching row column by column using late-bound Object
                        ' addition.
                        For Each drTemp As DataRow In drHistoryValues
                            ' If reading or adding any column throws (for example on a DBNull
                            ' value), the rest of that row is skipped but columns already added
                            ' from it are kept. If the fourth column fails, that row's folder
                            ' counts and content size still count, but its file, versioning and
                            ' skipped figures do not.
                            Try
                                intSuccessScheduledFolders = intSuccessScheduledFolders + drTemp(Strings2.ScheduledSuccessFolderCountColumn())
                                intFailureScheduledFolders = intFailureScheduledFolders + drTemp(Strings2.ScheduledFailureFolderCountColumn())
                                dblContentSize = dblContentSize + drTemp(Strings2.ContentSizeInMBColumn())
                                intSuccessScheduledFiles = intSuccessScheduledFiles + drTemp(Strings2.ScheduledSuccessFileCountColumn())
                                intFailureScheduledFiles = intFailureScheduledFiles + drTemp(Strings2.ScheduledFailureFileCountColumn())
                                intVersioningFolders = intVersioningFolders + drTemp(Strings2.VersioningFolderCountColumn())
                                intVersioningFiles = intVersioningFiles + drTemp(Strings2.VersioningFileCountColumn())
                                intVersions = intVersions + drTemp(Strings2.VersionsCountColumn())
                                intSkippedFolders = intSkippedFolders + drTemp(Strings2.ScheduledSkippedFolderCountColumn())
                                dblTotalVersioningSize = dblTotalVersioningSize + drTemp(Strings2.TotalVersioningSizeInMBColumn())

                            Catch ex As Exception
                                Call LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.BackupActivityType(), Strings2.BackupCommonLevel(), New Object() {Strings2.CalculatingFailureMessage(), ex.Message})
                            End Try
                        Next

                        ' Only URLs with at least one versioning row produce output or change the
                        ' totals.
                        If drHistoryValues.Length > 0 Then
                            Dim dtExaminedLibDetails As DataRow = drHistoryValues(0)
                            ' For the two list task types, sizes show the not-applicable text.
                            ' Otherwise the Double is converted to a string and joined to the MB
                            ' suffix, so 12.5 appears as "12.5" followed by that suffix.
                            If TaskType = Strings2.ListPermissionTaskType() Or TaskType = Strings2.ListElevateTaskType() Then
                                strTotalVersioningSize = Strings2.NotApplicableText()
                                strTotalSize = Strings2.NotApplicableText()
                            Else
                                strTotalVersioningSize = dblTotalVersioningSize & Strings2.MBText()
                                strTotalSize = dblContentSize & Strings2.MBText()
                            End If
                            ' The number comes from intCount, which counts every history row,
                            ' including those that produced no block. If the second URL had no
                            ' matches, the next block is still labelled 3.
                            Call AddReportRow(dgGridControl, New Object() {CStr(intCount + 1) & Strings2.FolderFileNameSeparator() & drHistory(Strings2.UrlColumn())}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.VersioningHeader()}, True, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.SuccessFoldersLabel(), intSuccessScheduledFolders, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.FailedFoldersLabel(), intFailureScheduledFolders, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.ContentSizeLabel(), strTotalSize, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.SuccessFilesLabel(), intSuccessScheduledFiles, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.SkippedElementsHeader()}, True, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.FailedFilesLabel(), intFailureScheduledFiles, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.VersionedFoldersLabel(), intVersioningFolders, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.VersionedFilesLabel(), intVersioningFiles, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.SkippedFoldersLabel(), intSkippedFolders, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.VersionsLabel(), intVersions, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.VersionedContentSizeLabel(), strTotalVersioningSize, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            Call AddReportRow(dgGridControl, New Object() {Strings2.SelectedItemsLabel(), intSuccessScheduledFiles, ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                            ' A blank two-cell row separates one URL block from the next.
                            Call AddReportRow(dgGridControl, New Object() {"", ""}, False, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)

                            ' Counts only URLs that had matching versioning rows, so it can differ
                            ' from intTotalLibs, which is read from the summary table.
                            intTotalExaminedLibs = intTotalExaminedLibs + 1
                            intTotalSuccessScheduledFolders = intTotalSuccessScheduledFolders + intSuccessScheduledFolders
                            intTotalFailureScheduledFolders = intTotalFailureScheduledFolders + intFailureScheduledFolders
                            ' dblTotaltime accumulates the content size in MB, and that sum is
                            ' what the summary's total content size shows.
                            dblTotaltime = dblTotaltime + dblContentSize
                            intTotalFailureScheduledFiles = intTotalFailureScheduledFiles + intFailureScheduledFiles
                            intTotalVersioningFolders = intTotalVersioningFolders + intVersioningFolders
                            intTotalVersioningFiles = intTotalVersioningFiles + intVersioningFiles
                            intTotalSkippedFolders = intTotalSkippedFolders + intSkippedFolders
                            intTotalVersions = intTotalVersions + intVersions
                            dblTotalVersioningTime = dblTotalVersioningTime + dblTotalVersioningSize
                        End If
                        intCount = intCount + 1
                        ' The percentage is CInt of the fraction times 100, which uses banker's
                        ' rounding. For 8 rows, the first gives 12.5, shown as 12, and the third
                        ' gives 37.5, shown as 38.
                        Call ProgressReporter.IncrementProgress(Strings2.GeneratingReportsMessage(), (CInt((intCount / intHistoryCount) * 100)))
                    Next
                End If
                Dim strTotalSchedule, strTotalVersionings As String
                ' The same task-type rule as the per-URL blocks decides whether the totals show
                ' sizes or the not-applicable text.
                If TaskType = Strings2.ListPermissionTaskType() Or TaskType = Strings2.ListElevateTaskType() Then
                    strTotalSchedule = Strings2.NotApplicableText()
                    strTotalVersionings = Strings2.NotApplicableText()
                Else
                    strTotalSchedule = dblTotaltime & Strings2.MBText()
                    strTotalVersionings = dblTotalVersioningTime & Strings2.MBText()
                End If
                ' Each insert pushes the rows below it down, so the indexes must stay consecutive
                ' and in this order. Together the inserts place rows 0 to 14 above everything
                ' appended earlier, ending with a blank separator at 14.
                Call InsertReportRow(dgGridControl, New Object() {Strings2.SummaryTotalHeader()}, 0, True, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.VersioningHeader()}, 1, True, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalLibrariesLabel(), intTotalExaminedLibs, ""}, 2, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.SuccessFoldersLabel(), intTotalSuccessScheduledFolders, ""}, 3, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.FailedFoldersLabel(), intTotalFailureScheduledFolders, ""}, 4, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalContentSizeLabel(), strTotalSchedule, ""}, 5, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                ' The selected-items total is the value from the summary table, not a sum over the
                ' URLs.
                Call InsertReportRow(dgGridControl, New Object() {Strings2.SelectedItemsLabel(), intTotalLibs, ""}, 6, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.SkippedElementsHeader()}, 7, True, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalFailedFilesLabel(), intTotalFailureScheduledFiles, ""}, 8, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalVersionedFoldersLabel(), intTotalVersioningFolders, ""}, 9, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalVersionedFilesLabel(), intTotalVersioningFiles, ""}, 10, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalSkippedFoldersLabel(), intTotalSkippedFolders, ""}, 11, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalVersionsLabel(), intTotalVersions, ""}, 12, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {Strings2.TotalVersionedSizeLabel(), strTotalVersionings, ""}, 13, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
                Call InsertReportRow(dgGridControl, New Object() {"", ""}, 14, False, Windows.Forms.DataGridViewContentAlignment.TopLeft)
            Else
                ' Reached when the task-history file was missing or failed to load; if a read
                ' error occurred, its message row appears above this one.
                Call AddReportRow(dgGridControl, New Object() {Strings2.NoRecordsMessage()}, True, Windows.Forms.DataGridViewContentAlignment.TopLeft, Windows.Forms.DataGridViewContentAlignment.TopLeft)
            End If
            ' Sets progress to 100 on every path that reaches here, including when there were no
            ' records or no history rows.
            Call ProgressReporter.IncrementProgress(Strings2.GeneratingReportsMessage(), 100)
        Catch ex As Exception
            ' Only logs; rows already added to the grid stay, so a failure partway through leaves
            ' a partial report without the summary block.
            Call LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.BackupActivityType(), Strings2.BackupCommonLevel(), ex.Message)

        Finally

            objTaskHistory = Nothing
            ' Resumes the painting suspended before the files were read, even after an exception.
            ApplicationHost.GridPaintSuspender.ResumePainting(dgGridControl)
            ' Clears the suspender's owner with IntPtr.Zero once painting has been resumed.
            Call ApplicationHost.GridPaintSuspender.SetOwner(IntPtr.Zero)
        End Try
    End Sub
End Class
End Namespace
