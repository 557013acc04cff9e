' Main window of the task manager: it shows task rows in a tree grid and past runs of the chosen
' task in a history grid. Picking a task row caches its name, type and owner from the row's
' TaskKey tag, and history navigation copies one history row's cells into fields exposed through
' IHistoryNavigator. Status text is raised through the form's own ProcessStatusUpdate event, which
' the form also handles to fill the status label. The constructor prepares the window, OnShown
' loads the tree and checks the license, and the first OnGotFocus reveals the panes and closes the
' startup application. Closing is refused while any task process is still tracked as running.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.Usage

Namespace TaskTree
    Partial Public Class MainForm
        Inherits Form
        Implements IComponentHost, IMainFormActions, IActionHandler, IHistoryNavigator, IUpdatable

        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The handler is added to the application-wide ThreadException event, so unhandled
            ' exceptions on the UI thread of any form reach this form's handler.
            AddHandler System.Windows.Forms.Application.ThreadException, AddressOf Me.OnThreadException
            ' ConfigureMainWindow runs before the tree is cleared so the title, registered name
            ' and AppPaths' status target are set before any later step can report status.
            ConfigureMainWindow()
            ClearTaskTree()
            InitializeCustomizations()
            AddHandler Me.Load, AddressOf AddCellEditor

        End Sub

        ''' <summary>
        ''' Created in ConfigureMainWindow during construction, so it is never Nothing once the
        ''' constructor has returned.
        ''' </summary>
        Private taskCenterSettings As AppPaths = Nothing

#Region "TaskItemDetails"

        ''' <summary>
        ''' Set by LoadSelectedTask from the last selected tree row; it stays empty when no row is
        ''' selected.
        ''' </summary>
        Private mCurrentTaskName As String = String.Empty

        Public ReadOnly Property TaskName As String Implements IMainFormActions.TaskName
            Get
                Return mCurrentTaskName
            End Get
        End Property

        Private mCurrentTaskType As String = String.Empty

        Public ReadOnly Property TaskType As String Implements IMainFormActions.TaskType
            Get
                Return mCurrentTaskType
            End Get
        End Property

        Private mCurrentTaskDescription As String = String.Empty

        Private mCurrentTaskOwner As String = String.Empty

        ''' <summary>
        ''' Account of the task owner. E.g. Domain\User
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RunAsAccount() As String
            Get
                Return mCurrentTaskOwner
            End Get
            Set(ByVal value As String)
                ' Blank or whitespace-only input falls back to the signed-in account, for example
                ' DOMAIN plus DomainSeparator plus user; a Nothing value would throw at Trim, so
                ' callers must pass a string.
                If value.Trim <> String.Empty Then
                    mCurrentTaskOwner = value
                Else
                    mCurrentTaskOwner = Environment.UserDomainName & ResourceStrings.DomainSeparator & Environment.UserName
                End If

                ' The new owner is also written into the TaskKey tag of the last entry in
                ' SelectedRows, so a later LoadSelectedTask reads it back from the row.
                If TaskTreeGridView.SelectedRows.Count > 0 Then
                    Dim itm As DataGridViewRow = TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1)

                    If itm IsNot Nothing Then
                        Dim item As TaskKey

                        item = CType(itm.Tag, TaskKey)
                        item.TaskOwner = mCurrentTaskOwner
                        ' The tag is assigned again after the change, so the update is kept on the
                        ' row even if TaskKey is a value type.
                        itm.Tag = item
                    End If
                End If
            End Set
        End Property

        Private Sub LoadSelectedTask()
            ' All three cached values are cleared first, so with no selection the TaskName,
            ' TaskType and RunAsAccount getters return empty strings.
            mCurrentTaskName = String.Empty
            mCurrentTaskType = String.Empty
            mCurrentTaskOwner = String.Empty
            ' The working directory is reset to the installation folder on every selection, so
            ' relative paths used while loading settings resolve against it.
            Environment.CurrentDirectory = AppPaths.InstallationPath
            If TaskTreeGridView.SelectedRows.Count > 0 Then
                Dim itm As DataGridViewRow = TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1)

                If itm IsNot Nothing Then
                    Dim item As TaskKey

                    item = CType(itm.Tag, TaskKey)
                    mCurrentTaskName = item.TaskName
                    ' An empty type, or the all-tasks marker in any letter case, means the real
                    ' type is not yet known; it is then read from the task's settings through
                    ' GetExportMode.
                    If String.IsNullOrEmpty(item.TaskType) OrElse String.Equals(item.TaskType, ResourceStrings.AllTasks, StringComparison.InvariantCultureIgnoreCase) Then
                        Dim settings As TaskSettings = TaskSettings.Load(item.TaskName, ResourceStrings.AllTasks)
                        item.TaskType = settings.GetExportMode()
                        ' The resolved type is saved back into the row tag, so the next selection
                        ' of the same row skips the settings load.
                        itm.Tag = item
                    End If

                    mCurrentTaskType = item.TaskType
                    mCurrentTaskOwner = item.TaskOwner
                End If
            End If
        End Sub
