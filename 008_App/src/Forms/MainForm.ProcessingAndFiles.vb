' Drives the main form's activity grid through processing start and end, adds colored category
' rows, scans the startup folder for task settings files, and tracks task processes until they
' exit. TrackProcess and UntrackProcess keep knownRows and processNames in step.
' HandleProcessExited reads a process's task name from processNames, runs OnTaskProcessExited on
' the UI thread, and then disposes the process. The clearingGrid flag is false while grid rows are
' being built and true once they are done. ActiveWatcher is paused for the duration of the
' temp-folder cleanup and resumed afterwards whatever happens.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Threading
Imports System.ServiceModel
Imports Pelvera.Windows.Application.Schedule

Namespace Forms
Partial Public Class MainForm
    Inherits Form
    Implements IFormHost
    Implements IFormState
    Implements IActivityLogController
    Implements ITaskHost
    Implements IWatcherClient

    ''' <summary>
    ''' ActiveWatcher raises WatcherMessage, which HandleWatcherMessage consumes.
    ''' CleanupTempDirectory also pauses and resumes it.
    ''' </summary>
    Private WithEvents ActiveWatcher As New IWatcher(False)
    ''' <summary>
    ''' SecondaryWatcher's WatcherEvent drives HandleWatcherRefresh, which expands category rows.
    ''' </summary>
    Private WithEvents SecondaryWatcher As New IWatcher(True)

    Private Sub HandleKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    End Sub

    Private Sub HandleLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ResetRowsAndWait(ByVal sender As Object, ByVal e As RowsEventArgs)
        ' Or evaluates both operands, so ChildRows is read even when expandingRow is already true.
        ' A row whose only child is the placeholder added by AddColorRow has a count of 1, so that
        ' placeholder is cleared.
        If expandingRow Or e.Parent().ChildRows().Count <= 1 Then
            e.Parent().ChildRows().Clear()
        End If
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub HandleProcessingStarted(ByVal sender As Object, ByVal e As ProcessingStartedEventArgs)
        clearingGrid = False
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub HandleProcessingCompleted(ByVal sender As Object, ByVal e As ProcessingEndedEventArgs)
        ' The clearing steps run in a fixed order: the flag is set, activity rows are cleared, the
        ' grid is refreshed, controls are disabled, and finally the wait cursor set at start is
        ' restored.
        clearingGrid = True
        ClearActivityRows()
        GridHelper.RefreshGrid(gridView)
        DisableAllControls()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a bold header row for one message category, with a color swatch and a placeholder
    ''' child so the row can be expanded later. clearingGrid is false only while the row is being
    ''' built.
    ''' </summary>
    Private Function AddColorRow(ByVal Status As String, ByVal ColorName As String, ByVal MessageCategories As List(Of String)) As ColorRow
        clearingGrid = False
        ' A blank 16x16 bitmap tagged False fills the image cell when the cells are created.
        ' SetImage later supplies the swatch.
        Dim image As Bitmap = New Bitmap(16, 16)
        image.Tag = False
        Dim oldFont As Font = New Font(Me.ActivityGrid.DefaultCellStyle.Font, FontStyle.Bold)
        Dim bandRow As ColorRow = New ColorRow
        bandRow.CreateCells(Me.ActivityGrid, Status, "", "", "", "", "", image)

        ' The swatch bitmap is 20x12. The fill starts at x=3 and is 20 wide, so it is clipped at
        ' the right edge and covers x 3 to 19. The 16x11 border drawn from (3,0) ends at x=19 and
        ' y=11, exactly inside the bitmap.
        Dim image1 As Bitmap = New Bitmap(20, 12)
        Using thumb As Graphics = Graphics.FromImage(image1)
            Dim ObjColor As Color = New Color()
            Dim ClrConverter As ColorConverter = New ColorConverter
            ' ColorConverter accepts names such as "Red" or hex forms such as "#FF0000". An
            ' unrecognized string throws here, and with no handler in this method the exception
            ' reaches the caller.
            ObjColor = CType(ClrConverter.ConvertFromString(ColorName), Color)
            Dim InformationColor As Brush = New SolidBrush(ObjColor)
            thumb.FillRectangle(InformationColor, 3, 0, 20, 12)

            thumb.DrawRectangle(Pens.Black, 3, 0, 16, 11)
            bandRow.SetImage(image1)
            InformationColor.Dispose()
        End Using
        bandRow.DefaultCellStyle.Font = oldFont
        ' The category list is stored in Tag so that later code can read it back from the row.
        bandRow.Tag = MessageCategories
        ActivityGrid.ChildRows().Add(bandRow)
        bandRow.ChildRows().Add(StringTable.PlaceholderRow())
        clearingGrid = True
        Return bandRow
    End Function

    ''' <summary>
    ''' With a list, each given name is checked. Without one, every immediate subfolder of the
    ''' startup path is checked. Each name whose settings file exists is passed to
    ''' AddScheduleTaskSpecificMessage. The first exception is logged and ends the scan, and an
    ''' empty list does nothing.
    ''' </summary>
    Private Sub ProcessDirectoryFiles(Optional ByVal TaskName As List(Of String) = Nothing)
        Try
            Dim SPXScheduleTaskName As String = String.Empty

            If Directory.Exists(AppEnvironment.StartupPath()) = True Then
                If TaskName IsNot Nothing Then
                    For Each TaskNameMatch As String In TaskName
                        If File.Exists(Pelvera.SPListX.TaskBase.BuildSettingsPath(TaskNameMatch)) = True Then
                            SPXScheduleTaskName = StringTable.ScheduleTaskName()
                            AddScheduleTaskSpecificMessage(TaskNameMatch)
                        End If
                    Next
                Else
                    Dim ScheduleTaskListDirInfo As String() = Directory.GetDirectories(AppEnvironment.StartupPath())
                    For Each ScheduleTaskDirInfo As String In ScheduleTaskListDirInfo
                        ' Takes the text after the last separator. For example, "C:\App\Alpha"
                        ' gives "Alpha" when the separator is "\". If the separator is absent,
                        ' LastIndexOf returns -1 and the whole path is kept.
                        Dim ScheduleTaskSubFolder As String = ScheduleTaskDirInfo.Substring(ScheduleTaskDirInfo.LastIndexOf(StringTable.PathSeparator()) + 1)
                        If File.Exists(Pelvera.SPListX.TaskBase.BuildSettingsPath(ScheduleTaskSubFolder)) = True Then
                            SPXScheduleTaskName = StringTable.ScheduleTaskName()
                            AddScheduleTaskSpecificMessage(ScheduleTaskSubFolder)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.ScanDirectoryCaption(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows an unhandled UI-thread exception to the user. Any failure while showing the message
    ''' box is swallowed so that the handler itself never throws.
    ''' </summary>
    Private Sub HandleThreadException(sender As Object, e As ThreadExceptionEventArgs)
        Try
            Dim ex As Exception = e.Exception
            MessageBox.Show(ex.Message, StringTable.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch exc As Exception
        End Try
    End Sub

    Private Sub CleanupTempDirectory()
        Try
            ' The watcher is paused before the recursive delete, and the Finally block resumes it
            ' even when the delete fails.
            ActiveWatcher.SetPaused(True)
            ActiveWatcher.UpdateStatus(StringTable.CleanupMessage())

            If Directory.Exists(AppEnvironment.SettingsDirectoryPath()) = True Then
                Directory.Delete(AppEnvironment.SettingsDirectoryPath(), True)
            End If
        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.CleanupLogSource(), StringTable.ClearErrorMessage(), ex.Message)
        Finally
            ActiveWatcher.SetPaused(False)
        End Try
    End Sub

    'Checks whether the settings file exist in the settings folder or not.
    Private Function FileExistsInDirectory(ByVal FileName As String) As Boolean
        Dim SettingsFileExist As Boolean = False

        Try
            ' When BuildFilePath fails it returns an empty string, and File.Exists returns False
            ' for that, so this method reports False rather than throwing.
            SettingsFileExist = File.Exists(BuildFilePath(FileName))
        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.SettingsFileCaption(), ex.Message)
        End Try
        Return SettingsFileExist
    End Function

    'Returns the path of the settings file
    Private Function BuildFilePath(ByVal FileName As String) As String
        Dim FINAL_SETTINGS_FILE As String = AppEnvironment.StartupPath()
        Try
            ' For example, a startup path of "C:\App" and a FileName of "Alpha" give
            ' "C:\App\Alpha\" followed by the settings file name. If FileName is rooted,
            ' Path.Combine discards the startup path.
            FINAL_SETTINGS_FILE = Path.Combine(FINAL_SETTINGS_FILE, FileName)
            FINAL_SETTINGS_FILE = Path.Combine(FINAL_SETTINGS_FILE, StringTable.SettingsFileName())
        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.SettingsFileCaption(), FINAL_SETTINGS_FILE, ex.Message)
            FINAL_SETTINGS_FILE = String.Empty
        End Try
        Return FINAL_SETTINGS_FILE
    End Function

    Private Sub PingService()

        Try
            ' The endpoint URI comes from the format string filled with the service base name. It
            ' is used over an unsecured named-pipe binding.
            Dim ServiceUri As String = String.Format(StringTable.ServiceUriFormat(), AppEnvironment.ServiceBaseName())
            Using channelFactory As ChannelFactory(Of IPingService) = New ChannelFactory(Of IPingService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(ServiceUri))
                Dim serviceProxy As IPingService = channelFactory.CreateChannel()

                ' Creating and closing the proxy is the whole check. Any exception is logged with
                ' ServiceState.NotInstalled as the reported state.
                serviceProxy.Close()
            End Using
        Catch as_Exp As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.ServiceLogSource(), StringTable.ServiceLogCaption(), ServiceState.NotInstalled, as_Exp.Message)

        End Try
    End Sub

    Private Sub TrackProcess(ByVal TaskName As String, ByVal currentProcess As Process)

        ' A process is mapped only the first time its task name is seen. A second process started
        ' under a name that is already tracked is not added to processNames.
        If knownRows.Contains(TaskName) = False Then
            knownRows.Add(TaskName)
            If processNames.ContainsKey(currentProcess) = False Then
                processNames.Add(currentProcess, TaskName)
            End If
        End If

        knownRows.TrimToSize()
    End Sub

    Private Sub UntrackProcess(ByVal TaskName As String, ByVal currentProcess As Process)
        ' The process mapping is removed only when the name was tracked, which mirrors the rule in
        ' TrackProcess.
        If knownRows.Contains(TaskName) Then
            knownRows.Remove(TaskName)
            If processNames.ContainsKey(currentProcess) = True Then
                processNames.Remove(currentProcess)
            End If
        End If
        knownRows.TrimToSize()
    End Sub

    Private Function IsScheduledTask(ByVal TaskName As String) As Boolean
        ' An empty name always gives False, without querying the scheduler.
        If TaskName <> String.Empty Then

            ' A scheduled task of the product answers from the scheduler's running state.
            ' Otherwise the answer comes from the tracked name list.
            If ScheduleTaskSettings.IsTaskExists(TaskName, True) = True Then

                ' The running state is queried once for the log entry and again for the return
                ' value.
                ErrorLogHost.GetInstance().WriteToLog(StringTable.ScheduleLogSource(), StringTable.IsTaskRunningCaption(), StringTable.TaskStatusPrefix() & CStr(ScheduleTaskSettings.IsTaskRunning(TaskName)))
                Return ScheduleTaskSettings.IsTaskRunning(TaskName)
            End If


            Return knownRows.Contains(TaskName)
        End If

        Return False
    End Function

    Private ReadOnly Property IsAlwaysEnabled() As Object
        Get
            Return True
        End Get
    End Property

    Private ReadOnly Property TrackedProcessNames() As String
        Get
            ' Joins the tracked names in insertion order. For example, {"A","B"} with the
            ' separator ";" gives "A;B". When nothing is tracked, the result is an empty string.
            If knownRows.Count > 0 Then
                Return String.Join(StringTable.ReportSeparator(), knownRows.ToArray())
            End If
            Return String.Empty
        End Get
    End Property


    Private Function IsTargetProcessRunning() As Boolean
        Dim ApplicationIsActivated As Boolean = False

        Dim OtherProcesses As Process() = Nothing
        Try
            ' At least one process with the target name counts as running.
            OtherProcesses = Process.GetProcessesByName(StringTable.TargetProcessName())
            If Not OtherProcesses Is Nothing AndAlso OtherProcesses.Length >= 1 Then
                ApplicationIsActivated = True
            End If
        Catch iOpExp As InvalidOperationException
            ' An InvalidOperationException is treated as running, while any other exception leaves
            ' the result False. Both are logged.
            ApplicationIsActivated = True
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.ProcessCheckCaption(), iOpExp.Message)
        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.ProcessCheckCaption(), ex.Message)
        Finally
            OtherProcesses = Nothing
        End Try

        Return ApplicationIsActivated
    End Function

    Private Sub HandleProcessExited(ByVal sender As Object, ByVal e As EventArgs)
        Dim processCallBack As Process
        Dim TaskExitedName As String = String.Empty
        processCallBack = Nothing

        Try
            ' TaskExitedName stays empty when the sender is not a Process or the process was never
            ' tracked.
            If TypeOf (sender) Is Process Then
                processCallBack = CType(sender, Process)

                If processNames.ContainsKey(processCallBack) Then

                    TaskExitedName = processNames.Item(processCallBack)
                End If

            End If

            ' Exited is normally raised off the UI thread. Invoke is synchronous, so
            ' OnTaskProcessExited finishes before the Finally block disposes the process.
            If Me.InvokeRequired Then
                Dim TA As New ProcessExitedHandler(AddressOf OnTaskProcessExited)
                Me.Invoke(TA, New Object() {TaskExitedName, processCallBack})
            Else
                OnTaskProcessExited(TaskExitedName, processCallBack)
            End If

        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.ProcessExitCaption(), ex.Message)
        Finally
            If processCallBack IsNot Nothing Then
                processCallBack.Dispose()
                processCallBack = Nothing
            End If
        End Try

    End Sub

    Private Sub HandleWatcherRefresh(ByVal sender As Object, ByVal e As WatcherMessageEventArgs) Handles SecondaryWatcher.WatcherEvent
        ' The repaint happens for every watcher event. Only the expand message goes on to expand
        ' the category row carried in the event's item.
        Me.Refresh()
        Dim selectedRow As ColorRow
        Dim messageText As String = e.Message()
        If messageText = StringTable.ExpandMessage() Then
            selectedRow = CType(e.Item(), ColorRow)
            ExpandSelectedCategory(selectedRow)
        End If
    End Sub

    Private Sub HandleWatcherMessage(ByVal sender As Object, ByVal e As WatcherCommandEventArgs) Handles ActiveWatcher.WatcherMessage
        Dim messageText As String = e.Message()
        ' Only the started message sets hasStarted and notifies runnerMonitor. Every message,
        ' including that one, is then marked not handled.
        If messageText = StringTable.StartedMessage() Then
            hasStarted = True
            If runnerMonitor IsNot Nothing Then
                runnerMonitor.SetStarted(True)
            End If
        End If
        e.SetHandled(False)
    End Sub

    Private Sub ShowOptionsDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using frmOptions As New OptionsForm
            frmOptions.ShowDialog()
        End Using
    End Sub

    Private Sub ShowReportDialog(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmLicense As New LicenseForm
        frmLicense.ShowDialog()
    End Sub

    Private Sub HandleFilterChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Changes are ignored unless loadingColors is true. The "all" option turns on multi-select
        ' and reloads the task list, while any single color turns it off and refreshes the items.
        If loadingColors Then
            Dim selectedOption As ColorOption = CType(ColorComboBox.SelectedItem, ColorOption)
            If selectedOption.GetName() = StringTable.AllOption() Then
                ActivityGrid.MultiSelect = True
                LoadTaskList()
            Else
                ActivityGrid.MultiSelect = False
                RefreshItemList()
            End If
        End If
    End Sub

    Private Sub DrawColorItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim textBrush As Brush
        Dim item As ColorOption
        Dim rect As Rectangle
        Try
            ' A negative index, which is raised when there is no item to draw, skips drawing
            ' entirely.
            If e.Index >= 0 Then
                item = CType(ColorComboBox.Items(e.Index), ColorOption)
                e.DrawBackground()
                rect = New Rectangle()
                ' The swatch sits 2 px inside the bounds, is 15 px wide, and is 5 px shorter than
                ' the item. The text starts at X+22 (2+15+5).
                rect.X = e.Bounds.X + 2
                rect.Y = e.Bounds.Y + 2
                rect.Width = 15
                rect.Height = e.Bounds.Height - 5
                Using swatchBrush As New SolidBrush(item.GetColor())
                    e.Graphics.FillRectangle(swatchBrush, rect)
                End Using
                e.Graphics.DrawRectangle(SystemPens.WindowText, rect)
                textBrush = SystemBrushes.WindowText
                ' Centers the text vertically. For example, an item height of 20 and a font height
                ' of 14 give e.Bounds.Y + 3.
                e.Graphics.DrawString(item.GetName(), Me.Font, textBrush, rect.X + rect.Width + 5, e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2)
                ' The focus rectangle is drawn unless the item state includes NoFocusRect.
                If (e.State And DrawItemState.NoFocusRect) = DrawItemState.None Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ErrorLogHost.GetInstance().WriteToLog(StringTable.LogSource(), StringTable.DrawItemCaption(), ex.Message)
        End Try
    End Sub

    Private Sub ShowEditDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewTaskToolStripMenuItem.Click, EditTaskToolStripMenuItem.Click, MainToolStripButton_CopyTask.Click, exportButton.Click, NewToolStripMenuItem1.Click, startButton.Click, scheduleMenuItem.Click, ScheduleTaskToolStripMenuItem.Click
        ' The new-task and copy senders open an empty wizard. All other listed buttons, including
        ' export, start and schedule, first load the selected task and pass its name and type.
        Dim isNew As Boolean = sender Is NewTaskToolStripMenuItem OrElse sender Is MainToolStripButton_CopyTask OrElse sender Is NewToolStripMenuItem1
        If Not isNew Then LoadSelectedTask()
        Dim frmEdit = TaskWizardCommand.Create(If(isNew, String.Empty, TaskName), If(isNew, String.Empty, TaskType))
        ' The task list is reloaded only when the wizard returns OK.
        If frmEdit.ShowWizard() = DialogResult.OK Then
            LoadTaskList()
        End If
    End Sub

    Private Sub HandleFormClosing(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Partial Private Structure NamePair
        ''' <summary>
        ''' Description is always reset to empty, so the constructor fills only Key and Value.
        ''' </summary>
        Public Sub New(ByVal keyText As String, ByVal valueText As String)
            Key = keyText
            Value = valueText
            Description = String.Empty
        End Sub
    End Structure

End Class
End Namespace
