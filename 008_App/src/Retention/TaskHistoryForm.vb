' Shows a grid of recorded tasks from the last N days and lets the user step through them, open
' their activity logs, delete them or rebuild caches from log files. Long operations start through
' processStatusUpdater, whose ProcessStart event dispatches to ResetTaskStatus,
' DeleteSelectedTasks or LoadCachesFromFiles, and those paths end in HandleEndOfProcess to refresh
' the controls. mCurrentIndex is the shared cursor: grid selection, DoNext/DoPrevious and the
' delete commands set it, and ShowCurrentTaskDetails and LoadCurrentTaskDetails copy that row's
' cells into the fields behind the IActionHandler properties. Each row's Tag holds its activity
' log path. The first activation of the form triggers the initial load, and closing it saves the
' startup setting and disposes the history table.
Imports App.TaskTree

Namespace Retention
Partial Public Class TaskHistoryForm
    ''' <summary>
    ''' Set while SelectCurrentRow moves the grid's current cell, so that SelectionChanged skips its
    ''' own reload of the cursor.
    ''' </summary>
    Private mIsSelectingRow As Boolean = False
    Private mHasLoadedTasks As Boolean = False
    ''' <summary>
    ''' Recorded on MouseUp and read on DoubleClick, so only a left-button double-click opens the
    ''' activity log.
    ''' </summary>
    Private isLeftMouseClick As Boolean = False
    Private WithEvents processStatusUpdater As New ProcessStatusReporter(True)
    ''' <summary>
    ''' Cleared when a process starts and set by a cancel request; the loading loops check it before
    ''' each row.
    ''' </summary>
    Private taskPopulationCanceled As Boolean = False
    ''' <summary>
    ''' Look-back window in days; the filters use today's midnight minus this value, so the default
    ''' 7 gives rows from one week before today onward.
    ''' </summary>
    Private NumberOfDaysToRetrieve As Integer = 7
    Private cacheDictionary As Hashtable = New Hashtable()
    ''' <summary>
    ''' Owns the task history tables; replaced on refresh and disposed on close, so code using it
    ''' must tolerate a new instance after each refresh.
    ''' </summary>
    Private mTaskHistoryController As AppPaths = Nothing

    Private mTaskName As String
    Private mTaskType As String
    Private mActivityLogPath As String
    Private mStartTime As String
    Private mEndTime As String
    Private mElapsedTime As String
    Private mRemarks As String
    Private mSourceDomainUserName As String
    Private mUnread As Boolean
    Private mUnlock As Boolean
    ''' <summary>
    ''' Index of the grid row whose details are exposed; 0 is the top row.
    ''' </summary>
    Private mCurrentIndex As Integer
    ''' <summary>
    ''' Number of rows the navigator may move over; ResetTaskStatus sets it to the loaded count and
    ''' LoadCachesFromFiles sets it to 0, which leaves no row to move to.
    ''' </summary>
    Private ItemCount As Integer
    Private CompletedItemCount As Integer
    Private TotalItemCount As Integer

    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent because it clears the grid that the designer code
        ' creates.
        PopulateData()
    End Sub

    Public ReadOnly Property TaskName As String Implements IActionHandler.TaskName
        Get
            Return mTaskName
        End Get
    End Property

    Public ReadOnly Property TaskType As String Implements IActionHandler.TaskType
        Get
            Return mTaskType
        End Get
    End Property

    ''' <summary>
    ''' Name and type are cleared first, so an out-of-range index or an empty grid leaves both empty
    ''' rather than holding the previous row's values.
    ''' </summary>
    Private Sub ShowCurrentTaskDetails()
        mTaskName = String.Empty
        mTaskType = String.Empty
        If TaskHistoryGridView.Rows.Count >= 1 And mCurrentIndex >= 0 And mCurrentIndex < TaskHistoryGridView.Rows.Count Then
            Dim currentRow As DataGridViewRow = TaskHistoryGridView.Rows(mCurrentIndex)
            If currentRow IsNot Nothing Then
                mTaskName = currentRow.Cells("TaskNameColumn").Value.ToString()
                mTaskType = currentRow.Cells("TaskTypeColumn").Value.ToString()
            End If
        End If
    End Sub

    Public ReadOnly Property ActivityLogPath As String Implements IActionHandler.ActivityLogPath
        Get
            Return mActivityLogPath
        End Get
    End Property

    Public ReadOnly Property EndTime As String Implements IActionHandler.EndTime
        Get
            Return mEndTime
        End Get
    End Property

    Public ReadOnly Property ElapsedTime As String Implements IActionHandler.ElapsedTime
        Get
            Return mElapsedTime
        End Get
    End Property

    Public ReadOnly Property Remarks As String Implements IActionHandler.Remarks
        Get
            Return mRemarks
        End Get
    End Property

    Public ReadOnly Property StartTime As String Implements IActionHandler.StartTime
        Get
            Return mStartTime
        End Get
    End Property

    Public ReadOnly Property SourceDomainUserName As String Implements IActionHandler.SourceDomainUserName
        Get
            Return mSourceDomainUserName
        End Get
    End Property

    Public Property Unread As Boolean Implements IActionHandler.Unread
        Get
            Return mUnread
        End Get
        Set(ByVal Value As Boolean)
            mUnread = Value
        End Set
    End Property

    Public Property Unlock As Boolean Implements IActionHandler.Unlock
        Get
            Return mUnlock
        End Get
        Set(ByVal Value As Boolean)
            mUnlock = Value
        End Set
    End Property

    ''' <summary>
    ''' Start, end, elapsed, remarks, source user, log path, unread and unlock are reset to defaults so
    ''' a row without task data yields empty details.
    ''' </summary>
    Private Sub LoadCurrentTaskDetails()
        mStartTime = ""
        mEndTime = ""
        mElapsedTime = ""
        mRemarks = ""
        mSourceDomainUserName = ""
        mActivityLogPath = ""
        mUnread = True
        mUnlock = False
        ' The start-time check distinguishes task rows from the single-value message row that
        ' ResetTaskStatus adds when nothing matched; that row keeps the defaults above, including
        ' Unread True.
        If TaskHistoryGridView.Rows.Count >= 1 And mCurrentIndex >= 0 And mCurrentIndex < TaskHistoryGridView.Rows.Count Then
            Dim currentRow As DataGridViewRow = TaskHistoryGridView.Rows(mCurrentIndex)
            If currentRow.Cells("StartTimeColumn").Value IsNot Nothing Then
                mStartTime = currentRow.Cells("StartTimeColumn").Value.ToString()
                mEndTime = currentRow.Cells("EndTimeColumn").Value.ToString()
                mElapsedTime = currentRow.Cells("ElapsedTimeColumn").Value.ToString()
                mRemarks = currentRow.Cells("RemarksColumn").Value.ToString()
                mSourceDomainUserName = currentRow.Cells("SourceUserColumn").Value.ToString()
                ' The log path comes from the row Tag that ResetTaskStatus fills, not from a
                ' visible cell.
                mActivityLogPath = currentRow.Tag.ToString()
                mUnread = False
                mUnlock = CBool(currentRow.Cells("UnlockColumn").Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Next moves toward the top of the grid, so it is possible whenever the cursor is below row 0.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements IHistoryNavigator.CanMoveNext
        Return mCurrentIndex > 0
    End Function

    Public Function CanMovePrevious() As Boolean Implements IHistoryNavigator.CanMovePrevious
        ' Previous moves down the grid; with ItemCount 5, index 3 can move (4 > 3) but index 4
        ' cannot.
        Return ItemCount - 1 > mCurrentIndex
    End Function

    Public Function DoNext() As Boolean Implements IHistoryNavigator.DoNext
        Dim success As Boolean = False
        If CanMoveNext() Then
            ' The index changes before SelectCurrentRow so the grid highlight and the detail
            ' fields follow the new row.
            mCurrentIndex -= 1
            success = SelectCurrentRow()
            ShowCurrentTaskDetails()
            LoadCurrentTaskDetails()
        Else
            success = False
        End If
        Return success
    End Function

    Public Function DoPrevious() As Boolean Implements IHistoryNavigator.DoPrevious
        Dim success As Boolean = False
        If CanMovePrevious() Then
            mCurrentIndex += 1
            success = SelectCurrentRow()
            ShowCurrentTaskDetails()
            LoadCurrentTaskDetails()
        Else
            success = False
        End If
        Return success
    End Function

    Public Sub SetFlagAsRead() Implements IActionHandler.SetFlagAsRead
    End Sub

    Public ReadOnly Property UnreadItemCount As Integer Implements IActionHandler.UnreadItemCount
        Get
            Return 0
        End Get
    End Property

    Private Function SelectCurrentRow() As Boolean
        Dim success As Boolean = False
        Try
            ' The range check makes an empty grid or a stale index return False without touching
            ' the selection.
            If TaskHistoryGridView.Rows.Count >= 1 And mCurrentIndex >= 0 And mCurrentIndex < TaskHistoryGridView.Rows.Count Then
                LoadCurrentTaskDetails()
                Dim currentRow As DataGridViewRow = TaskHistoryGridView.Rows(mCurrentIndex)
                ' The flag is raised just before CurrentCell changes, since that assignment raises
                ' SelectionChanged synchronously; the Finally drops it even if the assignment
                ' throws.
                IsSelectingRow = True
                TaskHistoryGridView.CurrentCell = currentRow.Cells("TaskNameColumn")
                success = True
            End If
        Finally
            IsSelectingRow = False
        End Try
        Return success
    End Function

    Private Property IsSelectingRow As Boolean
        Get
            Return mIsSelectingRow
        End Get
        Set(ByVal value As Boolean)
            mIsSelectingRow = value
        End Set
    End Property

    Public Sub LoadActivityLogViewerDialog(ByVal controller As IActionHandler, ByVal viewer As IActivityLogViewer) Implements IMainFormActions.LoadActivityLogViewerDialog
        Dim viewerDialog As New ActivityLogViewerForm(controller, viewer)
        ' Modal with this form as owner; the dialog is disposed once it closes.
        viewerDialog.ShowDialog(Me)
        viewerDialog.Dispose()
    End Sub

    Public ReadOnly Property HasLoadedTasks As Boolean
        Get
            Return mHasLoadedTasks
        End Get
    End Property

    Private Sub TaskHistoryGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskHistoryGridView.DoubleClick
        If isLeftMouseClick And ViewActivityLogButton.Enabled Then
            DoCommand(v.kz())
        End If
    End Sub

    Private Sub TaskHistoryGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TaskHistoryGridView.KeyDown
        If e.KeyCode = Keys.Return And Not e.Alt And Not e.Control And Not e.Shift And ViewActivityLogButton.Enabled Then
            DoCommand(v.kz())
            e.Handled = True
        End If
    End Sub

    Private Sub TaskHistoryGridView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TaskHistoryGridView.MouseUp
        isLeftMouseClick = e.Button = MouseButtons.Left
    End Sub

    Private Sub TaskHistoryGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskHistoryGridView.SelectionChanged
        Try
            ' Programmatic selections are ignored here because SelectCurrentRow already loaded the
            ' details for its own index.
            If Not IsSelectingRow And TaskHistoryGridView.Rows.Count >= 1 Then
                Dim currentRow As DataGridViewRow = Nothing
                currentRow = TaskHistoryGridView.CurrentRow
                If currentRow IsNot Nothing Then
                    mCurrentIndex = currentRow.Index
                    LoadCurrentTaskDetails()
                End If
            End If
        Catch ex As Exception
            Logger.Instance.WriteToLog("TaskHistoryGridView", v.la(), ex.Message)
        Finally
            ' Runs even after a logged failure so the controls always reflect the current
            ' selection.
            HandleEndOfProcess()
        End Try
    End Sub

    Private Sub NumberOfDaysTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumberOfDaysTextBox.KeyPress
        ' Only typed digits and control keys such as Backspace reach the box; empty or oversized
        ' text is still rejected later by ValidateAndSetNumberOfDaysToFilterPast.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub NumberOfDaysTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumberOfDaysTextBox.TextChanged
        HandleEndOfProcess()
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Each process starts uncancelled, so a cancel from an earlier run cannot stop a new one.
        taskPopulationCanceled = False
        processStatusUpdater.ShowProgress(False)
        Select Case e.ProcessType
            Case v.rd()
                ResetTaskStatus()
            Case v.rg()
                DeleteSelectedTasks()
            Case v.qz()
                LoadCachesFromFiles()
        End Select
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Only sets the flag; the running loop stops at its next row check, so rows added before
        ' that stay in the grid.
        taskPopulationCanceled = True
        e.SetCancel(False)
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' A VB Static local in an instance method is kept per form instance, so the startup load
        ' runs on the first activation only and not each time the window regains focus.
        Static activated As Boolean = False
        Try
            If Not activated Then
                activated = True
                Me.Refresh()
                MyBase.Select()
                Try
                    ' Evaluation and expired installs cannot change the startup option;
                    ' OnFormClosed then stores True for them.
                    LoadTaskStatusAtStartupCheckbox.Enabled = Not (AppInfo.EvalType = Pelvera.Windows.Application.Usage.EvalTypeEnum.Expired Or AppInfo.EvalType = Pelvera.Windows.Application.Usage.EvalTypeEnum.Evaluation)
                    If LoadTaskStatusAtStartupCheckbox.Enabled Then
                        LoadTaskStatusAtStartupCheckbox.Checked = LicenseChecker.GetShowOnStartup()
                    End If
                Catch ex As Exception
                    Logger.Instance.WriteToLog(v.ї(), v.ns(), ex.Message)
                End Try
                ' Starts the initial grid load through the same process type that Go and Refresh
                ' use.
                processStatusUpdater.StartProcess(Me, v.rd(), Nothing)
            End If
        Catch ex As Exception
            Logger.Instance.WriteToLog(v.rv(), v.ry(), ex.Message)
        Finally
            MyBase.OnActivated(e)
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Only a bare F5 triggers the refresh command; any modifier key leaves the key to the
            ' base handler.
            If Not e.Control And Not e.Shift AndAlso Not e.Alt Then
                Select Case e.KeyCode
                    Case Keys.F5
                        DoCommand(v.le())
                End Select
            End If
        Catch ex As Exception
            Logger.Instance.WriteToLog(v.rw(), v.rx(), ex.Message)
        Finally
            MyBase.OnKeyDown(e)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        Try
            ' A disabled checkbox is not trusted as a setting, so True is written in its place.
            If LoadTaskStatusAtStartupCheckbox.Enabled Then
                LicenseChecker.SetShowOnStartup(LoadTaskStatusAtStartupCheckbox.Checked)
            Else
                LicenseChecker.SetShowOnStartup(True)
            End If
            LicenseChecker.SaveSettings()
        Catch ex As Exception
            Logger.Instance.WriteToLog(v.ї(), v.ns(), ex.Message)
        Finally
            ' Disposal sits in Finally so the history table is released even when saving the
            ' settings throws.
            If mTaskHistoryController IsNot Nothing Then
                mTaskHistoryController.TaskHistoryTable.Dispose()
                mTaskHistoryController = Nothing
            End If
        End Try
    End Sub

    Private Sub PopulateData()
        mTaskHistoryController = New AppPaths()
        ' ClearRows is used when the grid belongs to another thread; otherwise the rows are
        ' cleared directly.
        If TaskHistoryGridView.InvokeRequired Then
            GridHelper.ClearRows(TaskHistoryGridView)
        Else
            TaskHistoryGridView.Rows.Clear()
        End If
    End Sub

    Private Sub ResetTaskStatus()

        Dim exceptionMessageBuilder As New System.Text.StringBuilder
        Try

            ' Grid repainting is held until the Finally call with IntPtr.Zero, so rows appear
            ' together rather than one by one.
            GridHelper.LockWindowUpdate(TaskHistoryGridView.Handle)
            GridHelper.ClearRows(TaskHistoryGridView)
            ' Invoke runs the column sizing on the grid's own thread.
            TaskHistoryGridView.Invoke(New InvokeDelegate(AddressOf AutoSizeGridColumns))
            processStatusUpdater.SetMarqueeStatusText(v.rq())
            Dim taskName As String, taskType As String, remarks As String, sourceUser As String
            Dim currentTime As DateTime = DateTime.Today, startDate As DateTime = currentTime.AddDays(NumberOfDaysToRetrieve * -1)
            ' The row query is late-bound through CallByName on CurrentTaskTable with a date
            ' filter built from startDate; a result that is not a DataRow array makes CType throw,
            ' which the Catch below logs.
            Dim rows() As System.Data.DataRow = CType(CallByName(mTaskHistoryController.CurrentTaskTable, v.px(), CallType.Method, v.rr() & NameFormatter.FormatFilterValue(FormatDate(startDate)), v.pz()), System.Data.DataRow())
            Dim totalTasks As Integer = rows.Length
            ' Resets the cursor and counters before the loop, so navigation covers exactly the
            ' rows returned here.
            mCurrentIndex = 0
            ItemCount = totalTasks
            CompletedItemCount = 0
            TotalItemCount = totalTasks
            ' The log folder button is enabled only when at least one task matched.
            Me.Invoke(New MethodInvoker(Sub() OpenLogFolderButton.Enabled = totalTasks > 0))
            For Each row In rows
                If taskPopulationCanceled Then Exit For
                Dim gridDataRow As New DataGridViewRow
                taskName = CType(row(v.rp()), String)
                taskType = CType(row(v.rs()), String)
                startDate = CType(row(v.qa()), DateTime)

                currentTime = CType(row(v.qb()), DateTime)
                ' Whole days are folded into the hours, so a 26-hour span shows 26 hours.
                Dim elapsedTime As TimeSpan = currentTime.Subtract(startDate)
                ' Remarks are shown only for rows whose Unlock flag is True; other rows get a
                ' fixed text in their place. IIf evaluates both branches, so the Remarks column is
                ' read in either case.
                remarks = CType(IIf(CType(row("Unlock"), Boolean), row("Remarks"), v.qc()), String)
                ' A DBNull source user becomes an empty string so the cast to String cannot fail.
                sourceUser = CType(IIf(Not row(v.qd()) Is DBNull.Value, row(v.qd()), ""), String)
                ' The cell values must follow the grid's column order: name, type, start, end,
                ' elapsed, remarks, unlock and source user, which the detail loaders read back by
                ' column name.
                gridDataRow.CreateCells(TaskHistoryGridView, taskName, taskType, startDate, currentTime,
                                                                        String.Format(v.rt(),
                                                                                      elapsedTime.Days * 24 + elapsedTime.Hours,
                                                                                      elapsedTime.Minutes,
                                                                                      elapsedTime.Seconds),
                                                                        remarks,
                                                                                      row("Unlock"),
                                                                                      sourceUser)
                ' The Tag stores the full log path, the activity log folder joined with a value
                ' from the row, for LoadCurrentTaskDetails to expose.
                gridDataRow.Tag = IO.Path.Combine(AppPaths.ActivityLogFolderPathWithoutAppendedDomainUser(), row(v.qe()).ToString())
                CompletedItemCount += 1
                ' Progress is a rounded percentage: 3 of 8 rows gives 37.5, which CInt rounds to
                ' the even 38.
                processStatusUpdater.SetMarqueeStatusText(v.pw(), CInt(CompletedItemCount / TotalItemCount * 100))
                If (TaskHistoryGridView.InvokeRequired) Then
                    GridHelper.AddRow(TaskHistoryGridView, gridDataRow)
                Else
                    TaskHistoryGridView.Rows.Add(gridDataRow)
                End If
            Next
            ' Cancellation stops the loop early and suppresses this message row; its single value
            ' fills the first column.
            If (Not taskPopulationCanceled) And (TaskHistoryGridView.Rows.Count = 0) Then 'If no entry was added, add a message row to the list
                GridHelper.AddRow(TaskHistoryGridView, New Object() {v.ru()})
            End If
        Catch ex As Exception
            Logger.Instance.WriteToLog(v.rv(), v.qf(), ex.Message)
        Finally
            If TaskHistoryGridView.Rows.Count > 0 Then
                ' Selecting row 0 here raises SelectionChanged, which loads that row's details
                ' into the fields.
                Me.Invoke(New MethodInvoker(Sub() TaskHistoryGridView.Rows(0).Selected = True))
            End If
            GridHelper.LockWindowUpdate(IntPtr.Zero)
            HandleEndOfProcess()
        End Try
    End Sub

    Private Sub LoadCachesFromFiles()
        Dim startDate As DateTime, taskFoundDateTime As DateTime
        Dim taskName As String
        Try

            processStatusUpdater.SetMarqueeStatusText(v.rj())
            Dim filter As String
            Dim totalTasks As Integer, completedTasks As Integer
            Dim rows() As System.Data.DataRow, taskHistoryTable As Object
            Dim currentTime As DateTime = DateTime.Today
            startDate = currentTime.AddDays(NumberOfDaysToRetrieve * -1)
            taskHistoryTable = mTaskHistoryController.CurrentTaskTable
            filter = v.ro() & NameFormatter.FormatFilterValue(FormatDate(startDate))
            rows = CType(CallByName(taskHistoryTable, v.px(), CallType.Method, filter, v.pz()), System.Data.DataRow())
            completedTasks = 0 : totalTasks = rows.Length
            ' Set before the loop and again in Finally, so HasLoadedTasks is True even when the
            ' load fails partway.
            mHasLoadedTasks = True

            processStatusUpdater.ShowProgress(True)
            For Each row In rows
                If taskPopulationCanceled Then Exit For
                taskName = CType(row(v.rp()), String)
                taskFoundDateTime = CType(row(v.qa()), DateTime)
                ' Writes the shared field behind ActivityLogPath, so after this loop that property
                ' holds the last processed path until a row is loaded again.
                mActivityLogPath = IO.Path.Combine(AppPaths.ActivityLogFolderPathWithoutAppendedDomainUser(), row(v.qe()).ToString())
                ' Only rows whose log file reads successfully are added to the history table; the
                ' others still count toward progress.
                If AppPaths.ReadActivityLogFile(mActivityLogPath, False) Then
                    AppPaths.AddActivityLog(taskName, taskFoundDateTime, CType(taskHistoryTable, System.Data.DataTable), row)
                End If
                completedTasks += 1
                processStatusUpdater.SetMarqueeStatusText(v.rm(), CInt(completedTasks / totalTasks * 100))
            Next
            ' The grid is emptied and ItemCount set to 0, so navigation reports no moves until the
            ' grid is loaded again.
            mCurrentIndex = 0 : ItemCount = 0
            GridHelper.ClearRows(TaskHistoryGridView)
            cacheDictionary.Clear()
        Catch ex As Exception
            ' taskName is the last row reached and is still Nothing if the failure came before the
            ' loop.
            Logger.Instance.WriteToLog("TaskActivityStatusForm", v.kq(), taskName, ex.Message)
        Finally
            mHasLoadedTasks = True
            HandleEndOfProcess()
        End Try
    End Sub

    Private Sub DoCommand(ByVal command As String)
        Select Case command
            Case v.ra()
                If GoButton.Enabled Then
                    ' The load starts only after the day count parses; otherwise the previous
                    ' window stays in effect.
                    If ValidateAndSetNumberOfDaysToFilterPast() Then
                        processStatusUpdater.StartProcess(Me, v.rd(), Nothing)
                    End If
                End If
            Case v.le()
                ' Refresh discards the current controller and its table and builds a fresh one
                ' before reloading, so data changed on disk is read again.
                If mTaskHistoryController IsNot Nothing Then
                    mTaskHistoryController.TaskHistoryTable.Dispose()
                    mTaskHistoryController = Nothing
                End If
                mTaskHistoryController = New AppPaths()
                processStatusUpdater.StartProcess(Me, v.rd(), Nothing)
            Case v.kz()
                ShowTaskActivityLog()
            Case v.ld()
                OpenLogFolder()
            Case v.ks()
                If RemoveButton.Enabled Then
                    Dim DeleteAllTasks As Boolean = False
                    ' The prompt text depends on how many rows are selected; with no selection
                    ' only an information box is shown and nothing is deleted.
                    If TaskHistoryGridView.SelectedRows.Count = 1 Then
                        ' Button2 makes No the default answer, so pressing Enter does not delete.
                        DeleteAllTasks = (MessageBox.Show(v.lf(), v.lg(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                    ElseIf TaskHistoryGridView.SelectedRows.Count > 1 Then
                        DeleteAllTasks = (MessageBox.Show(v.re(), v.lg(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)
                    Else
                        MessageBox.Show(v.rf(), v.lg(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    If DeleteAllTasks Then
                        ' Several rows are deleted through the background process, a single row
                        ' directly by HandleDeleteRequest.
                        If TaskHistoryGridView.SelectedRows.Count > 1 Then
                            processStatusUpdater.StartProcess(Me, v.rg(), Nothing)
                        Else
                            HandleDeleteRequest()
                        End If
                        ' After deleting, the cursor is re-synced from the grid's current row, or
                        ' reset to 0 when none remains.
                        If TaskHistoryGridView.CurrentRow IsNot Nothing Then
                            mCurrentIndex = TaskHistoryGridView.CurrentRow.Index
                            ShowCurrentTaskDetails()
                        Else
                            mCurrentIndex = 0
                        End If
                        HandleEndOfProcess()
                    End If
                End If
            Case v.qz()
                If RemoveAllButton.Enabled Then
                    If MessageBox.Show(v.rh(), v.ri(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                        ' StartProcess is followed at once by the cursor sync below; that sync
                        ' reads whatever current row the grid holds when StartProcess returns.
                        processStatusUpdater.StartProcess(Me, v.qz(), Nothing)
                        If TaskHistoryGridView.CurrentRow IsNot Nothing Then
                            mCurrentIndex = TaskHistoryGridView.CurrentRow.Index
                            ShowCurrentTaskDetails()
                        End If
                        HandleEndOfProcess()
                    End If
                End If
        End Select
    End Sub

    Private Sub AutoSizeGridColumns()
        ' Switching to Fill and straight back to None sizes the columns to the grid width once,
        ' then keeps those widths fixed.
        TaskHistoryGridView.AutoSizeColumnsMode = Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        TaskHistoryGridView.AutoSizeColumnsMode = Windows.Forms.DataGridViewAutoSizeColumnsMode.None
        GridHelper.ScrollToTop(TaskHistoryGridView)
    End Sub

    Private Sub HandleEndOfProcess()
        ' UpdateControls is marshalled to the form's thread when the caller runs elsewhere, so
        ' every process path can finish by calling this.
        If Me.InvokeRequired Then
            Me.Invoke(New InvokeDelegate(AddressOf UpdateControls))
        Else
            UpdateControls()
        End If
    End Sub

    Private Function ValidateAndSetNumberOfDaysToFilterPast() As Boolean
        Dim success As Boolean = False
        Try
            ' Convert.ToInt32 throws on empty text or a value beyond Int32, such as eleven digits;
            ' the field then keeps its earlier value and False is returned.
            NumberOfDaysToRetrieve = Convert.ToInt32(NumberOfDaysTextBox.Text)
            success = True
        Catch ex As Exception
            MessageBox.Show(v.rb(), "Taskbar Activity Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' The text is focused and selected whether or not parsing succeeded, ready for the
            ' user to retype.
            NumberOfDaysTextBox.Focus() : NumberOfDaysTextBox.SelectAll()
        End Try
        Return success
    End Function

#Region "Button Click Handlers"
    Private Sub GoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GoButton.Click
        DoCommand(v.ra())
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        DoCommand(v.le())
    End Sub

    Private Sub ViewActivityLogButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewActivityLogButton.Click
        DoCommand(v.kz())
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        ' After the delete command, a refresh reloads the grid so the remaining rows match the
        ' stored history.
        DoCommand(v.ks())
        DoCommand(v.le())
    End Sub

    Private Sub RemoveAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        DoCommand(v.qz())
    End Sub

    Private Sub OpenLogFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click
        DoCommand(v.ld())
    End Sub
#End Region

    Public Function FormatDate(ByVal value As DateTime) As String
        ' Uses the current culture's short date pattern; the result is passed through
        ' NameFormatter.FormatFilterValue before it goes into a row filter.
        Return value.ToShortDateString()
    End Function

End Class
End Namespace