#End Region

        ''' <summary>
        ''' True only while SelectHistoryRow moves the history grid's current cell; its Finally
        ''' block always resets it to False.
        ''' </summary>
        Private mSelectionSuppressed As Boolean = False

        ''' <summary>
        ''' Cleared by LoadTaskCategories while it refills the category combo box and set again in
        ''' its Finally block.
        ''' </summary>
        Private categoryFilterEnabled As Boolean = True

        ''' <summary>
        ''' ClearTaskTree sets this False only while it clears the nodes and back to True
        ''' afterwards; OnClosing sets it False once the window is allowed to close.
        ''' </summary>
        Private isBuilding As Boolean = True

        Private mAutoReload As Boolean = True

        ''' <summary>
        ''' True only around the node.Expand call in SelectTaskByName.
        ''' </summary>
        Private expandingRow As Boolean = False

        ''' <summary>
        ''' Points at the form itself, so the Handles clause on UpdateStatusLabel receives the
        ''' form's own ProcessStatusUpdate event.
        ''' </summary>
        Private WithEvents updatableObject As IUpdatable = Me

        Private mClosing As Boolean = False

        ''' <summary>
        ''' OnClosing sets this True on every close attempt, including ones it cancels.
        ''' </summary>
        Private mConfirmClose As Boolean = False

        Private syncRoot As Object = New Object

        ''' <summary>
        ''' OnClosing reads its count: one entry or several entries each cancel the close with a
        ''' different message.
        ''' </summary>
        Private activeProcessNames As ArrayList = New ArrayList
        Private processNameMap As Dictionary(Of Process, String) = New Dictionary(Of Process, String)
        Private cancelRequested As Boolean = False
        Private cellEditor As TextBox = New TextBox

#Region "TaskHistory"

        Private mStartTime As String
        Private mEndTime As String
        Private mElapsedTime As String
        Private mRemarks As String
        Private mSourceDomainUserName As String
        Private mUnread As Boolean
        Private mUnlock As Boolean
        ''' <summary>
        ''' Position in the history grid; DoNext lowers it toward row 0 and DoPrevious raises it
        ''' toward the last row.
        ''' </summary>
        Private mHistoryIndex As Integer
        Private mHistoryCount As Integer
        Private mUnreadItemCount As Integer

#Region "ActivityLog"

        Private mActivityLogPath As String

        Public ReadOnly Property ActivityLogPath As String Implements IHistoryNavigator.ActivityLogPath
            Get
                Return mActivityLogPath
            End Get
        End Property

