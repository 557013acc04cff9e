' Shows a history grid of task runs that ended within the last number of days typed by the user,
' and lets the user step through rows, open a run's log, and delete one run, several runs or the
' whole shown history. Loading and the bulk deletes run as named processes through statusUpdater.
' The thread it starts calls ProcessStart, which dispatches to LoadHistory, RemoveSelectedRuns or
' DeleteAllHistory. Grid work off the UI thread goes through GridUpdateHelper or Invoke. Row
' navigation shares currentRowIndex and rowCount, and UpdateTaskInfo and UpdateRowDetails copy the
' selected row's cells into the fields the view interface exposes.
Imports Core
Imports Tasks
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI

Namespace ActivityLogViewer
Partial Public Class ActivityLogViewerForm
    Implements IActivityLogView, IActivityLogFilter, IActionHost, IActivityLogDialog

    ''' <summary>
    ''' Parameterless delegate used to marshal grid and status updates from the background load
    ''' thread onto the UI thread with Invoke.
    ''' </summary>
    Delegate Sub InvokeCallback()

    ''' <summary>
    ''' These fields cache the selected row's cells so the view properties can be read without
    ''' touching the grid; UpdateTaskInfo and UpdateRowDetails refill them.
    ''' </summary>
    Private _taskName As String
    Private _taskType As String
    Private _startTime As String
    Private _endTime As String
    Private _elapsedTime As String
    Private _remarks As String
    Private _domainUserName As String
    ''' <summary>
    ''' Full path of the selected run's activity log, taken from the row's Tag, which LoadHistory
    ''' sets to the activity log folder combined with the file name.
    ''' </summary>
    Private _activityLogPath As String
    ''' <summary>
    ''' True when no row was loaded by the last UpdateRowDetails call, and False once a valid row's
    ''' details were copied.
    ''' </summary>
    Private _unread As Boolean
    Private _unlock As Boolean
    ''' <summary>
    ''' Index of the selected grid row; it is only used when it lies between 0 and the row count
    ''' minus 1.
    ''' </summary>
    Private currentRowIndex As Integer
    ''' <summary>
    ''' Number of rows set by the last LoadHistory or DeleteAllHistory, and the upper bound
    ''' CanMovePrevious checks against.
    ''' </summary>
    Private rowCount As Integer
    ''' <summary>
    ''' Total and processed counts for the current load, used to report progress as a percentage.
    ''' </summary>
    Private totalLogCount As Integer
    Private processedLogCount As Integer

    ''' <summary>
    ''' Set while SelectCurrentRow changes CurrentCell, so LogGrid_SelectionChanged ignores the
    ''' selection change it causes.
    ''' </summary>
    Private isSelectingRow As Boolean = False
    Private _isDataLoaded As Boolean = False
    ''' <summary>
    ''' Records whether the last mouse-up on the grid was the left button; LogGrid_DoubleClick opens
    ''' a log only in that case.
    ''' </summary>
    Private isLeftButtonDown As Boolean = False
    ''' <summary>
    ''' Runs each named process on a new thread, raising ProcessStart and ProcessCancel back to this
    ''' form.
    ''' </summary>
    Private WithEvents statusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.NewThread)
    Private isCancelRequested As Boolean = False
    ''' <summary>
    ''' Look-back window in days for the history filter; ValidateDays replaces it with the
    ''' DaysTextBox value.
    ''' </summary>
    Private daysToShow As Integer = 7
    ''' <summary>
    ''' Emptied by DeleteAllHistory together with the grid.
    ''' </summary>
    Private hiddenRowsTable As New Hashtable

