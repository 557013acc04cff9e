' Builds the top-level rows of the task tree grid, loads task settings from the task folder, and
' tracks the task processes the form starts. It also handles the form's events for the category
' filter combo box, in-place cell editing, arrow-key expand and collapse, and the two status
' reporters. TrackProcessStart and TrackProcessStop keep activeProcessNames and processNameMap in
' step. OnProcessExited reads the map to find the task name, and IsTaskRunning reads the list. The
' Tag of each row's image-cell Bitmap is a flag that AddTaskRow sets to False and OnGridKeyDown
' reads to choose between expanding a row and collapsing its root.
Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports Pelvera.SPListX
Imports Pelvera.Windows.Application.Schedule

Namespace TaskTree
    Partial Public Class MainForm
        Inherits Form
        Implements IComponentHost, IMainFormActions, IActionHandler, IHistoryNavigator, ISelfBrandable

        Private Function AddTaskRow(ByVal taskName As String, ByVal colorcode As String, ByVal CategoryTaskList As List(Of String)) As TaskTreeRow

            ' isBuilding is held False while the row is built and added, then set True before
            ' returning, whatever it was on entry; if anything throws in between, it stays False.
            isBuilding = False
            Dim imgDummy As New Bitmap(16, 16)
            ' A False Tag on this image makes OnGridKeyDown's Right key expand the row, and its
            ' Left key collapse this row itself rather than its root.
            imgDummy.Tag = False

            'Create and add bold font for parent node
            Dim subTaskFont As Font
            ' A new bold font is made on every call and assigned to this row's default style.
            subTaskFont = New Font(TaskTreeGridView.DefaultCellStyle.Font, FontStyle.Bold)

            'Create and add root node
            Dim row As TaskTreeRow = New TaskTreeRow()
            ' The cell values are the task name, five empty cells, and the flagged image in the
            ' last position.
            row.CreateCells(TaskTreeGridView, New Object() {taskName, "", "", "", "", "", imgDummy})
            Dim bm = New Bitmap(20, 12)
            Using g As Graphics = Graphics.FromImage(bm)
                Dim Col As Color
                ' colorcode must be a string that ColorConverter accepts, such as a known colour
                ' name or a #RRGGBB value; otherwise the conversion throws and the row is never
                ' added.
                Col = CType(New ColorConverter().ConvertFromString(colorcode), Color)
                Dim MySolidBrush As New SolidBrush(Col)
                ' The bitmap is 20 wide, so the fill starting at x=3 covers columns 3–19, and the
                ' 16×11 outline spans columns 3–19 and rows 0–11, framing the swatch at the
                ' bitmap's right edge.
                g.FillRectangle(MySolidBrush, 3, 0, 20, 12)
                g.DrawRectangle(Pens.Black, 3, 0, 16, 11)
                row.SetDelimiterImage(bm)
                MySolidBrush.Dispose()
            End Using
            row.DefaultCellStyle.Font = subTaskFont

            ' The category's task names ride on the row's Tag so later code can reach them from
            ' the row alone.
            row.Tag = CategoryTaskList
            TaskTreeGridView.Nodes.Add(row)

            ' The comparison ignores case, so any casing of the root list name takes this branch,
            ' which adds no placeholder child.
            If String.Equals(taskName, ResourceStrings.RootTaskListName(), StringComparison.InvariantCultureIgnoreCase) Then

                ' Expanding and then collapsing at once leaves the root list row collapsed.
                row.Expand()
                row.Collapse()
            Else
                If CategoryTaskList IsNot Nothing AndAlso CategoryTaskList.Count > 0 Then

                    ' A single placeholder child with the loading text gives the row an expander;
                    ' lists that are Nothing or empty get none and cannot be expanded.
                    row.Nodes.Add(ResourceStrings.LoadingTaskText())
                End If
            End If
            isBuilding = True
            Return row
        End Function

        ''' <summary>
        ''' With a list, only the named tasks are tried; with Nothing, every subfolder of the task
        ''' folder is treated as a task name. A task loads only if its settings file exists, and the
        ''' first exception stops the whole loop, leaving the remaining tasks unloaded.
        ''' </summary>
        Private Sub LoadProcessFiles(Optional ByVal categoryTaskLists As List(Of String) = Nothing)
            Dim taskListName As String = String.Empty
            Try
                If Directory.Exists(AppPaths.GetTaskFolderPath()) Then
                    If categoryTaskLists IsNot Nothing Then
                        For Each taskName As String In categoryTaskLists
                            If File.Exists(TaskBase.BuildSettingsPath(taskName)) Then
                                LoadTaskBase(taskName)
                            End If
                        Next
                    Else
                        Dim tasksFolders As String() = Directory.GetDirectories(AppPaths.GetTaskFolderPath())
                        For Each taskFolder As String In tasksFolders
                            ' The name is the text after the last separator; with a backslash
                            ' separator, "...\Tasks\Backup" gives "Backup", and with no separator
                            ' LastIndexOf returns -1, so the whole path is kept.
                            taskListName = taskFolder.Substring(taskFolder.LastIndexOf(ResourceStrings.PathSeparator()) + 1)
                            If File.Exists(TaskBase.BuildSettingsPath(taskListName)) Then
                                LoadTaskBase(taskListName)
                            End If
                        Next
                    End If
                End If
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.LoadTasksLogName(), exp.Message)
            End Try
        End Sub

        Private Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)

            ' Any failure while showing the message box is swallowed, so the handler itself never
            ' throws.
            Try
                MessageBox.Show(e.Exception.Message, ResourceStrings.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Catch ex As Exception
            End Try

        End Sub

        Private Sub ClearTempFolder()
            Try
                ' The status display is shown before the recursive delete and hidden in Finally,
                ' so it goes away even when the delete fails partway.
                processStatusUpdater.ShowProcessStatus(True)
                processStatusUpdater.SetNoteText(ResourceStrings.ClearingSettingsText())
                If Directory.Exists(AppPaths.GetAllUsersApplicationDataFolderPath()) Then
                    Directory.Delete(AppPaths.GetAllUsersApplicationDataFolderPath(), True)
                End If
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.ClearFolderLogSource(), ResourceStrings.ClearFolderLogName(), exp.Message)
            Finally
                processStatusUpdater.ShowProcessStatus(False)
            End Try
        End Sub

        ''' <summary>
        ''' Returns False when the file is missing or the path check throws; the exception is
        ''' logged, not rethrown.
        ''' </summary>
        Private Function TaskFileExists(ByVal taskName As String) As Boolean
            Dim taskAvailable As Boolean = False
            Try
                taskAvailable = File.Exists(GetTaskFilePath(taskName))
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.TaskFileLogName(), exp.Message)
            End Try
            Return taskAvailable
        End Function

        ''' <summary>
        ''' Gives &lt;task folder&gt;\&lt;taskName&gt;\&lt;settings file name&gt;. If Path.Combine
        ''' throws, for example on a Nothing name, it returns an empty string, which makes
        ''' TaskFileExists return False.
        ''' </summary>
        Private Function GetTaskFilePath(ByVal taskName As String) As String
            Dim taskSettingsFilePath As String = AppPaths.GetTaskFolderPath()
            Try
                taskSettingsFilePath = Path.Combine(taskSettingsFilePath, taskName)
                taskSettingsFilePath = Path.Combine(taskSettingsFilePath, ResourceStrings.TaskSettingsFileName())
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.TaskFileLogName(), New Object() {taskSettingsFilePath, exp.Message})
                taskSettingsFilePath = String.Empty
            End Try
            Return taskSettingsFilePath
        End Function

        ''' <summary>
        ''' Builds a named-pipe address from the endpoint format, then creates and closes a channel
        ''' without calling any operation on it. Any exception is logged with the product name and
        ''' swallowed, so callers get no result either way.
        ''' </summary>
        Private Sub PingTaskService()
            Try
                Dim serviceEndpointURL As String = String.Format(ResourceStrings.ServiceEndpointFormat(), AppPaths.GetServiceEndpointName())
                Using serviceChannelFactory As ChannelFactory(Of ITaskService) = New ChannelFactory(Of ITaskService)(New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), New EndpointAddress(serviceEndpointURL))
                    Dim serviceChannel As ITaskService = serviceChannelFactory.CreateChannel()
                    serviceChannel.Close()
                End Using
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.ServiceLogSource(), ResourceStrings.ServicePingFailedText(), New Object() {ServiceLogNames.ProductName, exp.Message})
            End Try
        End Sub

        Private Sub TrackProcessStart(ByVal taskName As String, ByVal taskProcess As Process)
            ' A process is mapped only when its task name is new, so a second start under a name
            ' already tracked records no map entry for that process.
            If Not activeProcessNames.Contains(taskName) Then
                activeProcessNames.Add(taskName)
                If Not processNameMap.ContainsKey(taskProcess) Then
                    processNameMap.Add(taskProcess, taskName)
                End If
            End If
            activeProcessNames.TrimToSize()
        End Sub

        Private Sub TrackProcessStop(ByVal taskName As String, ByVal taskProcess As Process)
            ' The map entry is removed only while the name is still tracked; for an untracked
            ' name, neither collection changes.
            If activeProcessNames.Contains(taskName) Then
                activeProcessNames.Remove(taskName)
                If processNameMap.ContainsKey(taskProcess) Then
                    processNameMap.Remove(taskProcess)
                End If
            End If
            activeProcessNames.TrimToSize()
        End Sub

        ''' <summary>
        ''' returns true if active.
        ''' </summary>
        Private Function IsTaskRunning(ByVal taskName As String) As Boolean
            Dim isTaskActive As Boolean
            ' In VB, Nothing compares equal to String.Empty, so a Nothing name also yields False
            ' here.
            If taskName <> String.Empty Then
                ' For a scheduled task of the product, the scheduler's running state decides, and the
                ' tracked process list is ignored.
                If (ScheduleTaskSettings.IsTaskExists(taskName, True)) Then
                    ' The scheduler's running state is queried once for this log entry and again
                    ' for the result, so the two values can differ.
                    Logger.GetInstance().WriteToLog(ResourceStrings.TaskStateLogSource(), ResourceStrings.DialUpCheckLogName(), ResourceStrings.DialUpLogPrefix() & CStr(ScheduleTaskSettings.IsTaskRunning(taskName)))
                    isTaskActive = ScheduleTaskSettings.IsTaskRunning(taskName)

                Else
                    isTaskActive = activeProcessNames.Contains(taskName)
                End If

            Else
                isTaskActive = False
            End If

            Return isTaskActive
        End Function

        Private ReadOnly Property ReadyState() As Object
            Get
                ' Always returns True, boxed as Object.
                Return True
            End Get
        End Property

        Private ReadOnly Property ActiveProcessList() As String
            Get
                Dim msg As String
                If (activeProcessNames.Count > 0) Then
                    ' Joins the tracked names in insertion order with the resource list separator,
                    ' giving an empty string when none are tracked.
                    msg = String.Join(ResourceStrings.ListSeparator(), activeProcessNames.ToArray())
                Else
                    msg = String.Empty
                End If
                Return msg
            End Get
        End Property

        Private Function IsTaskProcessRunning() As Boolean
            Dim taskInstanceRunning As Boolean = False
            Dim macroProcess As Process() = Nothing
            Try
                ' Looks for processes by the configured name across the machine, so copies not
                ' started by this form also count.
                macroProcess = Process.GetProcessesByName(ResourceStrings.TaskProcessName())
                If macroProcess IsNot Nothing Then
                    If macroProcess.Length >= 1 Then
                        taskInstanceRunning = True
                    End If
                End If
            Catch exp As InvalidOperationException
                ' An InvalidOperationException counts as running, while any other exception leaves
                ' the result False.
                taskInstanceRunning = True
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.ProcessCheckLogName(), exp.Message)
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.ProcessCheckLogName(), exp.Message)
            Finally
                macroProcess = Nothing
            End Try
            Return taskInstanceRunning
        End Function

        ''' <summary>
        ''' handles the exit of a tracked task process.
        ''' </summary>
        Private Sub OnProcessExited(ByVal sender As Object, ByVal e As EventArgs)
            ' taskName stays empty when the sender is not a Process or its process was never
            ' mapped, and HandleProcessExit then receives the empty name.
            Dim taskName As String = String.Empty
            Dim taskProcess As Process = Nothing
            Try
                If (TypeOf sender Is Process) Then
                    taskProcess = CType(sender, Process)
                    If (processNameMap.ContainsKey(taskProcess)) Then
                        taskName = processNameMap(taskProcess)
                    End If
                End If

                ' Exited is raised off the UI thread. Invoke runs HandleProcessExit on the UI
                ' thread and blocks until it returns, so the Dispose in Finally happens only after
                ' the handler is done with the process.
                If Me.InvokeRequired Then
                    Me.Invoke(New UpdateTreeDelegate(AddressOf HandleProcessExit), New Object() {taskName, taskProcess})

                Else
                    HandleProcessExit(taskName, taskProcess)
                End If
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.ProcessExitLogName(), exp.Message)
            Finally
                If taskProcess IsNot Nothing Then
                    taskProcess.Dispose()
                    taskProcess = Nothing
                End If
            End Try
        End Sub

#Region "Member Variables"

        ''' <summary>
        ''' This reporter's ProcessCancel is handled by OnStatusCancelled and drives the status
        ''' display in ClearTempFolder.
        ''' </summary>
        Private WithEvents processStatusUpdater As ProcessStatusReporter = New ProcessStatusReporter(False)

        ''' <summary>
        ''' Only this reporter's ProcessStart event is handled, by OnStatusStarted.
        ''' </summary>
        Private WithEvents processStatusUpdaterWithCancel As ProcessStatusReporter = New ProcessStatusReporter(True)

