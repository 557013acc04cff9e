' Part of the main log-viewer form. It copies product and license details into a shared product
' object, and recomputes which ribbon commands are enabled and what the window title says. It also
' drives the form's shown, first-focus and closing steps, and fills the log grid with one row per
' past run of a source. LoadTaskRows reads the import history, builds each grid row with its
' duration, summary and retry icon, and adds an extra stop row for runs still going. It then hands
' the first history row to UpdateRetryColumn, which marks grid row 0 from a count file.
Imports System.IO
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Core
Imports Export

Namespace Tasks

    Partial Public Class MainForm
        Inherits Form
        Implements IActivityLogView
        Implements IActivityLogFilter
        Implements IActionHost
        Implements IActivityLogDialog
        Implements IProcessStatusUpdatable
        Implements RibbonLibrary.IActions

        ''' <summary>
        ''' Copies each product and license property, one by one, onto the shared product object,
        ''' then sets its program-files and common-data paths. An exception stops the remaining
        ''' assignments, so later properties keep their previous values; the error is logged and not
        ''' rethrown.
        ''' </summary>
        Private Sub ApplyProductInfo()
            Try
                Pelvera.FSMetaX.Product.Name = Product.Name
                Pelvera.FSMetaX.Product.ShortName = Product.ShortName
                Pelvera.FSMetaX.Product.FullName = Resources2.ProductFullName()
                Pelvera.FSMetaX.Product.Version = Resources2.ProductVersion()
                Pelvera.FSMetaX.Product.DBVersion = Product.DBVersion
                Pelvera.FSMetaX.Product.CopyRight = Product.CopyRight
                Pelvera.FSMetaX.Product.Contact = Product.Contact
                Pelvera.FSMetaX.Product.EvalType = Product.EvalType
                Pelvera.FSMetaX.Product.IsEvalPeriodExpired = Product.IsEvalPeriodExpired
                Pelvera.FSMetaX.Product.IsEvalPeriodStarted = Product.IsEvalPeriodStarted
                Pelvera.FSMetaX.Product.ValidUntilDisplayName = Product.ValidUntilDisplayName
                Pelvera.FSMetaX.Product.ValidUntilDate = Product.ValidUntilDate
                Pelvera.FSMetaX.Product.ValidFromDisplayName = Product.ValidFromDisplayName
                Pelvera.FSMetaX.Product.ValidFromDate = Product.ValidFromDate
                Pelvera.FSMetaX.Product.LicenseType = Product.LicenseType
                Pelvera.FSMetaX.Product.LicenseDescription = Product.LicenseDescription
                Pelvera.FSMetaX.Product.LicenseDisplayName = Product.LicenseDisplayName
                Pelvera.FSMetaX.Product.CustomerName = Product.CustomerName
                Pelvera.FSMetaX.Product.EvalMessage = Product.EvalMessage
                Pelvera.FSMetaX.Product.EvalDayOnMessage = Product.EvalDayOnMessage
                Pelvera.FSMetaX.Product.EvalNthDay = Product.EvalNthDay

                Pelvera.FSMetaX.Product.EvalTotalPeriod = Product.EvalTotalPeriod
                Pelvera.FSMetaX.Product.IsX64Edition = Product.IsX64Edition

                'Assign the ProgramFiles path and CommondAppData path
                Pelvera.FSMetaX.TaskManagerBase.ProgramFilesPath = AppSession.GetProgramFilesPath()
                Pelvera.FSMetaX.TaskManagerBase.CommonAppDataPath = AppSession.GetCommonAppDataPath()

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    Resources2.LogSourceName(), Resources2.ApplyProductInfoContext(), ex.Message)
            End Try
        End Sub

        Private Sub HandleStatusUpdated(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs)

        End Sub

        ''' <summary>
        ''' Derives two flags, retry and stop, from the task grid's selection and from isRunning. It
        ''' pushes them to the ribbon, refreshes the status bar and title, and finally sets the
        ''' ready status text. It can be called from a non-UI thread, which is why each control
        ''' update checks InvokeRequired.
        ''' </summary>
        Private Sub RefreshStatus(ByVal taskName As String, Optional ByVal isRunning As Boolean = False)
            Dim iTotalCount As Integer = 0
            Dim iRunningCount As Integer = 0
            Dim vbEnableRetry As Boolean = False
            Dim vbEnableStop As Boolean = False
            ' If reading the selection or the running set throws, both counts fall back to zero,
            ' so retry starts disabled.
            Try
                iTotalCount = TaskGrid.GetSelectedTasks().Count
                iRunningCount = runningTasks.Count
            Catch ex As Exception
                iTotalCount = 0
                iRunningCount = 0
            Finally
                ' Defaults are chosen before the single-row check: retry follows "any task
                ' selected", and stop follows "not running".
                vbEnableRetry = Not (iTotalCount = 0)
                vbEnableStop = Not isRunning
                Try
                    ' With exactly one selected row, the retry flag is taken instead from the
                    ' Boolean stored in the Tag of that row's status-cell bitmap. A missing bitmap
                    ' or Tag throws into the catch below.
                    If TaskGrid.SelectedRows.Count = 1 Then
                        Dim hasRetry As Boolean = CBool(CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1).Cells(Resources2.StatusColumnName()).Value, Bitmap).Tag)
                        If hasRetry Then
                            vbEnableRetry = True
                        Else
                            vbEnableRetry = False
                        End If
                    End If
                    ' Not binds tighter than And, so stop is enabled only when not running and
                    ' retry is enabled. For example, isRunning False with a Tag of False gives
                    ' retry False and stop False.
                    vbEnableStop = Not isRunning And vbEnableRetry
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                        Resources2.LogSourceName(), Resources2.RefreshStatusContext(), ex.Message)
                    vbEnableRetry = Not (iTotalCount = 0)
                End Try
            End Try

            ' Invoke runs the ribbon update synchronously on the UI thread when called from a
            ' worker.
            If Me.InvokeRequired Then
                Me.Invoke(Sub() CType(ViewerHost.Child, RibbonLibrary.RibbonControl).InvalidateMenus(vbEnableRetry, vbEnableStop, True))
            Else
                CType(ViewerHost.Child, RibbonLibrary.RibbonControl).InvalidateMenus(vbEnableRetry, vbEnableStop, True)
            End If

            RefreshStatusBar()

            Dim sTitle As String
            ' The plain application name is used only while stop is enabled; otherwise the
            ' resource suffix is appended to the title.
            If vbEnableStop Then
                sTitle = Product.ApplicationName
            Else
                sTitle = Product.ApplicationName & Resources2.EvaluationTitleSuffix()
            End If
            If Me.InvokeRequired Then
                Me.Invoke(Sub() Me.Text = sTitle)
            Else
                Me.Text = sTitle
            End If

            OnProcessStatusUpdate(Resources2.ReadyStatusText())
        End Sub