#Region "IActivityLogView Properties"

    Public ReadOnly Property TaskName() As String Implements IActivityLogView.TaskName
        Get
            Return _taskName
        End Get
    End Property

    Public ReadOnly Property TaskType() As String Implements IActivityLogView.TaskType
        Get
            Return _taskType
        End Get
    End Property

    ''' <summary>
    ''' Tests the task type cached by UpdateTaskInfo, so it reflects the row that was current at the
    ''' last navigation or delete.
    ''' </summary>
    Public ReadOnly Property IsManagementTaskType() As Boolean Implements IActivityLogView.IsManagementTaskType
        Get
            Return _taskType.Contains(Resources2.У())
        End Get
    End Property

    ''' <summary>
    ''' Resets the name and type to empty, then fills them from the current row only when
    ''' currentRowIndex is in range; out of range, both stay empty.
    ''' </summary>
    Private Sub UpdateTaskInfo()
        _taskName = String.Empty
        _taskType = String.Empty

        If LogGrid.Rows.Count >= 1 And currentRowIndex >= 0 And currentRowIndex < LogGrid.Rows.Count Then
            Dim gridRow As DataGridViewRow = LogGrid.Rows(currentRowIndex)
            If gridRow IsNot Nothing Then
                _taskName = gridRow.Cells("TaskNameColumn").Value.ToString
                _taskType = gridRow.Cells("TaskTypeColumn").Value.ToString
            End If
        End If
    End Sub

    Public ReadOnly Property ActivityLogPath() As String Implements IActivityLogView.ActivityLogPath
        Get
            Return _activityLogPath
        End Get
    End Property

    Public ReadOnly Property EndTime() As String Implements IActivityLogView.EndTime
        Get
            Return _endTime
        End Get
    End Property

    Public ReadOnly Property ElapsedTime() As String Implements IActivityLogView.ElapsedTime
        Get
            Return _elapsedTime
        End Get
    End Property

    Public ReadOnly Property Remarks() As String Implements IActivityLogView.Remarks
        Get
            Return _remarks
        End Get
    End Property

    Public ReadOnly Property DomainUserName() As String Implements IActivityLogView.DomainUserName
        Get
            Return _domainUserName
        End Get
    End Property

    Public ReadOnly Property StartTime() As String Implements IActivityLogView.StartTime
        Get
            Return _startTime
        End Get
    End Property

    Public Property Unread() As Boolean Implements IActivityLogView.Unread
        Get
            Return _unread
        End Get
        Set(ByVal Value As Boolean)
            _unread = Value
        End Set
    End Property

    Public Property Unlock() As Boolean Implements IActivityLogView.Unlock
        Get
            Return _unlock
        End Get
        Set(ByVal Value As Boolean)
            _unlock = Value
        End Set
    End Property

    ''' <summary>
    ''' Clears the cached details, then copies them from the current row when currentRowIndex is in
    ''' range. An out-of-range index leaves Unread True and Unlock False.
    ''' </summary>
    Private Sub UpdateRowDetails()
        _startTime = ""
        _endTime = ""
        _remarks = ""
        _activityLogPath = ""
        _unread = True
        _unlock = False

        If LogGrid.Rows.Count >= 1 And currentRowIndex >= 0 And currentRowIndex < LogGrid.Rows.Count Then
            Dim gridRow As DataGridViewRow = LogGrid.Rows(currentRowIndex)
            _startTime = gridRow.Cells("StartTimeColumn").Value.ToString
            _endTime = gridRow.Cells("EndTimeColumn").Value.ToString
            _elapsedTime = gridRow.Cells("ElapsedTimeColumn").Value.ToString
            _remarks = gridRow.Cells("RemarksColumn").Value.ToString
            ' The Tag holds the log path that LoadHistory built with Path.Combine.
            _activityLogPath = gridRow.Tag.ToString

            _unread = False
            ' The unlock cell is converted with CBool, so the stored value must convert to a
            ' Boolean.
            _unlock = CBool(gridRow.Cells("UnlockColumn").Value)
        End If
    End Sub

    ''' <summary>
    ''' Next moves toward row 0, so it is allowed only when the index is above 0; with 3 rows and
    ''' index 0 it returns False.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements IActivityLogView.CanMoveNext
        Return currentRowIndex > 0
    End Function

    ''' <summary>
    ''' Previous moves toward the last row; with rowCount 3 it is allowed for index 0 and 1 but not
    ''' 2.
    ''' </summary>
    Public Function CanMovePrevious() As Boolean Implements IActivityLogView.CanMovePrevious
        Return rowCount - 1 > currentRowIndex
    End Function

    ''' <summary>
    ''' Steps the index down by one, selects that row in the grid and refreshes the cached fields;
    ''' it returns False when already at row 0 or when selection fails.
    ''' </summary>
    Public Function DoNext() As Boolean Implements IActivityLogView.DoNext
        Dim result As Boolean = False

        If CanMoveNext() Then
            currentRowIndex = (currentRowIndex - 1)
            result = SelectCurrentRow()
            UpdateTaskInfo()
            UpdateRowDetails()
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Mirror of DoNext: steps the index up by one and refreshes the selection and cached fields;
    ''' it returns False at the last row.
    ''' </summary>
    Public Function DoPrevious() As Boolean Implements IActivityLogView.DoPrevious
        Dim result As Boolean = False

        If CanMovePrevious() Then
            currentRowIndex = (currentRowIndex + 1)
            result = SelectCurrentRow()
            UpdateTaskInfo()
            UpdateRowDetails()
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Read state is not kept, so marking a run as read changes nothing, and UnreadItemCount stays
    ''' 0.
    ''' </summary>
    Public Sub SetFlagAsRead() Implements IActivityLogView.SetFlagAsRead
        'Nothing to do in this version.
    End Sub

    Public ReadOnly Property UnreadItemCount() As Integer Implements IActivityLogView.UnreadItemCount
        Get
            Return 0
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Moves the grid's current cell to the row at currentRowIndex and returns True, or returns
    ''' False when the index is out of range.
    ''' </summary>
    Private Function SelectCurrentRow() As Boolean
        Dim result As Boolean = False
        Try
            If LogGrid.Rows.Count >= 1 And currentRowIndex >= 0 And currentRowIndex < LogGrid.Rows.Count Then
                UpdateRowDetails()
                Dim gridRow As DataGridViewRow = LogGrid.Rows(currentRowIndex)
                ' Raised before CurrentCell changes so the SelectionChanged handler it fires skips
                ' its own update; the Finally block clears it even if the change throws.
                SelectingRow = True
                LogGrid.CurrentCell = gridRow.Cells("TaskNameColumn")
                result = True
            End If
        Finally
            SelectingRow = False
        End Try
        Return result
    End Function

    Private Property SelectingRow() As Boolean
        Get
            Return isSelectingRow
        End Get
        Set(ByVal value As Boolean)
            isSelectingRow = value
        End Set
    End Property

    ''' <summary>
    ''' Opens the connection log dialog modally, owned by this form, for either viewer type shown,
    ''' then disposes it; any other viewer type opens nothing.
    ''' </summary>
    Public Sub LoadActivityLogViewerDialog(ByVal controller As IActionHost, ByVal viewer As ILogViewer) Implements IActivityLogDialog.LoadActivityLogViewerDialog
        If TypeOf (viewer) Is Legacy.LegacyLogViewer Then
            Dim dialog As New SharePointConnection.ActivityLogDialog(controller, viewer)
            dialog.ShowDialog(Me)
            dialog.Dispose()
            dialog = Nothing
        ElseIf TypeOf (viewer) Is Loaders.LoaderLogViewer Then
            Dim dialog As New SharePointConnection.ActivityLogDialog(controller, viewer)
            dialog.ShowDialog(Me)
            dialog.Dispose()
            dialog = Nothing
        End If
    End Sub

    Public ReadOnly Property IsDataLoaded() As Boolean Implements IActivityLogDialog.IsDataLoaded
        Get
            Return _isDataLoaded
        End Get
    End Property

    ''' <summary>
    ''' The DoubleClick event carries no button, so the left button is checked through the flag set
    ''' in LogGrid_MouseUp.
    ''' </summary>
    Private Sub LogGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogGrid.DoubleClick
        If isLeftButtonDown = True And ViewLogButton.Enabled = True Then DoAction(Resources2.abs())
    End Sub

    Private Sub LogGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LogGrid.KeyDown
        ' Only a plain Enter opens the log; Handled stops the grid from also moving to the next
        ' row.
        If e.KeyCode = Keys.Enter And e.Alt = False And e.Control = False And e.Shift = False Then
            If ViewLogButton.Enabled = True Then
                DoAction(Resources2.abs())
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub LogGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LogGrid.MouseUp
        isLeftButtonDown = (e.Button = Windows.Forms.MouseButtons.Left)
        'The action is triggered when the user stops the mouse drag,
        'not when the drag begins.
    End Sub

    ''' <summary>
    ''' Tracks user-driven selection: it syncs currentRowIndex and the cached details from the
    ''' grid's current row, logs any error, and always refreshes the command buttons.
    ''' </summary>
    Private Sub LogGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogGrid.SelectionChanged
        Try
            If SelectingRow = False And LogGrid.Rows.Count >= 1 Then
                Dim gridRow As DataGridViewRow = Nothing
                gridRow = LogGrid.CurrentRow
                If Not gridRow Is Nothing Then
                    currentRowIndex = gridRow.Index
                    UpdateRowDetails()
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("LogGrid", Resources2.abt(), ex.Message)
        Finally
            'Update the status.
            UpdateStatus()
        End Try
    End Sub

    ''' <summary>
    ''' Lets only digits and control keys such as Backspace into the days box; pasted text is not
    ''' filtered here, so ValidateDays still checks it.
    ''' </summary>
    Private Sub DaysTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DaysTextBox.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub DaysTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DaysTextBox.TextChanged
        Me.UpdateStatus()
    End Sub

    ''' <summary>
    ''' Runs on the statusUpdater thread: it clears any earlier cancel request, disables Cancel, and
    ''' then dispatches on the process name passed to StartProcess.
    ''' </summary>
    Private Sub StatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
        isCancelRequested = False
        statusUpdater.CanCancel = False
        Select Case e.ProcessName
            Case Resources2.ala()
                LoadHistory()
            Case Resources2.ald()
                'Remove the task activity log and history log file(s)
                'of the selected rows in the grid.
                RemoveSelectedRuns()
            Case Resources2.akx()
                'Clear the history log.
                DeleteAllHistory()
        End Select
    End Sub

    ''' <summary>
    ''' Records the request in isCancelRequested, which LoadHistory checks before adding its
    ''' placeholder row.
    ''' </summary>
    Private Sub StatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles statusUpdater.ProcessCancel
        isCancelRequested = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' The static flag limits the setup to the first activation, so later activations do not reload
    ''' the grid.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Static isInitialized As Boolean = False
        Try
            'Refresh the task activity log list only when the form is loaded and activated.
            If isInitialized = False Then
                isInitialized = True
                Me.Refresh()
                Me.Select()
                Dim session As AppSession = Nothing
                Try
                    session = New AppSession
                    ' The unlock option is available only when the product's evaluation type is
                    ' neither Evaluation nor None.
                    UnlockCheckBox.Enabled = Not (Usage.Product.EvalType = Usage.EvalTypeEnum.Evaluation Or Usage.Product.EvalType = Usage.EvalTypeEnum.None)

                    'Load the SilentMode setting between different runs of the program.
                    If UnlockCheckBox.Enabled = True Then
                        UnlockCheckBox.Checked = session.GetSilentMode()
                    End If
                Catch ex As Exception
                    Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.Ў(), Resources2.afa(), ex.Message)
                Finally
                    If Not session Is Nothing Then
                        ' The session's connection is disposed in Finally so it is released
                        ' whether or not reading the setting failed.
                        session.SessionConnection().Dispose()
                        session = Nothing
                    End If
                End Try
                ' Starts the first history load with the default 7-day window, since ValidateDays
                ' has not run yet.
                statusUpdater.StartProcess(Me, Resources2.ala(), Nothing)
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.alq(), Resources2.alt(), ex.Message)
        Finally
            ' Called in Finally so the Activated event is still raised when setup throws.
            MyBase.OnActivated(e)
        End Try
    End Sub


    ''' <summary>
    ''' F5 with no modifier keys reloads the history; other keys pass through to the base handler.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.Control = False And e.Shift = False And e.Alt = False Then
                Select Case e.KeyCode
                    Case Keys.F5
                        DoAction(Resources2.acw())
                End Select
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.alr(), Resources2.als(), ex.Message)
        Finally
            MyBase.OnKeyDown(e)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the unlock state for the next run; when the checkbox is disabled, True is stored in
    ''' its place.
    ''' </summary>
    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        Dim session As AppSession = Nothing
        Try
            session = New AppSession
            'Remember the SilentMode state between different runs.
            If UnlockCheckBox.Enabled = True Then
                session.SetSilentMode(UnlockCheckBox.Checked)
            Else
                session.SetSilentMode(True)
            End If
            session.Persist()
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.Ў(), Resources2.afa(), ex.Message)
        Finally
            If Not session Is Nothing Then
                session.SessionConnection().Dispose()
                session = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Off the UI thread the rows are cleared through GridUpdateHelper, and on it they are cleared
    ''' directly.
    ''' </summary>
    Private Sub ClearGrid()
        If LogGrid.InvokeRequired Then
            GridUpdateHelper.ClearRows(LogGrid)
        Else
            LogGrid.Rows.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Runs on the statusUpdater thread: it reads the import history, keeps rows newer than today
    ''' minus daysToShow, builds one grid row per entry and reports progress. Afterwards it selects
    ''' row 0, restores painting and refreshes the buttons.
    ''' </summary>
    Private Sub LoadHistory()
        Dim count As Integer
        Dim statusText As String
        Dim finishedAt, fromDate As Date
        Dim startedAt As Date
        Dim elapsed As TimeSpan
        Dim gridRow As DataGridViewRow

        Dim session As AppSession = Nothing
        Dim table As DataTable = Nothing

        Try
            Dim taskNameValue As String
            Dim taskTypeValue As String
            Dim rows As DataRow()
            Dim logRow As DataRow
            ' Painting is locked during the rebuild and released with IntPtr.Zero in Finally, so
            ' the grid repaints even when the load fails.
            GridUpdateHelper.LockWindowPainting(LogGrid.Handle)
            GridUpdateHelper.ClearRows(LogGrid)

            ' Column sizing must run on the UI thread, so it is invoked on the grid.
            LogGrid.Invoke(New InvokeCallback(AddressOf ResetColumnSizes))

            statusUpdater.OnProcessStatusUpdate(Resources2.aln())
            fromDate = Date.Today.AddDays(daysToShow * -1)

            session = New AppSession
            table = session.ReadImportHistory()
            rows = table.Select(Resources2.alo() + Pelvera.Windows.Application.Text.StringFormat.Quotes(FormatDate(fromDate)), Resources2.agw())

            count = rows.Length
            ' Resets navigation to the first row; rowCount bounds CanMovePrevious for the new
            ' rows.
            currentRowIndex = 0
            rowCount = count
            processedLogCount = 0
            totalLogCount = count
            For Each logRow In rows
                gridRow = New DataGridViewRow
                taskNameValue = CStr(logRow(Resources2.alm()))
                taskTypeValue = CStr(logRow(Resources2.agt()))
                startedAt = CDate(logRow(Resources2.agx()))
                finishedAt = CDate(logRow(Resources2.agy()))
                elapsed = finishedAt.Subtract(startedAt)
                ' For silent-mode runs the stored task status is shown, and other runs show a
                ' fixed text.
                statusText = CStr(IIf(CBool(logRow("SilentMode")), logRow("Task Status"), Resources2.ahb()))
                ' Elapsed time uses the hours-minutes-seconds format when under a day. For
                ' example, 1 day 2 h 5 min 0 s has Days = 1, so the format with days is used.
                gridRow.CreateCells(LogGrid, taskNameValue, taskTypeValue, startedAt, finishedAt, IIf(elapsed.Days = 0, String.Format(Resources2.ahc(), elapsed.Hours, elapsed.Minutes, elapsed.Seconds), String.Format(Resources2.ahd(), elapsed.Days, elapsed.Hours, elapsed.Minutes, elapsed.Seconds)), statusText, logRow("SilentMode"))
                ' The full log path goes into the Tag, where UpdateRowDetails reads it as
                ' ActivityLogPath.
                gridRow.Tag = System.IO.Path.Combine(AppSession.GetActivityLogFolder(), logRow(Resources2.ags()).ToString)

                processedLogCount += 1
                ' Percent done uses floating division before rounding, so 1 of 3 gives 33; the
                ' loop never runs when the total is 0, so there is no division by zero.
                statusUpdater.OnProcessStatusUpdate(Resources2.agv(), CInt((processedLogCount / totalLogCount) * 100))
                ' The background thread appends through GridUpdateHelper, and a call on the UI
                ' thread adds the row directly.
                If LogGrid.InvokeRequired Then
                    GridUpdateHelper.AppendRow(LogGrid, gridRow)
                Else
                    LogGrid.Rows.Add(gridRow)
                End If
            Next
            ' When nothing matched and the load was not cancelled, one placeholder row is added so
            ' the grid is not left blank.
            If isCancelRequested = False And LogGrid.Rows.Count = 0 Then
                GridUpdateHelper.AppendRow(LogGrid, Resources2.alp())
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.alq(), Resources2.ahf(), ex.Message)
        Finally
            If Not session Is Nothing Then
                session.SessionConnection().Dispose()
                session = Nothing
            End If
            If Not table Is Nothing Then
                table.Dispose()
                table = Nothing
            End If
            ' Selects the first row on the UI thread so a selection exists after reloading.
            If LogGrid.Rows.Count > 0 Then LogGrid.Invoke(New InvokeCallback(Sub() LogGrid.Rows(0).Selected = True))
            GridUpdateHelper.LockWindowPainting(IntPtr.Zero)
            UpdateStatus()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every activity log file in the current day window, removes the history entry of each
    ''' whose file was deleted, then empties the grid and resets navigation.
    ''' </summary>
    Private Sub DeleteAllHistory()

        Dim session As AppSession = Nothing
        Dim table As DataTable = Nothing

        Dim rows As DataRow() = Nothing
        Dim taskNameValue As String = Nothing
        Dim startedAt As Date
        Dim fromDate As Date
        Dim processed As Integer
        Dim total As Integer
        Dim filter As String
        Try
            Dim logRow As DataRow
            statusUpdater.OnProcessStatusUpdate(Resources2.alg())
            fromDate = Date.Today.AddDays(daysToShow * -1)

            session = New AppSession
            table = session.ReadImportHistory()
            filter = Resources2.all() + Pelvera.Windows.Application.Text.StringFormat.Quotes(FormatDate(fromDate))
            rows = table.Select(filter, Resources2.agw())

            processed = 0
            total = rows.Length
            _isDataLoaded = True
            statusUpdater.CanCancel = True
            For Each logRow In rows
                taskNameValue = CStr(logRow(Resources2.alm()))
                startedAt = CDate(logRow(Resources2.agx()))

                ' The history entry is removed only when the file deletion reports success, so an
                ' entry whose file could not be deleted stays in the history.
                If AppSession.DeleteActivityLog(System.IO.Path.Combine(AppSession.GetActivityLogFolder(), CStr(logRow(Resources2.ags()))), False) Then
                    AppSession.RemoveHistoryEntry(taskNameValue, startedAt, table, logRow)
                End If

                processed += 1
                'Report the percentage of processed items.
                statusUpdater.OnProcessStatusUpdate(Resources2.alj(), CInt((processed / total) * 100))
            Next
            rows = Nothing

            ' Resets navigation and clears the grid since the shown entries were deleted; a later
            ' load rebuilds the rows.
            currentRowIndex = 0
            rowCount = 0
            GridUpdateHelper.ClearRows(LogGrid)
            hiddenRowsTable.Clear()

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ActivityLogViewerForm", Resources2.aap(), taskNameValue, ex.Message)
        Finally
            If Not table Is Nothing Then
                table.Dispose()
                table = Nothing
            End If
            If Not session Is Nothing Then
                session.SessionConnection().Dispose()
                session = Nothing
            End If
            ' Set in Finally as well, so IsDataLoaded is True even after a failed delete.
            _isDataLoaded = True
            UpdateStatus()
        End Try
    End Sub

    ''' <summary>
    ''' Central dispatcher for buttons, keys and double-click: each action name maps to a reload, a
    ''' log or history view, or a confirmed delete.
    ''' </summary>
    Private Sub DoAction(ByVal actionName As String)
        Select Case actionName
            Case Resources2.γ()
                If SearchButton.Enabled = True Then
                    If ValidateDays() = True Then
                        statusUpdater.StartProcess(Me, Resources2.ala(), Nothing)
                    End If
                End If

                'F5 Key
            Case Resources2.acw()
                statusUpdater.StartProcess(Me, Resources2.ala(), Nothing)

            Case Resources2.abs()
                ViewSelectedRunLog()

            Case Resources2.acv()
                ViewSelectedRunHistory()

            Case Resources2.aar()
                If DeleteButton.Enabled = True Then
                    Dim confirmed As Boolean = False
                    ' The prompt depends on the selection count: one row, several rows, or none,
                    ' where a notice is shown and nothing is deleted. Button2 as default means
                    ' Enter answers No.
                    If (LogGrid.SelectedRows.Count = 1) Then
                        'Only one item is selected.
                        confirmed = (MessageBox.Show(Resources2.acx(), Resources2.acy(), MessageBoxButtons.YesNo, [MessageBoxIcon].Question, [MessageBoxDefaultButton].Button2) = Windows.Forms.DialogResult.Yes)
                    ElseIf (LogGrid.SelectedRows.Count > 1) Then
                        'Multiple items are selected.
                        confirmed = (MessageBox.Show(Resources2.alb(), Resources2.acy(), MessageBoxButtons.YesNo, [MessageBoxIcon].Question, [MessageBoxDefaultButton].Button2) = Windows.Forms.DialogResult.Yes)
                    Else
                        'No item is selected.
                        MessageBox.Show(Resources2.alc(), Resources2.acy(), MessageBoxButtons.OK, [MessageBoxIcon].Information)
                    End If

                    If (confirmed = True) Then
                        ' Several rows are removed by the background RemoveSelectedRuns process,
                        ' and a single row is removed directly by RemoveCurrentRun.
                        If LogGrid.SelectedRows.Count > 1 Then
                            statusUpdater.StartProcess(Me, Resources2.ald(), Nothing)
                        Else
                            RemoveCurrentRun()
                        End If
                        ' Re-syncs the index with whatever row is current after the removal,
                        ' falling back to 0 when no row is current.
                        If Not LogGrid.CurrentRow Is Nothing Then
                            currentRowIndex = LogGrid.CurrentRow.Index
                            UpdateTaskInfo()
                        Else
                            'After removal there may be no row selected.
                            currentRowIndex = 0
                        End If
                        UpdateStatus()
                    End If
                End If

                'Remove all (current) history log(s).
            Case Resources2.akx()
                ' Clearing asks for confirmation first, then runs DeleteAllHistory through the
                ' background process.
                If ClearAllButton.Enabled = True Then
                    If (MessageBox.Show(Resources2.ale(), Resources2.alf(), MessageBoxButtons.YesNo, [MessageBoxIcon].Question, [MessageBoxDefaultButton].Button2) = Windows.Forms.DialogResult.Yes) Then
                        statusUpdater.StartProcess(Me, Resources2.akx(), Nothing)
                        If Not LogGrid.CurrentRow Is Nothing Then
                            currentRowIndex = LogGrid.CurrentRow.Index
                            UpdateTaskInfo()
                        End If
                        UpdateStatus()
                    End If
                End If
        End Select

    End Sub

    Private Sub ResetColumnSizes()
        'A system exception occurred when the columns used the "Fill" AutoSizeColumnsMode.
        'So, we set it to "Fill" and then "None", which works.
        LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        ' Once automatic sizing is off, the helper sets the column widths itself.
        GridUpdateHelper.FitGridColumns(LogGrid)
    End Sub

    ''' <summary>
    ''' Marshals the button and count refresh onto the UI thread when called from the background
    ''' thread, otherwise runs it directly.
    ''' </summary>
    Private Sub UpdateStatus()
        If (Me.InvokeRequired = True) Then
            Me.Invoke(New InvokeCallback(AddressOf UpdateCommandsAndCount))
            Return
        End If

        UpdateCommandsAndCount()
    End Sub

    ''' <summary>
    ''' Parses the days box into daysToShow. Empty text, or a number too large for Int32 such as
    ''' 99999999999, throws, shows a notice, returns False and keeps the previous value.
    ''' </summary>
    Private Function ValidateDays() As Boolean
        Dim result As Boolean = False
        Try
            daysToShow = System.Convert.ToInt32(DaysTextBox.Text)
            result = True
        Catch ex As Exception
            MessageBox.Show(Resources2.aky(), "Task History", MessageBoxButtons.OK, [MessageBoxIcon].Information)
        Finally
            ' Focus and select-all run in every case so the user can retype the value.
            DaysTextBox.Focus()
            DaysTextBox.SelectAll()
        End Try
        Return result
    End Function

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        DoAction(Resources2.γ())
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        DoAction(Resources2.acw())
    End Sub

    Private Sub ViewLogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewLogButton.Click
        DoAction(Resources2.abs())
    End Sub

    Private Sub ViewHistoryButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewHistoryButton.Click
        DoAction(Resources2.acv())
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        DoAction(Resources2.aar())
    End Sub

    Private Sub ClearAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearAllButton.Click
        DoAction(Resources2.akx())
    End Sub

    ''' <summary>
    ''' The grid starts empty; rows appear when the first activation starts LoadHistory.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Load controls
        Me.InitializeComponent()

        ClearGrid()
    End Sub


    ''' <summary>
    ''' ToShortDateString follows the current culture, so the date string used in the history filter
    ''' depends on the regional settings.
    ''' </summary>
    Public Function FormatDate(ByVal date1 As System.DateTime) As String
        Dim result As String
        result = date1.ToShortDateString
        Return result
    End Function

End Class

End Namespace
