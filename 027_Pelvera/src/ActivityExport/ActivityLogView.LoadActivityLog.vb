' Fills the "last executed task" grid from two XML files in ActivityLogPath: an activity log, read
' into ActivitylogDataSet, and a task-details file, read into BulkTaskDataSet. The grid is cleared
' and its redraw stopped first, then rows are appended in this order: an optional summary block,
' then one section per site that has matching activity rows. Progress is reported per site, and a
' final 100 is always sent. Errors are logged, and the Finally block always turns redraw back on,
' however the method exits.
Imports App.Wizard
Imports ActivityData
Imports Filtering

Namespace ActivityExport
Partial Public Class ActivityLogView : Inherits ApplicationHost.BaseGridForm

    Private Sub LoadActivityLog()
        ' These locals are declared outside the Try so that the Finally block can reach them.
        Dim dgvLastExcecutedTaskDetails As DataGridView = Nothing
        Dim activityDAL As ActivityDataStore = Nothing
        Dim IsFilePresent As Boolean = False
        Try
            ' The host control's ContentView must really be a DataGridView. Otherwise the cast
            ' throws, the outer Catch logs the error, and no rows are written.
            dgvLastExcecutedTaskDetails = DirectCast(DirectCast(ugfLastExecutedTaskDetails, ReportData.GridHostControl).ContentView, DataGridView)
            ' The grid is cleared before redraw is stopped. Every later row is appended while
            ' painting is off, and the Finally block turns it back on.
            ClearDataGridView(dgvLastExcecutedTaskDetails)
            ApplicationHost.GridPaintSuspender.StopRedraw(dgvLastExcecutedTaskDetails)
            Dim XmlPath As String
            Dim FilePath As String
            Try
                ' Only the two DataSets of this store are used below, so the constructor gets
                ' empty or default arguments.
                activityDAL = New ActivityDataStore("", "", "", Nothing, False, False, "")
                ' The file name is appended to ActivityLogPath with no separator added, so that
                ' path must already end with one.
                FilePath = ActivityLogPath & Strings2.BulkTaskActivityFileName()
                ' IsFilePresent becomes True only when this file exists and ReadXml returns. It
                ' alone decides between the report and the "no task found" row. The task-details
                ' file below is optional.
                If System.IO.File.Exists(FilePath) Then
                    activityDAL.ActivitylogDataSet.ReadXml(FilePath)
                    IsFilePresent = True
                End If
                XmlPath = ActivityLogPath & Strings2.TaskDetailsXmlFileName()
                If System.IO.File.Exists(XmlPath) = True Then
                    activityDAL.BulkTaskDataSet.ReadXml(XmlPath)
                End If
            Catch ex As Exception
                ' A read failure is logged and also written into the grid as a row. The method
                ' then carries on. If the first read had already succeeded, IsFilePresent is still
                ' True and the report is still built.
                LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.ErrorLogType(), Strings2.LoadLastExecutedTaskFailed(), ex.Message)
                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            End Try
            If IsFilePresent Then

                Dim ActivityTable As DataTable = activityDAL.ActivitylogDataSet.Tables(Strings2.BulkTaskDataTableName())
                Dim TaskDetailTable As DataTable = activityDAL.ActivitylogDataSet.Tables(Strings2.TaskDetailsDataTableName())
                Dim drFirstRowOfTaskDetailTable As DataRow = Nothing
                ' The summary block is shown only when the task-details table holds exactly one
                ' row. Zero rows or several rows skip it.
                If TaskDetailTable.Rows.Count = 1 Then
                    drFirstRowOfTaskDetailTable = TaskDetailTable.Rows(0)
                    If Not drFirstRowOfTaskDetailTable Is Nothing Then
                        ' CBool and CInt throw on DBNull or on text they cannot convert. That
                        ' would jump to the outer Catch and stop filling the grid at this point.
                        Dim isAllItemsUpdated As Boolean = CBool(drFirstRowOfTaskDetailTable(Strings2.IsAllItemsUpdatedColumn()))
                        Dim countOfCopiedItems As Integer = CInt(drFirstRowOfTaskDetailTable(Strings2.CountOfCopiedItemsColumn()))
                        Dim hasFailures As Boolean = CBool(drFirstRowOfTaskDetailTable(Strings2.HasFailuresColumn()))
                        Dim hasUpdatedItems As Boolean = CBool(drFirstRowOfTaskDetailTable(Strings2.ItemsUpdatedColumn()))
                        ' The summary header appears when any one of the four flags would add a
                        ' row under it. For example, a row with all three flags False and a copied
                        ' count of 0 makes hasFailures the deciding value: False shows the block,
                        ' True hides it.
                        If isAllItemsUpdated OrElse countOfCopiedItems > 0 OrElse Not hasFailures OrElse hasUpdatedItems Then
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.LastExecutedTaskHeader()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            If isAllItemsUpdated Then
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.AllItemsCopiedLabel(), GetBooleanText(isAllItemsUpdated)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.LastExecutedActivityLogLabel(), ActivityLogPath & Strings2.ActivityLogFileName()}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            End If
                            If countOfCopiedItems > 0 Then
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.CountOfCopiedItemsLabel(), countOfCopiedItems.ToString}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            End If
                            If Not hasFailures Then
                                ' Copy and migration tasks get a success line with an empty value.
                                ' Every other task type gets the failed label paired with the text
                                ' for hasFailures, which is False inside this branch.
                                If TaskType = Strings2.CopyTaskType() Or TaskType = Strings2.MigrationTaskType() Then
                                    FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.TaskExecutedSuccessfullyLabel(), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                Else
                                    FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.TaskFailedLabel(), GetBooleanText(hasFailures)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                End If
                            End If
                            If hasUpdatedItems Then
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ItemsUpdatedLabel(), GetBooleanText(hasUpdatedItems)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            End If
                        End If
                    End If
                End If

                ' One section is built for each site row. Its activity rows are matched by site
                ' name and sorted by the item-type column, so activityRows(0) is the first row in
                ' that order.
                If Not activityDAL.BulkTaskDataSet Is Nothing Then
                    Dim dtSites As DataTable = activityDAL.BulkTaskDataSet.Tables(Strings2.SiteInfoTableName())
                    Dim cntCompletedSites = 0
                    ' Total sites is taken before the loop and used only in the progress formula.
                    ' It is at least 1 whenever the loop body runs.
                    Dim cntTotalSitesCount = dtSites.Rows.Count
                    For Each row As DataRow In dtSites.Rows
                        ' The site name goes through FilterQuoter.QuoteValue before it is joined
                        ' to the filter prefix. The second argument to Select is the sort order.
                        Dim activityRows() As DataRow = ActivityTable.Select(Strings2.SiteUrlFilter() & FilterQuoter.QuoteValue(row(Strings2.NameColumn())), Strings2.ItemTypeColumn())
                        Dim itemtype As String = String.Empty
                        Dim activityRow As DataRow
                        For Each activityRow In activityRows
                            ' The first row always sets itemtype. After that, only rows whose
                            ' substitute column is not 1 replace it. For rows with substitute
                            ' values 1, 0, 1, the value comes from the second row. If every row is
                            ' 1, the first row's value stays. Because this is Or and not OrElse,
                            ' the comparison runs on every row.
                            If itemtype = String.Empty Or activityRow(Strings2.SubstituteColumn()) <> 1 Then
                                itemtype = activityRow(Strings2.FromFullUrlColumn())
                            End If
                        Next
                        ' A site with no matching activity rows gets no section. It still counts
                        ' toward progress below.
                        If activityRows.Length > 0 Then
                            Dim firstActivityRow As DataRow = activityRows(0)
                            ' This is the site heading row: the site name, an empty cell, then the
                            ' item-type value chosen above. Each site flag below is shown through
                            ' CBool and GetBooleanText.
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {row(Strings2.NameColumn()), "", itemtype}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.FoldersCopiedLabel(), GetBooleanText(CBool(row(Strings2.FoldersCopiedColumn())))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ListItemsCopiedLabel(), GetBooleanText(CBool(row(Strings2.ListItemsCopiedColumn())))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.FilesCopiedLabel(), GetBooleanText(CBool(row(Strings2.FilesCopiedColumn())))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ListItemsUpdatedLabel(), GetBooleanText(CBool(row(Strings2.ListItemsUpdatedColumn())))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)

                            Dim dtListPermissions As DataTable = activityDAL.BulkTaskDataSet.Tables(Strings2.ListPermissionsTableName())
                            ' List permissions are matched to the site by its name through the
                            ' foreign-key filter. A table and its headers appear only when at
                            ' least one row matches.
                            Dim listPermissionrows() As DataRow = dtListPermissions.Select(Strings2.ForeignKeyFilter() & FilterQuoter.QuoteValue(row(Strings2.NameColumn())))
                            If listPermissionrows.Length > 0 Then
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ListPermissionNotCopiedHeader()}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft)
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SourceListTitleHeader(), Strings2.FailedCauseColumn(), Strings2.PermissionCopiedHeader()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                Dim listPermissionCopyStatus As Boolean = False
                                For Each listPermissionrow As DataRow In listPermissionrows
                                    ' A DBNull inherited value counts as not inherited. An
                                    ' inherited list gets the inherited suffix appended to its
                                    ' name.
                                    If Not TypeOf listPermissionrow(Strings2.IsInheritedListPermissionColumn()) Is DBNull Then
                                        listPermissionCopyStatus = Convert.ToBoolean(listPermissionrow(Strings2.IsInheritedListPermissionColumn()))
                                    Else
                                        listPermissionCopyStatus = False
                                    End If
                                    FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {listPermissionrow(Strings2.NameColumn()) & IIf(listPermissionCopyStatus, Strings2.ListPermissionInheritedSuffix(), ""), listPermissionrow(Strings2.FailedCauseColumn()), GetBooleanText(CBool(listPermissionrow(Strings2.IsPermissionCopiedColumn())))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                Next
                            End If
                            ' Folder permissions use the same site-name foreign-key filter. The
                            ' folder table is shown only when rows match.
                            Dim dtFoldersPermisions As DataTable = activityDAL.BulkTaskDataSet.Tables(Strings2.FolderPermissionsTableName())
                            Dim FolderPermissionsRows() As DataRow = dtFoldersPermisions.Select(Strings2.ForeignKeyFilter() & FilterQuoter.QuoteValue(row(Strings2.NameColumn())))
                            If FolderPermissionsRows.Length > 0 Then
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.FolderPermissionNotCopiedHeader()}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft)
                                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SourceFolderNameHeader(), Strings2.PermissionsStatusHeader()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                For Each rowFolder As DataRow In FolderPermissionsRows
                                    FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {rowFolder(Strings2.NameColumn()), GetBooleanText(CBool(rowFolder(Strings2.FolderPermissionsCopiedColumn())))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                                Next
                            End If

                            ' The skip and filter settings are not per-list values. They are read
                            ' from firstActivityRow, the first activity row in item-type order,
                            ' and are shown as stored.
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SkippedObjectsHeader()}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SkipCriteriaHeader()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SkipExistingItemsLabel(), firstActivityRow.Item(Strings2.SkipExistingItemsColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SkipCheckedOutItemsLabel(), firstActivityRow.Item(Strings2.SkipCheckedOutItemsColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            ' The size unit text is concatenated onto the stored value. An empty
                            ' value still shows the unit alone.
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.SkipLargerThanLabel(), firstActivityRow.Item(Strings2.SkipLargerThanColumn()) & Strings2.SizeUnit(), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)

                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.FilterOptionsHeader()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.CreatedAfterLabel(), firstActivityRow.Item(Strings2.CreatedAfterColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.CreatedBeforeLabel(), firstActivityRow.Item(Strings2.CreatedBeforeColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ModifiedAfterLabel(), firstActivityRow.Item(Strings2.ModifiedAfterColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ModifiedBeforeLabel(), firstActivityRow.Item(Strings2.ModifiedBeforeColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.FileExtensionsLabel(), firstActivityRow.Item(Strings2.FileExtensionsColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.MinimumSizeLabel(), firstActivityRow.Item(Strings2.MinimumSizeColumn()) & Strings2.SizeUnit(), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.ImportWorkflowsLabel(), firstActivityRow.Item(Strings2.ImportWorkflowsColumn()), ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                            ' An empty two-cell row separates this site's section from the next
                            ' one.
                            FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {"", ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                        End If

                        cntCompletedSites += 1
                        ' Progress is the completed fraction times 100, rounded by CInt to the
                        ' nearest even integer on ties. With 3 sites the values are 33, 67 and
                        ' 100.
                        ProgressReporter.SetProgress(Strings2.LastExecutedTaskDetailsStatus(), CInt(cntCompletedSites / cntTotalSitesCount * 100))
                    Next
                End If
            Else
                ' When the activity log file is missing or could not be read, the grid gets only
                ' this one row.
                FillDataGridViewWithData(dgvLastExcecutedTaskDetails, New Object() {Strings2.NoTaskFoundLabel()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            End If
            ' A final 100 is reported on every path through the Try. This includes a missing file
            ' and an empty site table.
            ProgressReporter.SetProgress(Strings2.LastExecutedTaskDetailsStatus(), 100)
        Catch ex As Exception
            ' The outer Catch only logs the error. Rows written before the failure stay in the
            ' grid.
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.ErrorLogType(), Strings2.LoadLastExecutedTaskFailed(), ex.Message)
        Finally
            activityDAL = Nothing
            ' Redraw is restored in Finally, so an exception can never leave the grid frozen.
            ApplicationHost.GridPaintSuspender.StartRedraw(dgvLastExcecutedTaskDetails)
            ApplicationHost.GridPaintSuspender.ReleaseHandle(IntPtr.Zero)
        End Try
    End Sub

End Class
End Namespace