#Region "Overridden Form Management"
        ''' <summary>
        ''' The shown sequence checks the license state first, and that check picks the order of the
        ''' license check, OnFormShown and category loading. A usage dialog may then be shown.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
            Try
                Me.Refresh()

                ' Registers the information icon at image index 0 of the status image list.
                StatusIcons.Images.Add(0, SystemIcons.Information)
                ' VB Or evaluates every operand, so the inner OrElse is what keeps Trim from
                ' running on a null license type. In any blocked, expired, invalid or
                ' blank-license state, the license check and OnFormShown run before categories
                ' load.
                If Product.IsEvalPeriodExpired Or Product.EvalType = EvalTypeEnum.Expired Or (Product.LicenseType Is Nothing OrElse Product.LicenseType.Trim() = "") Or Product.EvalType = EvalTypeEnum.Invalid Or Product.EvalType = EvalTypeEnum.Blocked Then
                    CheckEvaluationLicense()
                    OnFormShown()
                    LoadAllCategories(True)
                ElseIf Not EvalRestrictor.CanAllowFileImport Then
                    CheckEvaluationLicense()
                    OnFormShown()
                    LoadAllCategories(True)
                Else
                    ' In the normal case, categories load before the license check and
                    ' OnFormShown.
                    LoadAllCategories(True)
                    CheckEvaluationLicense()
                    OnFormShown()
                End If

                ' This condition is narrower than the one above. Invalid and Blocked evaluation
                ' types do not by themselves open the modal usage dialog.
                If Product.IsEvalPeriodExpired Or Product.EvalType = EvalTypeEnum.Expired Or (Product.LicenseType Is Nothing OrElse Product.LicenseType.Trim() = "") Or Not EvalRestrictor.CanAllowFileImport Then
                    Dim objTrialExpired As New UsageInformationDialog
                    objTrialExpired.ShowDialog()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    Resources2.LogSourceName(), _
                    Resources2.FormEventContext(), _
                    ex.Message)
            Finally
                ' Runs in Finally, so Shown subscribers and the grid fill mode still apply after a
                ' failure. Column modes are changed only if they are still None, which keeps any
                ' other mode set elsewhere.
                MyBase.OnShown(e)
                If LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                If TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End Try
        End Sub

        ''' <summary>
        ''' The Static flag lives for the life of this form instance. The panel reveal and the
        ''' closing of the column-mapping page therefore happen on the first focus only.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
            Static vbFirst As Boolean = True
            Try
                If vbFirst Then
                    vbFirst = False
                    GridUpdateHelper.SetForegroundWindow(Me.Handle)

                    FilterPanel.Visible = True
                    MainSplitter.Visible = True
                    LowerSplitter.Visible = True
                    DetailSplitter.Visible = True

                    GridUpdateHelper.SetForegroundWindow(IntPtr.Zero)
                    ' After closing the column-mapping page, the application reference is cleared
                    ' so later code does not reuse the closed form.
                    My.Application.ColumnMappingPage.Close()
                    My.Application.ColumnMappingPage = Nothing
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    Resources2.LogSourceName(), _
                    Resources2.FormEventContext(), ex.Message)
            Finally
                ' Runs on every focus event, not only the first.
                GridUpdateHelper.SetForegroundWindow(IntPtr.Zero)
                MyBase.OnGotFocus(e)
            End Try
        End Sub

        ''' <summary>
        ''' Closing is cancelled when any task is still running. The one-task and many-task cases
        ''' use different message resources, both built with the quoted active task name. With
        ''' nothing running, shutdown is announced and a shutdown status is started before the form
        ''' closes.
        ''' </summary>
        Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
            Try
                If runningTasks.Count = 1 Then
                    MessageBox.Show( _
                        String.Format(Resources2.SingleTaskRunningMessage(), Pelvera.Windows.Application.Text.StringFormat.Quotes(activeTaskName)), Product.FullName, _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True

                ElseIf runningTasks.Count > 1 Then
                    MessageBox.Show( _
                        String.Format(Resources2.MultipleTasksRunningMessage(), Pelvera.Windows.Application.Text.StringFormat.Quotes(activeTaskName)), Product.FullName, _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True
                Else
                    NotifyServiceShutdown()
                    PrimaryStatusUpdater.StartProcess(Me, Resources2.ShutdownStatusText(), Nothing)
                    OnFormShown()
                End If

                ' Set on every path that does not throw, including the cancelled ones.
                CloseApplication = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    Resources2.LogSourceName(), _
                    Resources2.ClosingContext(), ex.Message)
            Finally
                ' Called in Finally so Closing handlers always run and see any Cancel set above.
                MyBase.OnClosing(e)
            End Try
        End Sub

#End Region

#Region "Methods"

#Region "Private"
        ''' <summary>
        ''' Rebuilds the log grid from the import history rows that match sSource, in the resource
        ''' sort order. Each history row becomes one grid row, plus one stop row when the run is
        ''' still in progress. A failure on one history row is logged and only that row is skipped.
        ''' </summary>
        Private Sub LoadTaskRows(ByVal sSource As String)
            Dim sDuration As String
            Dim dtimportend As DateTime
            Dim objtimespan As TimeSpan
            Dim pFileCount, index As Integer
            Dim sStatus As String
            Dim dtmimportbegin As DateTime
            Dim taskRow As DataGridViewRow
            Dim impFiledtset As DataTable
            Dim DatImporting As AppSession = Nothing
            impFiledtset = Nothing
            dtmimportbegin = Nothing
            dtimportend = Nothing
            objtimespan = Nothing
            sStatus = ""
            sDuration = ""
            Dim fcmpath As String = ""
            Try
                ResetLogGrid()
                PrimaryStatusUpdater.OnProcessStatusUpdate(Resources2.LoadingTasksStatus())
                DatImporting = New AppSession()
                impFiledtset = DatImporting.GetImportHistory()
                ' The filter is the source prefix resource followed by the quoted source name, and
                ' it is sorted by the history sort resource. firstrow is therefore the first row
                ' in that order, or Nothing when nothing matches.
                Dim objNew As DataRow() = impFiledtset.Select(Resources2.SourceFilterPrefix() & Pelvera.Windows.Application.Text.StringFormat.Quotes(sSource), Resources2.HistorySortOrder())

                ' Selection tracking is reset and the row total is set before any rows are added.
                Me.lastSelectedRowIndex = 0
                Me.totalRowCount = objNew.Length
                index = 0
                pFileCount = objNew.Length
                Dim firstrow As DataRow = If(objNew.Count() > 0, objNew(0), Nothing)

                For Each objrow As DataRow In objNew
                    Try
                        taskRow = New DataGridViewRow()
                        dtmimportbegin = CDate(objrow(Resources2.ImportBeginColumn()))
                        dtimportend = CDate(objrow(Resources2.ImportEndColumn()))

                        objtimespan = dtimportend.Subtract(dtmimportbegin)
                        ' A failed import shows the failed text; otherwise the stored status text
                        ' is shown. IIf evaluates both branches, which is harmless here because
                        ' both are plain reads.
                        sStatus = CStr(IIf(CBool(objrow(Resources2.ImportSucceededColumn())), objrow(Resources2.ImportStatusColumn()), Resources2.FailedStatusText()))

                        fcmpath = CStr(objrow(Resources2.TaskTypeColumn()))

                        ' Day-less format when under a day. For example, begin 10:00:00 and end
                        ' 11:30:15 the next day give Days 1, so the days format gets 1, 1, 30, 15.
                        sDuration = CStr(IIf(objtimespan.Days = 0, _
                            String.Format(Resources2.DurationFormat(), objtimespan.Hours, objtimespan.Minutes, objtimespan.Seconds), _
                            String.Format(Resources2.DurationWithDaysFormat(), objtimespan.Days, objtimespan.Hours, objtimespan.Minutes, objtimespan.Seconds)))

                        Dim sourceFile As String = Path.Combine(AppSession.GetTaskDataFolder(), objrow(Resources2.FolderNameColumn()).ToString())
                        Dim arrfileDetailMatrix As New ExportSummary()
                        Dim arrFileTenure As String()
                        Dim objimgstatus As Object
                        Dim objstopstatus As Object
                        Dim retrystatus As Boolean

                        arrFileTenure = Nothing

                        ' Primary and secondary task types get a file summary; every other type
                        ' gets an export summary. Both fill the same detail object and return an
                        ' array whose first four entries become grid cells.
                        If fcmpath.StartsWith(Resources2.PrimaryTaskPrefix()) Or fcmpath.StartsWith(Resources2.SecondaryTaskPrefix()) Then
                            arrFileTenure = BuildFileSummary(sourceFile, arrfileDetailMatrix)
                        Else
                            arrFileTenure = BuildExportSummary(fcmpath, sourceFile, arrfileDetailMatrix)
                        End If

                        objimgstatus = Nothing
                        objstopstatus = Nothing
                        retrystatus = False
                        Dim filetoBeChecked As String = sourceFile & Resources2.TaskFileSuffix()

                        ' Retry is probed for a non-failed retryable type, for any of the three
                        ' retry types, and for the file-check type only when its task file exists.
                        If (Not (sStatus = Resources2.FailedStatusText()) And fcmpath = Resources2.RetryableTaskType()) _
                            OrElse fcmpath = Resources2.FirstRetryTaskType() _
                            OrElse fcmpath = Resources2.SecondRetryTaskType() _
                            OrElse fcmpath = Resources2.ThirdRetryTaskType() _
                            OrElse (fcmpath = Resources2.FileCheckTaskType() And File.Exists(filetoBeChecked)) Then
                            Try
                                ' The export task is given the task file path cut back to its last
                                ' separator. If Run throws, the error is logged and retrystatus
                                ' stays False.
                                Dim myExportTask As New ExportTask(sSource, Resources2.ApplicationTitle(), filetoBeChecked.Substring(0, filetoBeChecked.LastIndexOf(Resources2.PathSeparator())))
                                retrystatus = CType(myExportTask, IExportOptions).Run()

                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                                Resources2.LogSourceName(), _
                                Resources2.LoadTaskRowsContext(), _
                                Resources2.ExportTaskName(), ex.Message)
                            End Try

                        End If
                        If retrystatus Then
                            ' The resource bitmap is disposed by Using, but the 20x20 copy made
                            ' from it stays alive as the cell image.
                            Using bmpCollection As Bitmap = My.Resources.RetryRound
                                Dim newSize As New Size(20, 20)
                                Dim retryImage As New Bitmap(bmpCollection, newSize)
                                objimgstatus = retryImage
                            End Using
                        End If

                        Dim showStop As Boolean = False

                        ' A running import is shown with the stoppable text and is followed by a
                        ' separate stop row.
                        If sStatus = Resources2.RunningStatusText() Then
                            showStop = True
                            sStatus = Resources2.StoppableStatusText()

                        End If

                        ' The cell order must match the grid's column order. If the summary array
                        ' has fewer than four entries, this throws and the per-row catch skips the
                        ' row.
                        taskRow.CreateCells(LogGrid, objimgstatus, dtmimportbegin, dtimportend, sDuration, arrFileTenure(0), arrFileTenure(1), arrFileTenure(2), arrFileTenure(3), sStatus, objstopstatus, objrow(Resources2.ImportSucceededColumn()))
                        ' The viewer appends its file names to the run's folder, which therefore ends in a separator.
                        taskRow.Tag = Path.Combine(AppSession.GetTaskDataFolder(), objrow(Resources2.FolderNameColumn()).ToString()) & Path.DirectorySeparatorChar
                        index += 1
                        ' pFileCount is at least 1 inside the loop, so there is no division by
                        ' zero. CInt rounds halves to even, so 1 of 8 gives 12.5, which becomes
                        ' 12.
                        PrimaryStatusUpdater.OnProcessStatusUpdate(Resources2.LoadingTasksStatus(), CInt(index / pFileCount * 100))

                        ' Rows are added through the helper when called off the UI thread, and
                        ' directly otherwise.
                        If LogGrid.InvokeRequired Then
                            GridUpdateHelper.AddRow(LogGrid, taskRow)
                        Else
                            LogGrid.Rows.Add(taskRow)
                        End If

                        If showStop Then
                            ' The stop row leaves every cell empty except the status text and a
                            ' False succeeded flag.
                            Dim ImportDetailsRowToStop As New DataGridViewRow
                            ImportDetailsRowToStop.CreateCells(LogGrid, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Nothing, _
                                                     Resources2.StopText(), _
                                                     Nothing, _
                                                     False)
                            If LogGrid.InvokeRequired Then
                                GridUpdateHelper.AddRow(LogGrid, ImportDetailsRowToStop)
                            Else
                                LogGrid.Rows.Add(ImportDetailsRowToStop)
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                            Resources2.LogSourceName(), _
                            Resources2.LoadTaskRowsContext(), _
                            Resources2.RowErrorText(), Resources2.SourcePrefixText() & sSource, ex.Message)
                    End Try
                Next

                ' Only the first history row in sort order is checked for a retry marker.
                If Not firstrow Is Nothing Then
                    UpdateRetryColumn(firstrow)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    Resources2.LogSourceName(), _
                    Resources2.LoadTaskRowsContext(), _
                    Resources2.SourcePrefixText() & sSource, ex.Message)
            Finally
                ' Runs even after a failure: it disposes the history connection and table, then
                ' selects the top row.
                If DatImporting IsNot Nothing Then
                    DatImporting.GetConnection().Dispose()
                    DatImporting = Nothing
                End If
                If impFiledtset IsNot Nothing Then
                    impFiledtset.Dispose()
                    impFiledtset = Nothing
                End If
                If LogGrid.Rows.Count > 0 Then
                    LogGrid.Rows.Item(0).Selected = True
                    ' Sets the descending glyph on the sort column only; the rows are not
                    ' re-sorted here, since they arrive in the history sort order.
                    LogGrid.Columns(Resources2.SortColumnName()).HeaderCell.SortGlyphDirection = SortOrder.Descending
                End If
                LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                GridUpdateHelper.SetForegroundWindow(IntPtr.Zero)
            End Try
        End Sub

        ''' <summary>
        ''' Sets the retry column of grid row 0 from a count file in the given run's folder, but
        ''' only for task types starting with one of the four prefixes. File-check and counted types
        ''' read the retry-count file. Other matching types read the log-count file, and only if it
        ''' exists. A count greater than zero shows the retry text; a failed read or a zero count
        ''' leaves the cell unchanged.
        ''' </summary>
        Private Sub UpdateRetryColumn(ByVal objrow As DataRow)
            Dim cmdcount As Integer
            Dim FileNameLoc As String
            Dim objDatImport As AppSession = Nothing
            objDatImport = New AppSession()
            cmdcount = 0
            FileNameLoc = Path.Combine(AppSession.GetTaskDataFolder(), objrow(Resources2.FolderNameColumn()).ToString())
            Dim sourcedatabase As String = objrow(Resources2.TaskTypeColumn()).ToString()

            If sourcedatabase.StartsWith(Resources2.SecondaryTaskPrefix()) OrElse _
               sourcedatabase.StartsWith(Resources2.PrimaryTaskPrefix()) OrElse _
               sourcedatabase.StartsWith(Resources2.ThirdTaskPrefix()) OrElse _
               sourcedatabase.StartsWith(Resources2.FourthTaskPrefix()) Then
                If sourcedatabase.Equals(Resources2.FileCheckTaskType()) OrElse _
                   sourcedatabase.Equals(Resources2.CountedTaskType()) Then

                    Dim CountPath As String = FileNameLoc & Resources2.RetryCountFileSuffix()
                    ' AndAlso skips the count test when the read fails, so a missing or unreadable
                    ' file leaves the cell as it was.
                    If AppSession.TryReadRetryCount(CountPath, cmdcount) AndAlso cmdcount > 0 Then
                        LogGrid.Rows.Item(0).Cells(Resources2.RetryColumnName()).Value = My.Resources.Retrytext1
                    End If

                ElseIf File.Exists(FileNameLoc & Resources2.LogCountFileSuffix()) Then
                    Dim LogCountPath As String = FileNameLoc & Resources2.LogCountFileSuffix()
                    If AppSession.TryReadLogCount(LogCountPath, cmdcount) AndAlso cmdcount > 0 Then
                        LogGrid.Rows.Item(0).Cells(Resources2.RetryColumnName()).Value = My.Resources.Retrytext1
                    End If
                End If

            End If
        End Sub

#End Region

#End Region


    End Class

End Namespace
