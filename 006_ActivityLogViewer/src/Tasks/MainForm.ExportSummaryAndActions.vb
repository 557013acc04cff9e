' Turns an export folder's log files into summary text and routes the form's ribbon, menu, grid
' and keyboard events, plus some housekeeping. BuildExportSummary loads an updated-process log and
' a history log into typed datasets. It adds up the per-list statistics over every run of each
' library and returns four display strings, while filling an ExportSummary by reference. Most
' handlers just pass a resource-defined action name to DoAction; the grid handlers first check the
' column, the cell value or the button state. The primary status updater shows a marquee while the
' temp folder is deleted, and the secondary one re-sorts expanded grid items. Most failures are
' caught and written to the active error log instead of reaching the user.
#Region "Directives"
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.IO
Imports System.ServiceModel
Imports System.Threading
#End Region
Namespace Tasks
    Partial Public Class MainForm
        Inherits System.Windows.Forms.Form
        Implements Core.IActivityLogView, Core.IActivityLogFilter, Core.IActionHost, Core.IActivityLogDialog, IProcessStatusUpdatable, RibbonLibrary.IActions

        ''' <summary>
        ''' Declared WithEvents so that Handles clauses elsewhere in the class can react to its
        ''' events; here it drives the marquee and status text while the temp folder is deleted.
        ''' </summary>
        Private WithEvents PrimaryStatusUpdater As ProcessStatusUpdater
        ''' <summary>
        ''' Runs the sort process for each expanded grid item when DoSorting is called.
        ''' </summary>
        Private WithEvents SecondaryStatusUpdater As ProcessStatusUpdater

        ''' <summary>
        ''' get details for list 
        ''' </summary>
        Private Function BuildExportSummary(ByVal type As String, ByVal exportFolder As String, ByRef totalCounts As Core.ExportSummary _
                                                     ) As String()
            ' Declared outside the Try so that the Finally block can drop the reference whatever
            ' path the method takes.
            Dim xmlRead As Services.ExportWebService = Nothing
            Try

                ' Used here as the holder of the process-result and library-settings datasets,
                ' which are filled from files below.
                xmlRead = New Services.ExportWebService("", "", Nothing, CType(4, SPAuthenticationMode))
                Dim isLogAvailable As Boolean = False
                Dim updatedLogFile = exportFolder & Resources2.UpdatedLogFileName()
                ' The summary depends on this updated log. If the file is missing, isLogAvailable
                ' stays False and the method falls through to the not-available strings.
                If (System.IO.File.Exists(updatedLogFile)) Then
                    CType(xmlRead.GetProcessResult(), DataSet).ReadXml(updatedLogFile)
                    isLogAvailable = True
                End If
                Dim historyLogFile = exportFolder & Resources2.HistoryLogFileName()
                ' The history log is optional to read. Without it, the library-settings dataset
                ' keeps whatever rows it already had, and there may be no libraries to loop over.
                If System.IO.File.Exists(historyLogFile) Then
                    CType(xmlRead.GetLibrarySettings(), DataSet).ReadXml(historyLogFile)
                End If
                If isLogAvailable Then
                    Dim listStatistics = xmlRead.GetProcessResult().ListProcessStatistics
                    Dim processDetailsRows = xmlRead.GetProcessResult().TaskProcessDetails
                    Dim processDetailsRow As Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult.TaskProcessDetailsRow = Nothing
                    Dim processedLists As Integer = 0
                    Dim sumFolders As Integer = 0
                    Dim listCount As Integer = 0
                    Dim sumFilesExported As Integer = 0
                    Dim sumTotalSize As Double = 0
                    Dim skippedLists As Integer = 0
                    Dim taskErrorCount As Integer = 0
                    Dim sumFoldersCreated As Integer = 0
                    Dim sumFileVersions As Integer = 0
                    Dim sumFiles As Integer = 0
                    Dim sumFoldersDeleted As Integer = 0
                    Dim sumFilesDeleted As Integer = 0
                    Dim sumErrors As Integer = 0
                    Dim sumVersionsExported As Integer = 0
                    Dim sumFilesIgnored As Integer = 0
                    Dim sumExportedSize As Double = 0
                    ' The task-level error count is read only when exactly one details row exists.
                    ' With zero rows, or with several, it stays 0.
                    If (processDetailsRows.Rows.Count = 1) Then
                        processDetailsRow = CType(processDetailsRows.Rows(0), Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult.TaskProcessDetailsRow)
                        If (Not processDetailsRow Is Nothing) Then
                            taskErrorCount = processDetailsRow.TotalTaskErrorCount
                        End If
                    End If
                    If (Not xmlRead.GetLibrarySettings() Is Nothing) Then
                        Dim libraries = xmlRead.GetLibrarySettings().Library
                        Dim pendingLists As Integer = 0
                        ' listCount holds the number of selected libraries. It is later compared
                        ' with the number of libraries that actually had statistics.
                        Dim libraryCount As Integer = libraries.Rows.Count
                        listCount = libraryCount
                        If (libraryCount > 0) Then
                            ' The branch is chosen by comparing the type argument with the
                            ' resource "Exported" value. Any other value goes to the Else branch,
                            ' and only the "Imported" value produces a result there.
                            If (type = Resources2.ExportedType()) Then ' Check the type, when it is "Exported"
                                For Each Library As Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings.LibraryRow In libraries.Rows  ' Loop the selected lists
                                    ' The filter matches the library name against the ListUrl
                                    ' column, so a library exported in several runs returns
                                    ' several rows. All of them are added together below.
                                    Dim statisticsRows = listStatistics.[Select]("ListUrl = " & StringFormat.Quotes(Library.Name))
                                    'this code is added for when multiple time software runs the totalFolders,Files, Fileversions shows wrongly
                                    Dim Folders As Integer = 0
                                    Dim Files As Integer = 0
                                    Dim FileVersions As Integer = 0
                                    Dim TotalSize As Double = 0
                                    Dim Errors As Integer = 0
                                    Dim FilesCreated As Integer = 0
                                    Dim FoldersCreated As Integer = 0
                                    Dim FilesExported As Integer = 0
                                    Dim FVsExported As Integer = 0
                                    Dim FilesIgnored As Integer = 0
                                    Dim FilesDeleted As Integer = 0
                                    Dim FoldersDeleted As Integer = 0
                                    Dim ExportedSize As Double = 0

                                    ' Each row is accumulated inside its own Try. If one row
                                    ' throws, it is logged and skipped, but fields already added
                                    ' from that row before the failure stay in the per-list
                                    ' totals.
                                    For Each row As Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult.ListProcessStatisticsRow In statisticsRows
                                        Try
                                            Folders += row.TotalFolders
                                            Files += row.TotalFiles
                                            FileVersions += row.TotalFileVersions
                                            Errors += row.TotalErrors
                                            FoldersCreated += row.FoldersCreated
                                            FoldersDeleted += row.FoldersDeleted
                                            FilesExported += row.FilesExported
                                            FVsExported += row.FileVersionsExported
                                            FilesIgnored += row.FilesIgnored
                                            FilesCreated += row.FilesCreated
                                            FilesDeleted += row.FilesDeleted
                                            TotalSize += row.TotalSize
                                            ExportedSize += row.ExportedSize
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.BuildExportSummaryMethodName(), Resources2.StatisticsErrorText(), ex.Message)
                                        End Try
                                    Next
                                    'this code is added for when multiple time software runs the totalFolders,Files, Fileversions shows wrongly
                                    If statisticsRows.Length > 0 Then
                                        ' Only libraries with at least one statistics row count as
                                        ' processed and add to the grand totals. For example,
                                        ' libraries A with rows of 10 and 5 files and B with no
                                        ' rows give processedLists 1 and sumFiles 15.
                                        processedLists += 1
                                        sumFolders += Folders
                                        sumFiles += Files
                                        sumFileVersions += FileVersions
                                        sumTotalSize += TotalSize
                                        sumExportedSize += ExportedSize
                                        sumFoldersCreated += FoldersCreated
                                        sumFoldersDeleted += FoldersDeleted
                                        ' Created files are counted as exported. A list with
                                        ' FilesExported 3 and FilesCreated 2 adds 5 to
                                        ' sumFilesExported.
                                        sumFilesExported += FilesExported + FilesCreated
                                        sumFilesDeleted += FilesDeleted
                                        sumVersionsExported += FVsExported
                                        sumFilesIgnored += FilesIgnored
                                        sumErrors += Errors
                                    End If
                                Next
                                pendingLists = listCount - processedLists
                                ' A zero total shows the resource zero-size text instead of a
                                ' converted size. Otherwise the Double is turned into a string and
                                ' passed to ProductStatisticsManager.ConvertSize for display.
                                Dim totalSizeText As String = CType(IIf(sumTotalSize.Equals(0), Resources2.ZeroSizeText(), ProductStatisticsManager.ConvertSize(CStr(sumTotalSize))), String)
                                Dim exportedSizeText As String = CType(IIf(sumExportedSize.Equals(0), Resources2.ZeroSizeText(), ProductStatisticsManager.ConvertSize(CStr(sumExportedSize))), String)
                                If pendingLists <= 0 Then
                                    pendingLists = processedLists
                                End If
                                If type = Resources2.ExportedType() Then
                                    ' Arguments this method does not compute are passed as 0 or
                                    ' False. The caller sees both size totals and the file and
                                    ' folder counts through the ByRef parameter.
                                    totalCounts = New Core.ExportSummary(sumFilesExported, sumFoldersCreated, sumFilesIgnored, 0, sumErrors, 0, False, 0, 0, sumExportedSize, sumTotalSize, sumFiles, sumFolders)
                                    ' The four strings are, in order: source files and folders
                                    ' with their total size, exported files and created folders
                                    ' with the exported size, ignored files, and errors. Each
                                    ' count is formatted with the resource count format.
                                    Return New String(3) {sumFiles.ToString(Resources2.CountFormat()) & Resources2.CountSeparator() & sumFolders.ToString(Resources2.CountFormat()) & Resources2.SizeSeparator() & totalSizeText, sumFilesExported.ToString(Resources2.CountFormat()) & Resources2.CountSeparator() & sumFoldersCreated.ToString(Resources2.CountFormat()) & Resources2.SizeSeparator() & exportedSizeText, sumFilesIgnored.ToString(Resources2.CountFormat()), sumErrors.ToString(Resources2.CountFormat())}
                                End If
                            Else
                                ' This loop sums neither sizes nor file versions, so the size
                                ' fields in totalCounts stay 0 for this path.
                                For Each Library As Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings.LibraryRow In libraries.Rows 'Loop the selected list for the GrpType to imported 
                                    Dim statisticsRows = listStatistics.[Select]("ListUrl = " & StringFormat.Quotes(Library.Name))
                                    'this code is added for when multiple time software runs the totalFolders,Files, Fileversions shows wrongly
                                    Dim Folders As Integer = 0
                                    Dim Files As Integer = 0
                                    Dim FileVersions As Integer = 0
                                    Dim Errors As Integer = 0
                                    Dim FilesCreated As Integer = 0
                                    Dim FoldersCreated As Integer = 0
                                    Dim FilesExported As Integer = 0
                                    Dim FVsExported As Integer = 0
                                    Dim FilesIgnored As Integer = 0
                                    Dim FilesDeleted As Integer = 0
                                    Dim FoldersDeleted As Integer = 0
                                    Dim ExportedSize As Double = 0
                                    For Each row As Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult.ListProcessStatisticsRow In statisticsRows
                                        Try
                                            Folders += row.TotalFolders
                                            Files += row.TotalFiles
                                            FileVersions += row.TotalFileVersions
                                            Errors += row.TotalErrors
                                            FoldersCreated += row.FoldersCreated
                                            FilesExported += row.FilesExported
                                            FilesIgnored += row.FilesIgnored
                                            FilesCreated += row.FilesCreated
                                            FilesDeleted += row.FilesDeleted
                                            FoldersDeleted += row.FoldersDeleted

                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.ImportLogModuleName(), Resources2.ImportStatisticsMethodName(), Resources2.StatisticsErrorText(), ex.Message)

                                        End Try

                                    Next
                                    'this code is added for when multiple time software runs the totalFolders,Files, Fileversions shows wrongly
                                    If type = Resources2.ImportedType() AndAlso statisticsRows.Length > 0 Then
                                        ' The method returns inside the loop at the first library
                                        ' that has statistics rows, so later libraries are never
                                        ' read. Because the sums start at 0, they equal that
                                        ' single library's values, and the strings and totalCounts
                                        ' describe the same list.
                                        sumFolders += Folders
                                        sumFiles += Files
                                        sumFoldersCreated += FoldersCreated
                                        sumFilesExported += FilesExported + FilesCreated
                                        sumFilesIgnored += FilesIgnored
                                        sumErrors += Errors
                                        totalCounts = New Core.ExportSummary(sumFilesExported, sumFoldersCreated, sumFilesIgnored, 0, sumErrors, 0, False, 0, 0, sumExportedSize, sumTotalSize, sumFiles, sumFolders)
                                        ' Unlike the exported summary, the first two strings end
                                        ' with the literal "Folder(s)" instead of a size text.
                                        Return New String(3) {Files.ToString(Resources2.CountFormat()) & Resources2.CountSeparator() & Folders.ToString(Resources2.CountFormat()) & "Folder(s)", (FilesExported + FilesCreated).ToString(Resources2.CountFormat()) & Resources2.CountSeparator() & FoldersCreated.ToString(Resources2.CountFormat()) & "Folder(s)", FilesIgnored.ToString(Resources2.CountFormat()), Errors.ToString(Resources2.CountFormat())}
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any failure while reading the files or the datasets is logged here, and control
                ' falls through to the not-available result.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.ImportLogModuleName(), Resources2.BuildExportSummaryMethodName(), ex.Message)
            Finally
                xmlRead = Nothing
            End Try
            ' Reached when there is no updated log, no library settings, no libraries, no matching
            ' type, or an exception. In these cases totalCounts is left as the caller passed it.
            Return New String(3) {Resources2.NotAvailableText(), Resources2.NotAvailableText() _
                                , Resources2.ZeroCountText(), Resources2.ZeroCountText()}
        End Function
        ''' <summary>
        ''' Adds a bold, highlighted row to the grid
        ''' </summary>
        ''' <param name="outerPanel"></param>
        ''' <param name="processImage"></param>
        ''' <remarks></remarks>
        Private Sub AddBoldGridRow(ByVal outerPanel As DataGridView, ByVal processImage() As Object)
            ' CreateCells builds cells that match the grid's columns and fills them in order from
            ' the processImage values.
            Dim newRow As New System.Windows.Forms.DataGridViewRow
            newRow.CreateCells(outerPanel, processImage)
            ' The bold font is derived from the grid's default cell font, so the family and size
            ' follow the grid.
            newRow.DefaultCellStyle.Font = New Font(outerPanel.DefaultCellStyle.Font, FontStyle.Bold)
            newRow.DefaultCellStyle.BackColor = Color.LightGray
            ' The selection colours match the normal colours, so a selected summary row looks the
            ' same as an unselected one.
            newRow.DefaultCellStyle.SelectionBackColor = Color.LightGray
            newRow.DefaultCellStyle.SelectionForeColor = Color.Black
            ' Invoke runs the add on the thread that owns the grid, so a worker thread can call
            ' this method. The call waits until the row is added.
            outerPanel.Invoke(New AddRowDelegate(AddressOf outerPanel.Rows.Add), newRow)
        End Sub

        ''' <summary>
        ''' Shows the status window.
        ''' </summary>
        Private Sub ShowStatusForm()
            Try
                ' Only one status window should be shown to the user. 
                ' If it is closed, a  new instance is created.
                ' If it is in minimized state, it is brought to normal and
                ' focus is set on the existing instance.
                If (Me.statusForm Is Nothing OrElse Me.statusForm.IsDisposed) Then
                    ' A new window is created only when none exists or the last one was disposed
                    ' after closing. Otherwise the existing instance is reused.
                    Me.statusForm = New Status.StatusForm(Core.AppSession.GetSettings())
                    Me.statusForm.SetAlwaysVisible(True)
                    Me.statusForm.SetOptions(New Filters.DefaultStatusOptions)
                    Me.statusForm.Show(Me)
                End If
                ' These steps run for both new and existing windows, so a minimized status window
                ' is restored and brought to the front.
                Me.statusForm.BringToFront()
                Me.statusForm.WindowState = FormWindowState.Normal
                Me.statusForm.Visible = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.ShowStatusFormMethodName(), ex.Message)
            End Try
        End Sub


        Private Sub CheckEvaluationLicense()
            ' Trial and free editions return at once. The renewal check runs only for other
            ' evaluation types.
            If (Product.EvalType = EvalTypeEnum.Trial Or Product.EvalType = EvalTypeEnum.Free) Then
                Return
            End If
            Dim session As Core.AppSession = Nothing
            Try
                session = New Core.AppSession
                ' When renewal is due, the renewal action is triggered and the form is repainted
                ' afterwards.
                If (session.IsRenewalDue()) Then
                    DoAction(Resources2.Action09(), "", False)
                    Refresh()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.CheckEvaluationMethodName(), ex.Message)
            Finally
                ' The session's connection is disposed in Finally, so it is released even if the
                ' renewal check or the action throws.
                If (Not session Is Nothing) Then
                    session.GetConnection().Dispose()
                    session = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Each of these ribbon and menu handlers passes a fixed, resource-defined action name to
        ''' DoAction, with no argument and False as the third value. Only Action04 and Help also
        ''' pass a resource argument.
        ''' </summary>
        Private Sub OnAction01Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action01(), "", False)
        End Sub

        Private Sub OnAction02Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action02(), "", False)
        End Sub

        Private Sub OnAction03Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action03(), "", False)
        End Sub

        Private Sub OnAction04Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action04(), Resources2.Action04Argument(), False)
        End Sub

        Private Sub OnAction05Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action05(), "", False)
        End Sub

        Private Sub OnAction06Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action06(), "", False)
        End Sub

        Private Sub OnAction07Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action07(), "", False)
        End Sub

        Private Sub OnAction08Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action08(), "", False)
        End Sub

        Private Sub OnAction09Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action09(), "", False)
        End Sub

        Private Sub OnAction10Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action10(), "", False)
        End Sub

        Private Sub OnViewDetailsClick(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' Opens details only when the last selected row's details image carries a True
                ' Tag. With no selection, a non-image cell or a non-Boolean Tag, the exception is
                ' swallowed and nothing happens.
                If CBool(CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1).Cells(Resources2.ViewDetailsColumnName()).Value, Bitmap).Tag) Then
                    DoAction(Resources2.ViewDetailsAction(), "", False)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub OnAction11Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action11(), "", False)
        End Sub

        Private Sub OnHelpClick(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.HelpAction(), Resources2.HelpTopic(), False)
        End Sub

        Private Sub OnAction12Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action12(), "", False)
        End Sub

        Private Sub OnAction13Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action13(), "", False)
        End Sub

        Private Sub OnAction14Click(ByVal sender As Object, ByVal e As EventArgs)
            DoAction(Resources2.Action14(), "", False)
        End Sub

        Private Sub NoOpHandler1(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub NoOpHandler2(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub NoOpHandler3(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub NoOpHandler4(ByVal sender As Object, ByVal e As EventArgs)
        End Sub

        Private Sub OnExitClick(ByVal sender As Object, ByVal e As EventArgs)
            ' The closing status is shown before Close. When the application is not exiting, the
            ' status returns to ready after the form closes.
            OnProcessStatusUpdate(Resources2.ClosingStatusText())
            Close()
            If CBool(exitAppOnClose) Then
                Application.Exit()
            Else
                OnProcessStatusUpdate(Resources2.ReadyStatusText())
            End If
        End Sub

        Private Sub DoSorting(ByVal sortOption As String, ByVal sortByOption As RibbonLibrary.SortByOption) Implements RibbonLibrary.IActions.DoSorting
            ' The sort settings are stored before the loop so that each sort process started below
            ' sees the new option.
            Me.sortOption = sortOption
            Me.sortEnabled = True
            Me.sortByOption = sortByOption
            For Each item As GridEvents.ExportItem In TaskGrid.GetItems()
                ' Only expanded items are re-sorted. Their child items are cleared first, and the
                ' secondary updater then starts the sort process with the item as its argument.
                If item.IsExpanded() Then
                    item.GetItems().Clear()
                    SecondaryStatusUpdater.StartProcess(Me, Resources2.SortProcessName(), New Object() {item, ""})
                End If
            Next
        End Sub

        Private Sub OnGridCellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            Try
                ' Header clicks report -1 for the row or column index and are ignored.
                If e.RowIndex <> -1 And e.ColumnIndex <> -1 Then
                    Dim column As DataGridViewColumn = LogGrid.Columns(e.ColumnIndex)
                    Dim row As DataGridViewRow = LogGrid.Rows(e.RowIndex)
                    ' The usage-limit check comes first, so a status link showing the usage-limit
                    ' text refreshes usage data and opens the usage dialog instead of the view
                    ' action handled by the next branch.
                    If TypeOf column Is DataGridViewLinkColumn AndAlso column.Name = Resources2.StatusColumnName() AndAlso LogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value IsNot Nothing AndAlso LogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString().Trim() = Resources2.UsageLimitText() Then
                        UsageTracking.UsageSync.Update(False, False)
                        Dim usageDialog As New UsageInformationDialog()
                        usageDialog.ShowDialog()
                    ElseIf TypeOf column Is DataGridViewLinkColumn And column.Name = Resources2.StatusColumnName() Then
                        DoAction(Resources2.Action06(), "", False)
                    ElseIf TypeOf column Is DataGridViewImageColumn And column.Name = Resources2.InfoColumnName() And Not LogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Then
                        DoAction(Resources2.HelpAction(), "", False)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.GridCellClickMethodName(), ex.Message)
            End Try
        End Sub

        Private Sub OnGridRowChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim currentRow As DataGridViewRow = Nothing
            Try
                currentRow = LogGrid.CurrentRow
                ' While IsRowSelecting is True, a row change neither records the row index nor
                ' loads an entry.
                If Not IsRowSelecting AndAlso currentRow IsNot Nothing Then
                    lastSelectedRowIndex = currentRow.Index
                    LoadSelectedEntry()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.GridRowChangedMethodName(), ex.Message)
            Finally
                ' The toolbar is refreshed even when loading fails. A usage-limit status then
                ' disables closing, printing and exporting, and this must come after
                ' UpdateToolbarState so that it is not overwritten.
                UpdateToolbarState()
                If currentRow IsNot Nothing AndAlso currentRow.Cells(Resources2.StatusColumnName()).Value IsNot Nothing AndAlso currentRow.Cells(Resources2.StatusColumnName()).Value.ToString().Trim() = Resources2.UsageLimitText() Then
                    CloseButton.Enabled = False
                    PrintButton.Enabled = False
                    ExportButton.Enabled = False
                End If
            End Try
        End Sub

        Private Sub OnViewClick(ByVal sender As Object, ByVal e As EventArgs)
            ' The view action runs only if the last mouse press, recorded by OnGridMouseDown, was
            ' the left button and the print button is enabled.
            If leftButtonDown And PrintButton.Enabled Then
                DoAction(Resources2.Action06(), "", False)
            End If
        End Sub

        Private Sub OnGridKeyDown2(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' Only a plain Enter with no modifier triggers the view action. Marking the key as
            ' handled keeps the grid from also processing it.
            If e.KeyCode = Keys.Return And Not e.Alt And Not e.Control And Not e.Shift And PrintButton.Enabled Then
                DoAction(Resources2.Action06(), "", False)
                e.Handled = True
            End If
        End Sub

        Private Sub OnGridMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            leftButtonDown = (e.Button = MouseButtons.Left)
        End Sub

        Private Sub OnGridDataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.GridDataErrorMethodName(), e.Exception.ToString())
            ' After the error is logged, the grid is told not to throw it, so bad cell data does
            ' not interrupt the user.
            e.ThrowException = False
        End Sub

        Private Sub OnFormShown()
        End Sub

        Private Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
            Try
                Dim threadError As Exception = e.Exception
                ' Unhandled UI-thread exceptions are shown only as a message box. A failure while
                ' showing it is swallowed so that the handler itself never throws.
                MessageBox.Show(threadError.Message, Resources2.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub DeleteTempFolder()
            Try
                ' The marquee is switched on before the delete and reset in Finally, so it stops
                ' even if the recursive delete fails partway.
                PrimaryStatusUpdater.MarqueeStyle = True
                PrimaryStatusUpdater.OnProcessStatusUpdate(Resources2.DeletingTempStatusText())
                If Directory.Exists(Core.AppSession.GetTempFolder()) Then
                    ' The whole temp folder is deleted recursively, including its subfolders and
                    ' files.
                    Directory.Delete(Core.AppSession.GetTempFolder(), True)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.DeleteTempFolderMethodName(), ex.Message)
            Finally
                PrimaryStatusUpdater.MarqueeStyle = False
            End Try
        End Sub

        Private Function FileExistsInAppData(ByVal folderName As String) As Boolean
            Dim exists As Boolean = False
            Try
                ' Any failure while building the path or checking the file is logged, and the
                ' method returns False.
                exists = File.Exists(GetAppDataFilePath(folderName))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.AppDataMethodName(), ex.Message)
            End Try
            Return exists
        End Function

        Private Function GetAppDataFilePath(ByVal folderName As String) As String
            ' The path is built as app data folder, then folderName, then the resource data file
            ' name. On failure it is logged and an empty string is returned.
            Dim filePath As String = Core.AppSession.GetAppDataFolder()
            Try
                filePath = Path.Combine(filePath, folderName)
                filePath = Path.Combine(filePath, Resources2.DataFileName())
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogModuleName(), Resources2.AppDataMethodName(), filePath, ex.Message)
                filePath = String.Empty
            End Try
            Return filePath
        End Function

        Private Sub NotifyServiceShutdown()
            Try
                ' The pipe address comes from a resource format string filled with the session's
                ' pipe name.
                Dim address As String = String.Format(Resources2.PipeAddressFormat(), Core.AppSession.GetPipeName())
                ' The Using block disposes the factory after the channel is closed. Transport
                ' security is turned off with NetNamedPipeSecurityMode.None.
                Using factory As New ChannelFactory(Of Legacy.IPipeService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(address))
                    Dim channel As Legacy.IPipeService = factory.CreateChannel()
                    ' The channel is created and closed at once, without calling any service
                    ' operation on it. If the endpoint cannot be reached, the exception is logged
                    ' under the application title.
                    channel.Close()
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.ServiceLogModuleName(), Resources2.NotifyServiceShutdownMethodName(), Dialogs.AboutDialog.AppTitle, ex.Message)
            End Try
        End Sub

    End Class
End Namespace