#End Region

        Public ReadOnly Property EndTime As String Implements IHistoryNavigator.EndTime
            Get
                Return mEndTime
            End Get
        End Property

        Public ReadOnly Property ElapsedTime As String Implements IHistoryNavigator.ElapsedTime
            Get
                Return mElapsedTime
            End Get
        End Property

        Public ReadOnly Property Remarks As String Implements IHistoryNavigator.Remarks
            Get
                Return mRemarks
            End Get
        End Property

        Public ReadOnly Property StartTime As String Implements IHistoryNavigator.StartTime
            Get
                Return mStartTime
            End Get
        End Property

        Public ReadOnly Property SourceDomainUserName As String Implements IHistoryNavigator.SourceDomainUserName
            Get
                Return mSourceDomainUserName
            End Get
        End Property

        Public Property Unread As Boolean Implements IHistoryNavigator.Unread
            Get
                Return mUnread
            End Get
            Set(ByVal Value As Boolean)
                mUnread = Value
            End Set
        End Property

        Public Property Unlock As Boolean Implements IHistoryNavigator.Unlock
            Get
                Return mUnlock
            End Get
            Set(ByVal Value As Boolean)
                mUnlock = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults are written first: empty strings, Unread True and Unlock False; with no rows or
        ''' a negative index those defaults are what the IHistoryNavigator properties return.
        ''' </summary>
        Private Sub LoadHistoryDetails()
            mStartTime = ""
            mEndTime = ""
            mElapsedTime = ""
            mRemarks = ""
            mActivityLogPath = ""
            mSourceDomainUserName = ""
            mUnread = True
            mUnlock = False
            ' Only the lower bound of the index is checked here; SelectHistoryRow checks the upper
            ' bound before calling.
            If TaskHistoryGridView.Rows.Count >= 1 And mHistoryIndex >= 0 Then
                Dim historyRow As DataGridViewRow = TaskHistoryGridView.Rows(mHistoryIndex)
                mStartTime = historyRow.Cells(ResourceStrings.StartTimeColumn).Value.ToString
                mEndTime = historyRow.Cells(ResourceStrings.EndTimeColumn).Value.ToString
                mElapsedTime = historyRow.Cells(ResourceStrings.ElapsedTimeColumn).Value.ToString
                mRemarks = historyRow.Cells(ResourceStrings.RemarksColumn).Value.ToString
                mSourceDomainUserName = historyRow.Cells(ResourceStrings.UserNameColumn).Value.ToString
                ' The activity log path is kept in the row's Tag, not in a cell.
                mActivityLogPath = historyRow.Tag.ToString
                ' A row counts as unread when its inherited style draws it in bold.
                mUnread = historyRow.InheritedStyle.Font.Bold
                mUnlock = CBool(historyRow.Cells(ResourceStrings.UnlockColumn).Value)
            End If
        End Sub

        Public Function CanMoveNext() As Boolean Implements IHistoryNavigator.CanMoveNext
            ' Next moves toward row 0, so it is possible only above index 0; with three rows and
            ' index 0 CanMoveNext is False while CanMovePrevious is True.
            Return mHistoryIndex > 0
        End Function

        Public Function CanMovePrevious() As Boolean Implements IHistoryNavigator.CanMovePrevious
            ' Previous moves toward the last row: with mHistoryCount 3, index 1 gives 2 > 1, True,
            ' while index 2 gives 2 > 2, False.
            Return mHistoryCount - 1 > mHistoryIndex
        End Function

        Public Function DoNext() As Boolean Implements IHistoryNavigator.DoNext
            Dim result As Boolean
            If CanMoveNext() Then
                ' The index changes before SelectHistoryRow runs, and it is not restored when
                ' SelectHistoryRow returns False.
                mHistoryIndex -= 1
                result = SelectHistoryRow()
            Else
                result = False
            End If
            Return result
        End Function

        Public Function DoPrevious() As Boolean Implements IHistoryNavigator.DoPrevious
            Dim result As Boolean
            If CanMovePrevious() Then
                mHistoryIndex += 1
                result = SelectHistoryRow()
            Else
                result = False
            End If
            Return result
        End Function

        Public ReadOnly Property UnreadItemCount As Integer Implements IHistoryNavigator.UnreadItemCount
            Get
                Return mUnreadItemCount
            End Get
        End Property

        Private Function SelectHistoryRow() As Boolean
            Dim result As Boolean = False
            Try
                ' Checks both bounds against the grid's actual row count, so a stale mHistoryCount
                ' cannot index past the rows.
                If TaskHistoryGridView.Rows.Count >= 1 And mHistoryIndex >= 0 And mHistoryIndex < TaskHistoryGridView.Rows.Count Then
                    LoadHistoryDetails()
                    Dim historyRow As DataGridViewRow = TaskHistoryGridView.Rows(mHistoryIndex)
                    IsSelectionSuppressed = True
                    ' Setting CurrentCell moves the grid's selection while the suppression flag is
                    ' raised.
                    TaskHistoryGridView.CurrentCell = historyRow.Cells(ResourceStrings.StartTimeColumn)
                    result = True
                End If
            Finally
                IsSelectionSuppressed = False
            End Try
            Return result
        End Function

        Private Property IsSelectionSuppressed As Boolean
            Get
                Return mSelectionSuppressed
            End Get
            Set(ByVal value As Boolean)
                mSelectionSuppressed = value
            End Set
        End Property

        Public Sub LoadActivityLogViewerDialog(ByVal controller As IActionHandler, ByVal viewer As IActivityLogViewer) Implements IActionHandler.LoadActivityLogViewerDialog
            Dim activityLogViewerDialog As New ActivityLogViewerDialog(controller, viewer)
            activityLogViewerDialog.ShowDialog(Me)
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after the dialog returns.
            activityLogViewerDialog.Dispose()
        End Sub