#End Region

        Private Sub OnStatusStarted(ByVal aStatus As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdaterWithCancel.ProcessStart
            ' The form is repainted before any loading work runs on this handler's thread.
            Me.Refresh()
            Dim threadSenstiveProcess As String = e.GetProcessContent()
            If threadSenstiveProcess = ResourceStrings.LoadingHistoriesCode() Then
                ' For the loading-histories code, the sensitive content must be a TaskTreeRow;
                ' otherwise DirectCast throws.
                Dim taskRow As TaskTreeRow = DirectCast(e.GetProcessSensitiveContent(), TaskTreeRow)
                LoadChildTasks(taskRow)
            End If
        End Sub

        Private Sub OnStatusCancelled(ByVal sender As Object, ByVal e As ProcessCancelledEventArgs) Handles processStatusUpdater.ProcessCancel
            Dim processContent As String = e.GetProcessContent()

            If processContent = ResourceStrings.CancelSettingsLoadingCode() Then

                ' Only the settings-loading code sets the cancel flag and forwards the cancel to
                ' cancelController, when one exists.
                cancelRequested = True

                If cancelController IsNot Nothing Then

                    cancelController.SetCancelled(True)

                End If

            End If

            ' This runs for every cancel event, whatever the process code.
            e.SetProcessCancelled(False)
        End Sub

        Private Sub ShowAboutDialog(ByVal sender As Object, ByVal e As EventArgs)
            Using aboutForm As App.Dialogs.LicenseInfoForm = New App.Dialogs.LicenseInfoForm()
                aboutForm.ShowDialog()
            End Using
        End Sub

        Private Sub ShowSettingsDialog(ByVal sender As Object, ByVal e As EventArgs)
            Dim registrationForm As RegistrationForm = New RegistrationForm()
            registrationForm.ShowDialog()
        End Sub

        Private Sub OnCategoryChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' Nothing happens until categoryFilterEnabled is True. The "all task lists" choice
            ' turns on multi-select and reloads the full tree, and any other category turns
            ' multi-select off and loads only that category.
            If categoryFilterEnabled = True Then
                If DirectCast(cbTaskListCategory.SelectedItem, CategoryItem).TaskListName = ResourceStrings.AllTaskListsName() Then
                    TaskTreeGridView.MultiSelect = True
                    ReloadTaskTree()
                Else
                    TaskTreeGridView.MultiSelect = False
                    LoadCategoryTasks()
                End If
            End If
        End Sub

        Private Sub DrawCategoryItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
            Try
                ' An index of -1, given when there is no item to draw, is skipped.
                If e.Index >= 0 Then
                    Dim retitem As CategoryItem = CType(cbTaskListCategory.Items(e.Index), CategoryItem)
                    e.DrawBackground()

                    Dim rect As New Rectangle
                    rect.X = e.Bounds.X + 2
                    rect.Y = e.Bounds.Y + 2

                    rect.Width = 15
                    ' The swatch is 15 pixels wide and inset 2 pixels; with a 20-pixel item it is
                    ' 15 high.
                    rect.Height = e.Bounds.Height - 5
                    Using delimiterBrush As New SolidBrush(retitem.DelimiterColor)
                        e.Graphics.FillRectangle(delimiterBrush, rect)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, rect)

                    Dim ptb As Brush = SystemBrushes.WindowText

                    ' The text starts 5 pixels right of the swatch and is centred vertically; with
                    ' a 20-pixel item and a 13-pixel font, it is drawn 3.5 pixels below the top.
                    e.Graphics.DrawString(retitem.TaskListName, Me.Font, ptb, rect.X + rect.Width + 5, e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2)
                    ' The focus rectangle is drawn only when NoFocusRect is absent from the item
                    ' state.
                    If (e.State And DrawItemState.NoFocusRect) = 0 Then
                        e.DrawFocusRectangle()
                    End If
                End If
            Catch exp As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.DrawItemLogName(), exp.Message)
            End Try
        End Sub

        Private Sub ShowTaskEditDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewTaskMenuItem.Click, EditTaskMenuItem.Click, NewTaskButton.Click, EditTaskButton.Click
            ' Only the two New senders count as new; the Edit menu item and Edit button first call
            ' LoadSelectedTask, then pass the form's TaskName and TaskType to the wizard.
            Dim isNew As Boolean = sender Is NewTaskMenuItem OrElse sender Is NewTaskButton
            If Not isNew Then LoadSelectedTask()
            Dim construct = TaskWizardCommand.Create(If(isNew, String.Empty, TaskName), If(isNew, String.Empty, TaskType))
            Dim result = construct.ShowWizard()
            ' The tree is reloaded only when the wizard returns OK.
            If result = System.Windows.Forms.DialogResult.OK Then
                ReloadTaskTree()
            End If
        End Sub

        Private Sub AddCellEditor(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Hosting the editor inside the grid makes its Location relative to the grid, which is
            ' the coordinate space of GetCellDisplayRectangle in BeginCellEdit.
            TaskTreeGridView.Controls.Add(cellEditor)
            cellEditor.Visible = False
        End Sub

        Private Sub CommitGridEdit(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Casting -1 sets every DataGridViewDataErrorContexts flag for the commit.
            TaskTreeGridView.EndEdit(CType(-1, DataGridViewDataErrorContexts))
        End Sub

        Private Sub BeginCellEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
            With TaskTreeGridView
                ' The editor always overlays column 1 of the edited row and starts with that
                ' cell's text, with the caret placed after it.
                Dim currentTaskName As String = CStr(.Item(1, e.RowIndex).Value)
                cellEditor.Text = currentTaskName
                cellEditor.Location = .GetCellDisplayRectangle(1, e.RowIndex, True).Location
                cellEditor.Size = .CurrentCell.Size
                cellEditor.Visible = True
                cellEditor.SelectionStart = currentTaskName.Length
                cellEditor.BringToFront()
                cellEditor.Focus()
            End With
        End Sub

        Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            ' Expands when right key is hit
            If e.KeyCode = Keys.Right Then
                Try
                    ' Keys act only when exactly one row is selected, so lastSelectedRow is always
                    ' 0 here.
                    If TaskTreeGridView.SelectedRows.Count = 1 Then

                        Dim lastSelectedRow As Integer = TaskTreeGridView.SelectedRows.Count - 1
                        ' Only rows whose image Tag is False are expanded; the key is marked
                        ' handled so the grid does not also process it.
                        If Not CBool(DirectCast(TaskTreeGridView.SelectedRows(lastSelectedRow).Cells(ResourceStrings.ImageColumnName()).Value, Bitmap).Tag) Then
                            Dim selectedTreeRow As TaskTreeRow = DirectCast(TaskTreeGridView.SelectedRows(lastSelectedRow), TaskTreeRow)
                            selectedTreeRow.Expand()
                            selectedTreeRow.Selected = True
                            e.Handled = True
                        End If
                    End If
                Catch exp As Exception
                    Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.ExpandLogName(), exp.Message)
                End Try

                ' Collapses when left key is hit
            ElseIf e.KeyCode = Keys.Left Then

                Try
                    If TaskTreeGridView.SelectedRows.Count = 1 Then
                        Dim lastSelectedRow As Integer = TaskTreeGridView.SelectedRows.Count - 1
                        Dim selectedTreeRow As TaskTreeRow = Nothing
                        ' With a True image Tag, the row's root row is collapsed. Otherwise the
                        ' row itself is collapsed and kept selected. A missing image or a
                        ' non-TaskTreeRow fails the cast, and the exception is logged.
                        If CBool(DirectCast(TaskTreeGridView.SelectedRows(lastSelectedRow).Cells(ResourceStrings.ImageColumnName()).Value, Bitmap).Tag) Then
                            selectedTreeRow = DirectCast(TaskTreeGridView.SelectedRows(lastSelectedRow), TaskTreeRow)
                            selectedTreeRow.GetRootRow().Collapse()
                            e.Handled = True
                        Else
                            selectedTreeRow = DirectCast(TaskTreeGridView.SelectedRows(lastSelectedRow), TaskTreeRow)
                            selectedTreeRow.Collapse()
                            selectedTreeRow.Selected = True
                            e.Handled = True
                        End If
                    End If
                Catch exp As Exception
                    Logger.GetInstance().WriteToLog(ResourceStrings.MainFormLogSource(), ResourceStrings.CollapseLogName(), exp.Message)
                End Try
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The designer components are released only on an explicit Dispose, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
