' Lets the user keep task report folders either by a count of recent runs, by age in days, or
' both, and deletes the rest on a background thread. The Cleanup button validates the inputs,
' disables the controls and starts CleanupTaskrunLog. That method walks each subdirectory of the
' task reports folder, builds a row filter for each run name, and hands the matching rows to
' PerformCleanup. Progress goes out through OnProcessStatusUpdate as the ProcessStatusUpdate
' event, which the form handles itself and marshals to the UI thread. When the worker finishes,
' StatusEnable is invoked to restore the controls, and the form cannot be closed until then.
Imports System.IO
Imports Pelvera.Common.Constants.JobManagement

Namespace Retention
Public Class RetentionCleanupForm
    Implements IUpdatableObject

#Region " Private Members "
    Dim retainFromDate As Date
    Dim lRetainRuns As Int32

#End Region

    Public Sub New()
        ' Set before InitializeComponent so that the form's own ProcessStatusUpdate events reach
        ' OnProcessStatusUpdate_HACK through the WithEvents field.
        updatableObject = Me
        InitializeComponent()
        ' Kept so that the worker thread can Invoke StatusEnable(True) on the UI thread when it
        ' finishes.
        objEnabled = New UpdateControlsDelegate(AddressOf StatusEnable)
    End Sub

    Private Sub Cleanup_Closing(ByVal sender As Object, ByVal e As _
        System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' StatusEnable(False) disables cmdClose while cleanup runs, so closing is refused until
        ' the worker re-enables the controls.
        e.Cancel = Not cmdClose.Enabled
    End Sub

    Private Sub chkRetainByRuns_CheckedChanged(ByVal sender As Object, ByVal e As _
        System.EventArgs) Handles chkRetainByRuns.CheckedChanged, chkRetainByDays.CheckedChanged
        StatusEnable()
    End Sub

    Private Sub cmdCleanup_Click(ByVal sender As Object, ByVal e As _
        System.EventArgs) Handles cmdCleanup.Click

        Dim taskErrorHandling As System.Threading.Thread

        Try
            If RetrieveUserInputs() Then
                ' IsCleanupRunning reports this flag.
                userInputOK = True
                StatusEnable(False)

                taskErrorHandling = New System.Threading.Thread(AddressOf CleanupTaskrunLog)
                taskErrorHandling.Start()

            End If
        Catch ex As Exception
            Logger.GetInstance().WriteToLog(TRACING_TRACING_LIBRARY, ERROR_IN_STARTING_LOG_CLEANUP, ex.Message)
        End Try
    End Sub

    Private Sub txtRetainBy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRetainByDays.KeyPress, txtRetainByRuns.KeyPress

        ' Only digits and control keys such as Backspace get through. Pasted text can still hold
        ' other characters, and Convert.ToInt32 in RetrieveUserInputs rejects those.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If

    End Sub

    Private Sub txtRetainBy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRetainByDays.TextChanged, txtRetainByRuns.TextChanged
        StatusEnable()
    End Sub

#Region " Public Properties "

    Public ReadOnly Property IsCleanupRunning() As Boolean
        Get
            Return userInputOK
        End Get
    End Property


#End Region

#Region " Private Functions "

    Private Sub StatusEnable(Optional ByVal state As Boolean = True)
        chkRetainByRuns.Enabled = state
        chkRetainByDays.Enabled = state
        txtRetainByRuns.Enabled = chkRetainByRuns.Checked And state
        txtRetainByDays.Enabled = chkRetainByDays.Checked And state
        lblRetainByRuns.Enabled = state
        lblRetainByDays.Enabled = state

        ' For example, with runs checked and "5" typed and days unchecked: the runs term is True,
        ' the disabled days term defaults to True, one box is checked, so Cleanup is enabled. With
        ' both boxes unchecked, or with state False, it stays disabled.
        Dim enableCleanup As Boolean = (IIf(txtRetainByRuns.Enabled, txtRetainByRuns.Text.Trim().Length > 0, True) And _
                IIf(txtRetainByDays.Enabled, txtRetainByDays.Text.Trim().Length > 0, True)) And _
                (chkRetainByRuns.Checked Or chkRetainByDays.Checked) And _
                state
        cmdCleanup.Enabled = enableCleanup

        cmdClose.Enabled = state
        ' The progress bar is shown exactly while the inputs are disabled.
        CleanupProgress.Visible = Not state
    End Sub

    Private Function RetrieveUserInputs() As Boolean

        Dim success As Boolean = True

        If chkRetainByRuns.Checked Then
            Try
                ' Convert.ToInt32 throws on empty or overflowing text such as "99999999999". The
                ' Finally block focuses the box even when parsing succeeds.
                lRetainRuns = Convert.ToInt32(txtRetainByRuns.Text)
            Catch ex As Exception
                MessageBox.Show(RUNS_TO_RETAIN_EROR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                success = False
            Finally
                txtRetainByRuns.Focus()
                txtRetainByRuns.SelectAll()
            End Try
        End If

        ' The days box is skipped once the runs box has failed, so at most one error message
        ' appears.
        If success And chkRetainByDays.Checked Then
            Try
                Dim days As Int32 = Convert.ToInt32(txtRetainByDays.Text)
                ' A value of 7 gives the date seven days before today at midnight.
                retainFromDate = Date.Today.AddDays(days * -1)
            Catch ex As Exception
                MessageBox.Show(DAYS_TO_RETAIN_EROR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                success = False
            Finally
                txtRetainByDays.Focus()
                txtRetainByDays.SelectAll()
            End Try
        End If

        Return success

    End Function

    Private Sub CleanupTaskrunLog()

        Dim objTasks As AppPaths = Nothing
        Dim dtTasks As DataTable = Nothing
        Dim cleanupByRuns As Boolean
        Dim cleanupByDays As Boolean

        Try

            Dim query As String
            ' The checkbox states are read once on the worker thread; the controls are disabled,
            ' so they cannot change during the run.
            cleanupByRuns = chkRetainByRuns.Checked
            cleanupByDays = chkRetainByDays.Checked
            ' This runs on the worker thread, so the cursor change must be marshalled to the UI
            ' thread through Invoke.
            Me.Invoke(New UpdateControlsDelegate(AddressOf SetWaitCursor), New Object() {True})

            OnProcessStatusUpdate(CLEANUP_LOG_MESSAGE, 0)
            ' This changes the process-wide current directory, not just this form's.
            Environment.CurrentDirectory = AppPaths.GetReportsPath()
            objTasks = New AppPaths
            dtTasks = objTasks.GetAllTasksForReports()

            If Directory.Exists(AppPaths.SpxTaskReports()) Then
                For Each direc As String In Directory.GetDirectories(AppPaths.SpxTaskReports())
                    Try
                        ' The run name is the last path segment after the BACKWARDSLASH constant.
                        Dim runName As String = direc.Substring(direc.LastIndexOf(BACKWARDSLASH) + 1)
                        OnProcessStatusUpdate(PROCESSING_TASK_LOG & runName & "...", 0)
                        If cleanupByRuns Then
                            query = (RUN_NAME_EQUALS_SIGN_SINGLE_QUOTE & NameFormatter.FormatName(runName) & SINGLE_QUOTE)
                            ' Passing lRetainRuns makes PerformCleanup skip that many leading rows
                            ' of the sorted result.
                            PerformCleanup(runName, query, lRetainRuns, dtTasks)
                        End If
                        If cleanupByDays Then
                            query = (RUN_NAME_EQUALS_SIGN_SINGLE_QUOTE & NameFormatter.FormatName(runName) & SINGLE_QUOTE & SPACE_AND_SPACE & TASK_COMPLETED & NameFormatter.FormatName(FormatDate(retainFromDate)) & SINGLE_QUOTE)
                            ' Retain is 0 here, so every row matching the run-name and date filter
                            ' is processed.
                            PerformCleanup(runName, query, 0, dtTasks)
                        End If
                    Catch objException As Exception
                        ' A failure on one directory is logged, and the loop moves on to the next
                        ' directory.
                        Logger.GetInstance().WriteToLog(TRACING_TRACING_LIBRARY, ERROR_IN_CLEANINGUP_LOG_ENVIRONMENT, CLEANUP_LOG_MESSAGE_ALT, objException.Message)
                    End Try
                Next
            End If
        Catch objException As Exception
            Logger.GetInstance().WriteToLog(TRACING_TRACING_LIBRARY, ERROR_IN_CLEANINGUP_LOG_ENVIRONMENT, objException.Message)
        Finally
            ' The Finally block runs on success or failure, so the controls are always re-enabled
            ' and the cursor always reset.
            If Not dtTasks Is Nothing Then
                dtTasks.Dispose()
                dtTasks = Nothing
            End If

            If Not objTasks Is Nothing Then
                objTasks.Result().Dispose()
                objTasks = Nothing
            End If

            OnProcessStatusUpdate(TASK_LOG_CLEANUP_COMPLETE, 0)
            Me.Invoke(objEnabled, New Object() {True})
            Me.Invoke(New UpdateControlsDelegate(AddressOf SetWaitCursor), New Object() {False})
        End Try

    End Sub

    Private Sub PerformCleanup(ByVal runName As String, ByVal dataViewQuery As String, ByVal retain As Int32, ByVal dv As DataTable)

        Dim RowResult() As DataRow = Nothing
        Dim iCount As Int32

        Try
            ' Rows come back in TIMEINITIATED_DESC order; the loop below leaves the first retain
            ' rows of that order untouched.
            RowResult = dv.Select(dataViewQuery, TIMEINITIATED_DESC)

            If Not RowResult Is Nothing Then
                Dim dtStartTime As Date
                Dim rowCount As Int32
                Dim crowCount As Int32

                rowCount = 0

                ' This is the number of rows to process. For example, 10 rows with retain 7 gives
                ' 3, and progress reports CInt(1/3*100)=33, then 67, then 100. If retain is at
                ' least the row count, the loop never runs, so a zero divisor is never used.
                crowCount = RowResult.Length - retain

                For iCount = retain To RowResult.Length - 1
                    Dim row As DataRow = RowResult(iCount)
                    dtStartTime = CDate(row(TIME_INITIATED))

                    ' A row's folder is deleted only when a folder named by its RUNNAME exists
                    ' under the task reports folder.
                    If AppPaths.FolderExists(Path.Combine(AppPaths.GetTaskReportsFolder(), row(RUNNAME).ToString()), False) = True Then
                        AppPaths.DeleteDirectory(runName, dtStartTime, dv, row)
                    End If

                    rowCount = rowCount + 1
                    OnProcessStatusUpdate(PROCESSING_TASK_LOG & runName & "...", CInt(rowCount / crowCount * 100))
                Next
            End If

        Catch ex As Exception
            ' Any exception ends processing of this run's remaining rows; it is shown and logged,
            ' and the caller continues with the next directory.
            MessageBox.Show(ex.Source & DOUBLE_TAB & ex.Message & DOUBLE_TAB & ex.StackTrace)
            Logger.GetInstance().WriteToLog("cleanup", ERROR_IN_PERFORMING_LOG_CLEANUP, runName, ex.Message)
        Finally
            RowResult = Nothing
        End Try

    End Sub

    Public Function FormatDate(ByVal value As DateTime) As String
        ' ToShortDateString uses the current culture, so the date inside the row filter follows
        ' that culture's format.
        Return value.ToShortDateString()
    End Function

    ''' <summary>
    ''' This has the same signature as UpdateControlsDelegate, so the worker can Invoke it with a
    ''' Boolean argument.
    ''' </summary>
    Private Sub SetWaitCursor(ByVal state As Boolean)
        If state Then
            Me.Cursor = Cursors.WaitCursor
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub

#End Region

#Region " Asychronous Process and Status Updates "

    '''regarding asynchronous process 
    Private WithEvents updatableObject As IUpdatableObject

    'notification for status change event
    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs) Implements IUpdatableObject.ProcessStatusUpdate

    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IUpdatableObject.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New StatusUpdateEventArgs(statusText))
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IUpdatableObject.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New StatusUpdateEventArgs(statusText, percentageCompleted))
    End Sub

    ''' <summary>
    ''' When raised from another thread, this is passed to the form's thread.
    ''' </summary>
    Private Sub OnProcessStatusUpdate_HACK(ByVal sender As Object, ByVal e As StatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        ' When the event is raised on the worker thread, it is re-dispatched to the UI thread.
        ' Invoke blocks the worker until the label and progress bar are updated.
        If Me.InvokeRequired Then
            Me.Invoke(New StatusUpdateDelegate(AddressOf OnProcessStatusUpdate_HACK), New Object() {sender, e})
            Return
        End If
        lblTaskName.Text = e.GetStatusText()
        lblTaskName.Refresh()
        ' PerformCleanup only passes percentages from 0 to 100, and the other callers pass 0.
        CleanupProgress.Value = e.GetPercentageCompleted()
    End Sub

#End Region

#Region " Delegates "
    Private userInputOK As Boolean = False
    Private objEnabled As UpdateControlsDelegate

    Private defaultRetainRuns As Int32 = 7
    Private defaultRetainDays As Int32 = 7
    ''' <summary>
    ''' Shared by StatusEnable and SetWaitCursor for the Invoke calls in CleanupTaskrunLog.
    ''' </summary>
    Friend Delegate Sub UpdateControlsDelegate(ByVal state As Boolean)
    Private Delegate Sub StatusUpdateDelegate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)

#End Region

End Class
End Namespace