#End Region

        ''' <summary>
        ''' Triggered when ProcessStatus is updated.
        ''' </summary>
        ''' <remarks>Raised When the ProcessStatus is updated</remarks>
        Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal args As StatusUpdateEventArgs) Implements IUpdatable.ProcessStatusUpdate

        Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IUpdatable.OnProcessStatusUpdate
            ' The event reaches UpdateStatusLabel through updatableObject, which refers to this
            ' form.
            RaiseEvent ProcessStatusUpdate(Me, New StatusUpdateEventArgs(statusText))
        End Sub

        Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IUpdatable.OnProcessStatusUpdate
            RaiseEvent ProcessStatusUpdate(Me, New StatusUpdateEventArgs(statusText))
        End Sub

        Private Sub ConfigureMainWindow()
            ' Registers the main window name with the startup application object, which OnGotFocus
            ' later closes.
            Global.App.Startup.Application.CurrentApplication.SetRegisteredName(ResourceStrings.TaskCenterName)
            Me.Text = AppInfo.ApplicationName
            AboutMenuItem.Text = ResourceStrings.AboutPrefix & AppInfo.ApplicationNameAttribute & ResourceStrings.AboutSuffix
            ' Registers this form with AppPaths as its IUpdatable target; ProcessStatusUpdate
            ' raised through it sets this form's status label.
            AppPaths.SetUpdatableObject(Me)
            taskCenterSettings = New AppPaths
        End Sub

        ''' <summary>
        ''' Clears the task tree
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ClearTaskTree()

            'To prevent refresh
            isBuilding = False

            ' isBuilding is False only while the nodes are cleared.
            TaskTreeGridView.Nodes.Clear()

            'To prevent refresh
            isBuilding = True
        End Sub

        Private Sub InitializeCustomizations()
        End Sub

        ''' <summary>
        ''' The parameter names the category of the task that should stay visible; the filter
        ''' changes only when it is neither all categories nor that category already. For example,
        ''' with the filter on Sales, a call with Finance switches the filter to Finance, while a
        ''' call with Sales does nothing.
        ''' </summary>
        Private Sub SelectTaskByName(ByVal categoryName As String)
            Try
                Dim selectedCategory As String = String.Empty
                If cbTaskListCategory.SelectedItem IsNot Nothing Then
                    selectedCategory = CType(cbTaskListCategory.SelectedItem, CategoryItem).CategoryName
                End If
                If selectedCategory <> ResourceStrings.AllCategories AndAlso selectedCategory <> categoryName Then
                    Dim selectedTaskName As String = String.Empty
                    ' The task name is captured before the filter changes, because switching the
                    ' combo box can rebuild the tree and drop the selection.
                    If TaskTreeGridView.SelectedRows.Count > 0 Then
                        Dim selectedRow As DataGridViewRow = TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1)
                        If selectedRow IsNot Nothing Then
                            selectedTaskName = CType(selectedRow.Tag, TaskKey).TaskName
                        End If
                    End If
                    ' The default category has no entry of its own in the filter list, so the
                    ' filter goes to all categories and that category's top-level node is expanded
                    ' instead.
                    If categoryName = ResourceStrings.DefaultCategory Then
                        For Each categoryEntry As Object In cbTaskListCategory.Items
                            If CType(categoryEntry, CategoryItem).CategoryName = ResourceStrings.AllCategories Then
                                cbTaskListCategory.SelectedItem = categoryEntry
                                For Each node As TaskTreeRow In TaskTreeGridView.Nodes
                                    If node.Cells(ResourceStrings.NameColumn).Value = categoryName Then
                                        expandingRow = True
                                        node.Expand()
                                        expandingRow = False
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next
                    Else
                        For Each categoryEntry As Object In cbTaskListCategory.Items
                            If CType(categoryEntry, CategoryItem).CategoryName = categoryName Then
                                cbTaskListCategory.SelectedItem = categoryEntry
                                Exit For
                            End If
                        Next
                    End If
                    If selectedTaskName <> String.Empty Then
                        Dim rowIndex As Integer = 0
                        For Each taskRow As DataGridViewRow In TaskTreeGridView.TreeRows
                            ' The icon bitmap's Tag marks task rows, which tells them apart from
                            ' category rows that may have the same name.
                            Dim isTask As Boolean = CBool(CType(taskRow.Cells(ResourceStrings.IconColumn).Value, Bitmap).Tag)
                            If taskRow.Cells(ResourceStrings.NameColumn).Value = selectedTaskName And isTask Then
                                TaskTreeGridView.Select()
                                TaskTreeGridView.ClearSelection()
                                TaskTreeGridView.TreeRows(rowIndex).Selected = True
                                ' rowIndex counts the position in TreeRows, so the same index
                                ' selects the row and scrolls it into view.
                                TaskTreeGridView.FirstDisplayedScrollingRowIndex = rowIndex
                                Exit For
                            End If
                            rowIndex += 1
                        Next
                    End If
                End If
            Catch ex As Exception
                Logger.Instance.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.SelectCategoryError, ex.Message)
            End Try
        End Sub

        Private Sub LoadTaskCategories()
            Try
                categoryFilterEnabled = False
                ' The path is made by plain concatenation, so ConfigurationPath must end with its
                ' own directory separator.
                Dim categoryFile As String = String.Concat(AppPaths.ConfigurationPath, ResourceStrings.CategoryFileName)
                cbTaskListCategory.Items.Clear()
                ' The all-categories entry is always added first, even when the category file is
                ' missing or cannot be read.
                cbTaskListCategory.Items.Add(New CategoryItem(Color.White, ResourceStrings.AllCategories))
                If File.Exists(categoryFile) Then
                    Using reader As New XmlTextReader(categoryFile)
                        ' With no resolver the XML reader fetches no external DTDs or entities.
                        reader.XmlResolver = Nothing
                        Dim document As New XmlDocument()
                        document.Load(reader)
                        Dim categoryNodes As XmlNodeList = document.GetElementsByTagName(ResourceStrings.CategoryElementName)
                        If categoryNodes IsNot Nothing Then
                            For Each categoryElement As XmlElement In categoryNodes
                                Dim categoryColor As Color = Nothing
                                Dim categoryText As String = categoryElement.Attributes(ResourceStrings.NameAttribute).Value
                                ' Colors are parsed by ColorConverter, so the attribute may hold a
                                ' named color such as Red or a hex value such as #FF0000; a
                                ' missing name or color attribute throws, and the entries already
                                ' added stay in the list.
                                categoryColor = CType(New ColorConverter().ConvertFromString(categoryElement.Attributes(ResourceStrings.ColorAttribute).Value), Color)
                                cbTaskListCategory.Items.Add(New CategoryItem(categoryColor, categoryText))
                            Next
                        End If
                    End Using
                End If
            Catch ex As Exception
                Logger.Instance.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LoadCategoriesError, ex.Message)
            Finally
                ' Runs even after a load error, so the filter always ends on all categories and
                ' filtering is enabled again.
                For Each categoryEntry As Object In cbTaskListCategory.Items
                    If CType(categoryEntry, CategoryItem).CategoryName = ResourceStrings.AllCategories Then
                        cbTaskListCategory.SelectedItem = categoryEntry
                        Exit For
                    End If
                Next
                categoryFilterEnabled = True
            End Try
        End Sub

        Private Sub ResetLayout()
        End Sub

        Private Sub ClearTaskHistory()
            GridHelper.ResetGrid(TaskHistoryGridView)
            ' When called from a worker thread the rows are cleared through GridHelper's
            ' thread-aware method instead of direct access.
            If TaskHistoryGridView.InvokeRequired Then
                GridHelper.ClearRowsSafe(TaskHistoryGridView)
            Else
                TaskHistoryGridView.Rows.Clear()
            End If
            ' With the count at 0, CanMoveNext and CanMovePrevious both return False until the
            ' history is loaded again.
            mHistoryIndex = 0
            mHistoryCount = 0
        End Sub

        Private Sub UpdateStatusLabel(ByVal sender As Object, ByVal e As StatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
            StandardStatusLabel.Text = e.StatusText
        End Sub

        Private Sub OnListItemChanged(ByVal item As ListViewItem, ByVal index As Integer)
        End Sub

        ''' <summary>
        ''' Sets the menu items and tool strip items accordingly
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub UpdateTaskMenuState()
            Dim itemCount As Integer = 0
            Dim hasItems As Boolean = False

            Try
                ' Any error while reading the tree rows counts as an empty tree, so the task
                ' commands are disabled instead of the error being raised.
                itemCount = TaskTreeGridView.TreeRows.Count
            Catch ex As Exception
                itemCount = 0
            Finally
                hasItems = itemCount <> 0
            End Try

            EditTaskMenuItem.Enabled = hasItems
            CopyTaskMenuItem.Enabled = hasItems
            DeleteTaskMenuItem.Enabled = hasItems
            RunNowMenuItem.Enabled = hasItems
            ' Refresh stays enabled with an empty tree, so the list can be reloaded.
            RefreshMenuItem.Enabled = True

            TaskStatusMenuItem.Enabled = hasItems
            CleanupHistoryMenuItem.Enabled = hasItems

            ' Activity-log commands need both task rows and at least one history entry.
            ViewActivityLogMenuItem.Enabled = hasItems And mHistoryCount > 0
            RemoveActivityLogMenuItem.Enabled = hasItems And mHistoryCount > 0
            EditTaskButton.Enabled = hasItems
            CopyTaskButton.Enabled = hasItems
            DeleteTaskButton.Enabled = hasItems
            RunNowButton.Enabled = hasItems
            TaskStatusButton.Enabled = hasItems
            CleanupHistoryButton.Enabled = hasItems
            ' Recreating the schedule is turned off here; only UpdateTaskCommandState can turn it
            ' on for a named task.
            RecreateScheduleMenuItem.Enabled = False
            SetOpenLogMenuItem()
            Text = AppInfo.ApplicationName
            OnProcessStatusUpdate(ResourceStrings.ReadyStatus)

        End Sub

        Private Sub DisableTaskCommands()
            EditTaskMenuItem.Enabled = False
            CopyTaskMenuItem.Enabled = False
            DeleteTaskMenuItem.Enabled = False
            RunNowMenuItem.Enabled = False
            RefreshMenuItem.Enabled = True
            ' The status menu item stays enabled here while the status toolbar button is disabled.
            TaskStatusMenuItem.Enabled = True
            CleanupHistoryMenuItem.Enabled = False
            ViewActivityLogMenuItem.Enabled = False
            RemoveActivityLogMenuItem.Enabled = False
            EditTaskButton.Enabled = False

            CopyTaskButton.Enabled = False
            DeleteTaskButton.Enabled = False
            RunNowButton.Enabled = False
            TaskStatusButton.Enabled = False
            CleanupHistoryButton.Enabled = False
            RecreateScheduleMenuItem.Enabled = False
            RefreshTaskHistoryButton.Enabled = False
            OpenLogFolderButton.Enabled = False
            ViewActivityLogButton.Enabled = False
            RemoveTaskHistoryButton.Enabled = False
            ReimportTaskHistoryButton.Enabled = False
            Text = AppInfo.ApplicationName
            OnProcessStatusUpdate(ResourceStrings.ReadyStatus)
        End Sub

        ''' <summary>
        ''' Enables the menu items and tool strip items accordingly
        ''' </summary>
        ''' <remarks>When items are selected</remarks>
        Private Sub UpdateTaskCommandState(ByVal previousTaskName As String, Optional ByVal isRunning As Boolean = False)
            Dim itemCount As Integer = 0

            Dim hasItems As Boolean = False

            Dim canModify As Boolean = False

            Try
                itemCount = TaskTreeGridView.TreeRows.Count
            Catch ex As Exception
                itemCount = 0
            Finally
                hasItems = itemCount <> 0
                ' A running task makes the form read-only: delete and run-now depend only on
                ' canModify, not on the row count.
                canModify = Not isRunning
            End Try

            EditTaskMenuItem.Enabled = hasItems
            CopyTaskMenuItem.Enabled = hasItems
            TaskStatusMenuItem.Enabled = hasItems
            CleanupHistoryMenuItem.Enabled = hasItems
            DeleteTaskMenuItem.Enabled = canModify
            RunNowMenuItem.Enabled = canModify
            ' Unlike UpdateTaskMenuState, the activity-log items here depend only on the history
            ' count.
            ViewActivityLogMenuItem.Enabled = mHistoryCount > 0
            RemoveActivityLogMenuItem.Enabled = mHistoryCount > 0
            EditTaskButton.Enabled = hasItems
            CopyTaskButton.Enabled = hasItems
            TaskStatusButton.Enabled = hasItems
            CleanupHistoryButton.Enabled = hasItems
            DeleteTaskButton.Enabled = canModify
            RunNowButton.Enabled = canModify
            ' Recreate is offered only when the task file exists and the product's scheduled task
            ' does not.
            RecreateScheduleMenuItem.Enabled = TaskFileExists(previousTaskName) AndAlso Not ScheduleTaskSettings.IsTaskExists(previousTaskName, True)
            SetOpenLogMenuItem()
            If canModify Then
                Text = AppInfo.ApplicationName
            Else
                ' The title carries the read-only suffix while the chosen task is running.
                Text = AppInfo.ApplicationName & ResourceStrings.ReadOnlySuffix
            End If

            OnProcessStatusUpdate(ResourceStrings.ReadyStatus)
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            Try
                ' Repaints at once, so the window is drawn before the slower license and tree
                ' loading below.
                Refresh()

                UpdateUsageDisplay()

                ' The template manager file is created only when it does not exist yet, so a saved
                ' file is never overwritten at startup.
                If Not File.Exists(String.Concat(AppPaths.DataPath, ResourceStrings.TemplateManagerFileName)) Then
                    SaveTemplateManager()
                End If

                ' Evaluation, invalid or general licenses, a day trial, or a missing or blank
                ' product name all lead to the registration dialog; OrElse keeps Trim from running
                ' on a Nothing product.
                If AppInfo.IsEvaluation Or AppInfo.LicenseType = EvalTypeEnum.Invalid Or (AppInfo.Product Is Nothing OrElse AppInfo.Product.Trim() = "") Or AppInfo.LicenseType = EvalTypeEnum.DaysTrial Or AppInfo.LicenseType = EvalTypeEnum.General Then
                    ' The tree is loaded before the modal dialog in every branch, so tasks show
                    ' behind it.
                    ReloadTaskTree()

                    Dim ob As New RegistrationForm()
                    ob.ShowDialog()

                ElseIf Not DataCounter.IsLicensed Then
                    ReloadTaskTree()

                    Dim obj As New RegistrationForm()
                    obj.ShowDialog()
                Else
                    ReloadTaskTree()

                    CheckLicenseAndRefresh()
                End If

            Catch ex As Exception
                Logger.Instance.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.InitializeError, ex.Message)
            Finally
                ' Called in Finally, so the Shown event is still raised when startup fails and the
                ' error is only logged.
                MyBase.OnShown(e)
            End Try

        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            ' A Static local keeps its value across calls, so the pane setup below runs only on
            ' the first focus.
            Static doFirstFocus As Boolean = True
            Try
                If doFirstFocus Then
                    doFirstFocus = False
                    ' Window painting is locked while the four panels become visible, so they
                    ' appear in one repaint.
                    GridHelper.LockWindowUpdate(Me.Handle)
                    ContainerPanel.Visible = True
                    DetailsTaskPane.Visible = True

                    ContainerPane.Visible = True
                    MasterTaskPane.Visible = True

                    GridHelper.LockWindowUpdate(IntPtr.Zero)
                    Global.App.Startup.Application.CurrentApplication.Close()
                    ' The startup application is closed and its reference cleared once the main
                    ' window has focus.
                    Global.App.Startup.Application.CurrentApplication = Nothing
                End If
            Catch ex As Exception
                Logger.Instance.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.InitializeError, ex.Message)
            Finally
                ' The lock is released again in Finally, so painting resumes even when an
                ' exception occurs between locking and unlocking.
                GridHelper.LockWindowUpdate(IntPtr.Zero)
                MyBase.OnGotFocus(e)
            End Try
        End Sub

        Protected Overrides Sub OnClosing(e As CancelEventArgs)
            Try
                ' Closing is refused while tasks run: one running task and several use different
                ' messages, and both cancel the close.
                If activeProcessNames.Count = 1 Then
                    MessageBox.Show(String.Format(ResourceStrings.TaskRunningMessage, NameFormatter.FormatTaskName(ActiveProcessList)), AppInfo.MainApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                ElseIf activeProcessNames.Count > 1 Then
                    MessageBox.Show(String.Format(ResourceStrings.TasksRunningMessage, NameFormatter.FormatTaskName(ActiveProcessList)), AppInfo.MainApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                Else
                    ' The task service is pinged and the status cleared only when nothing is
                    ' running.
                    PingTaskService()
                    processStatusUpdater.ReportStatus(Me, ResourceStrings.StatusCleared, Nothing)
                    isBuilding = False
                End If
                mConfirmClose = True

            Catch ex As Exception
                Logger.Instance.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.ClosingError, ex.Message)
            Finally

                ' Always called, so the Closing event is raised even when the handling above
                ' fails.
                MyBase.OnClosing(e)
            End Try

        End Sub

    End Class
End Namespace
