' Manages the main form's task views. LoadTaskList fills the activity grid with one category row
' per task element of the source-site settings XML, plus an "All" row. ExpandSelectedCategory adds
' task rows under a category row by matching item names against folder names under the tasks path.
' RefreshItemList rebuilds the grid for the category chosen in the combo box. ApplyTaskSettings
' loads one task's settings and hands off to LoadRowsFromTable, which fills the history grid from
' the history table. The three grid-building routines share knownRows, currentProcessName, both
' grids and the progress watchers, and they end their GridHelper update pass in a Finally block so
' a failure does not leave the grid suspended.
#Region " Imports "

Imports System.IO
Imports System.Xml
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting.Model
#End Region

Namespace Forms
    Partial Public Class MainForm
        Inherits Form
        Implements IFormHost, IFormState, IActivityLogController, ITaskHost, IRefreshable

#Region " Events "
        ''' <summary>
        ''' On the first focus only, reveals the import, import-settings, export-settings and
        ''' export-task controls while window redraw is locked, so they appear in one repaint. It
        ''' then closes and releases the splash form.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            ' A Static local keeps its value between calls, so this flag makes the block run once
            ' per form instance. The flag is cleared before the work runs, so a failure inside the
            ' block is not retried on the next focus.
            Static firstFocus As Boolean = True
            Try
                If firstFocus Then
                    firstFocus = False

                    GridHelper.LockWindowUpdate(Me.Handle)
                    Me.cmdImport.Visible = True
                    Me.CmdImportSettings.Visible = True
                    Me.CmdExportSettings.Visible = True
                    Me.cmbExportTask.Visible = True
                    GridHelper.LockWindowUpdate(IntPtr.Zero)
                    ''
                    'Close the splash screen
                    '
                    AppShell.Application.SplashForm.Close()
                    ' Clearing the reference after Close keeps later code from reaching the closed
                    ' splash form through the application shell.
                    AppShell.Application.SplashForm = Nothing
                End If
            Catch exp As Exception
                ' Errors are logged and swallowed, so focus handling never fails visibly.
                ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorTaskListLoad", exp.Message)
            Finally
                ' Unlocking again here covers an exception thrown between the lock and the unlock
                ' above. The base call keeps the normal GotFocus processing, including raising the
                ' event.
                GridHelper.LockWindowUpdate(IntPtr.Zero)
                MyBase.OnGotFocus(e)
            End Try

        End Sub
        ''' <summary>
        ''' Handles the closing event of the form
        ''' </summary>
        ''' <param name="e">Event args</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)

            ' Closing is vetoed while knownRows holds any entry: one entry gives the singular
            ' warning and two or more give the plural one, each listing TrackedProcessNames as
            ' display text. With no entries, PingService runs, the status returns to ready and
            ' clearingGrid is reset before the form closes.
            Try
                If knownRows.Count = 1 Then
                    MessageBox.Show(String.Format(ResourceText.MessageDeleteTask, TextHelper.ToDisplayText(TrackedProcessNames)), ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                    ' Exit Sub inside Try still runs the Finally block, so MyBase.OnClosing
                    ' receives the event args with Cancel already set to True.
                    Exit Sub
                ElseIf knownRows.Count > 1 Then
                    MessageBox.Show(String.Format(ResourceText.MessageDeleteTaskMultiple, TextHelper.ToDisplayText(TrackedProcessNames)), ProductInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                    Exit Sub
                Else
                    PingService()
                    ActiveWatcher.UpdateStatus(Me, ResourceText.StatusReady, Nothing)
                    clearingGrid = False
                End If

            Catch exp As Exception
                ' A failure here is only logged, and e.Cancel keeps whatever value it had. An
                ' exception in PingService or the status update therefore does not stop the close.
                ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "TaskOnClosing", exp.Message)
            Finally
                MyBase.OnClosing(e)
            End Try

        End Sub
#End Region

#Region " Private Methods "

#Region "Other Methods"
        ''' <summary>
        ''' Loads the task categories from the settings file.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadTaskList()
            Dim xmlDoc As XmlDocument
            Dim xmlNode As XmlNodeList
            Dim sourceListItemCount As Integer
            Dim sourceTaskName As String
            Dim sourceListItemId As String
            Dim sourceListItemCollection As List(Of String)
            Dim itemNode As XmlElement
            Dim taskNode As XmlElement
            Dim currentItemCount As Integer
            Dim htmlReader As XmlTextReader
            Dim sourceXmlFilePath As String
            ' currentItemCount counts processed task elements and drives the percentage written
            ' after each one.
            currentItemCount = 0
            ' Setting the process working directory to the application folder makes relative paths
            ' resolve there for the rest of the run, not just inside this method.
            System.Environment.CurrentDirectory = AppEnvironment.ApplicationPath()
            ActiveWatcher.SetCancelEnabled(False)

            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor
            Try
                ' The grids are cleared inside one update pass. That pass is then ended on both
                ' gridView and ActivityGrid, and a new pass is begun on ActivityGrid for the fill;
                ' the Finally block ends the new pass.
                GridHelper.BeginUpdate(CType(ActivityGrid, DataGridView))
                ClearGridRows()
                PostInitialize()
                ResetPlaceholder()
                ClearActivityRows()

                GridHelper.EndUpdate(gridView)
                GridHelper.EndUpdate(CType(ActivityGrid, DataGridView))
                GridHelper.BeginUpdate(CType(ActivityGrid, DataGridView))

                ' The path is joined by plain concatenation with no separator added, so one of the
                ' two parts must carry it. When the file is missing, no category rows are read,
                ' but the All row is still added below.
                sourceXmlFilePath = String.Concat(AppEnvironment.SettingsPath(), ResourceText.SourceSiteFile)
                If File.Exists(sourceXmlFilePath) Then
                    htmlReader = New XmlTextReader(sourceXmlFilePath)
                    Using htmlReader
                        ' With XmlResolver set to Nothing, the reader does not fetch external DTDs
                        ' or entities referenced by the file.
                        htmlReader.XmlResolver = Nothing
                        xmlDoc = New XmlDocument
                        xmlDoc.Load(htmlReader)

                        ''
                        'We get the tasks list details
                        '
                        xmlNode = xmlDoc.GetElementsByTagName(ResourceText.TaskTag)
                        If Not (xmlNode Is Nothing) Then

                            sourceListItemCount = xmlNode.Count
                            ActiveWatcher.WriteStatus(ResourceText.TaskProgress)
                            ' Each task element becomes one category row, built from its name and
                            ' id attributes and the inner text of each child as one item name. A
                            ' task element missing either attribute throws when its Value is read,
                            ' which ends the whole load in the Catch below and skips the remaining
                            ' elements.
                            For Each taskNode In xmlNode
                                sourceListItemCollection = New List(Of String)
                                sourceTaskName = taskNode.Attributes(ResourceText.NameAttribute).Value
                                sourceListItemId = taskNode.Attributes(ResourceText.IdAttribute).Value

                                ' Every child node must be an element, because the loop variable
                                ' is an XmlElement; a comment node inside a task element fails the
                                ' cast.
                                For Each itemNode In taskNode.ChildNodes
                                    sourceListItemCollection.Add(itemNode.InnerText)
                                Next

                                currentItemCount = currentItemCount + 1
                                ' Progress is the share of task elements done: with 4 elements,
                                ' the third writes CInt(3 / 4 * 100) = 75. The division only runs
                                ' inside the loop, so an empty node list never divides by zero.
                                ActiveWatcher.WriteStatus(ResourceText.TaskProgress, CInt((currentItemCount / sourceListItemCount) * 100))

                                AddColorRow(sourceTaskName, sourceListItemId, sourceListItemCollection)

                            Next
                        End If
                    End Using
                End If
                '' Loading All previously created tasks
                AddColorRow(ResourceText.TaskAll, "", Nothing)
                LoadColorOptions()
            Catch exp As Exception
                ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorListTaskList", exp.Message)
            Finally
                ' The Finally block runs on success and on failure alike. It disables the
                ' controls, clears the tracked process name, ends the fill pass and forces
                ' progress to 100.
                DisableAllControls()

                '' Clearing the Process name
                currentProcessName = String.Empty
                ''
                'Reset the status message
                '
                GridHelper.EndUpdate(CType(ActivityGrid, DataGridView))
                ActiveWatcher.WriteStatus(ResourceText.TaskProgress, 100)
                Cursor.Current = Cursors.Default
                CType(ActivityGrid, Control).Refresh()
            End Try
        End Sub
        ''' <summary>
        ''' Expands the selected category row with its tasks
        ''' </summary>
        ''' <param name="e">Category row</param>
        ''' <remarks></remarks>
        Private Sub ExpandSelectedCategory(e As ColorRow)
            ' Acts only while the combo box shows the All category and the clicked row is not yet
            ' expanded. A row with an item list in its Tag gets a child row for each folder under
            ' the tasks path that is named in the list and has a settings file. A row whose Tag is
            ' Nothing instead gets a child row for each folder with a settings file whose name
            ' appears under no task element of the settings XML. The folder scan stops after the
            ' current folder once the secondary watcher reports a cancel request.
            Dim selectedOption As ColorOption = CType(ColorComboBox.SelectedItem, ColorOption)
            Dim processListName As String
            Dim expanded As Boolean
            Dim directoryCount As Integer
            Dim currentItemCount As Integer
            Dim listitem As List(Of String)
            Dim directories() As String
            Dim directoryName As String
            Dim text As String
            Dim documentList As List(Of String)
            Dim solutionPath1 As String
            Dim htmlReader As XmlTextReader
            Dim xmlNodeList As XmlNodeList
            Dim xmlDoc As XmlDocument
            Dim listNode As XmlElement
            Dim childElement As XmlElement
            Dim otherDirectories() As String

            If selectedOption.GetName() = ResourceText.AllCategory Then
                processListName = String.Empty
                SecondaryWatcher.SetCancelEnabled(True)
                ' The expanded state is stored as the Tag of the bitmap in the image column.
                ' CreateGridRow sets that Tag to True on every row it creates, so task rows added
                ' here read as already expanded.
                expanded = CBool(CType(e.GetCells()(ResourceText.ImageColumn).Value, Bitmap).Tag)
                If Not expanded Then
                    GridHelper.BeginUpdate(CType(ActivityGrid, DataGridView))
                    processListName = CStr(e.GetCells()(ResourceText.NameColumn).Value)
                    Try
                        If Not (e.Tag Is Nothing) Then
                            listitem = CType(e.Tag, List(Of String))
                            If Directory.Exists(AppEnvironment.TasksPath()) Then
                                directories = Directory.GetDirectories(AppEnvironment.TasksPath())
                                currentItemCount = 0
                                ' The denominator is the number of listed names, not the number of
                                ' folders. With 5 names and 3 matching folders, progress goes 20,
                                ' 40, 60, and the Finally block then writes 100. An empty list
                                ' matches no folder, so the division never runs.
                                directoryCount = CInt(listitem.LongCount())
                                ' Directory files are processed for the whole list only while
                                ' knownRows is empty and the target process is not running.
                                If knownRows.Count = 0 AndAlso Not IsTargetProcessRunning() Then
                                    ProcessDirectoryFiles(listitem)
                                End If

                                For Each directoryPath As String In directories
                                    Try
                                        ' The folder name is the text after the last separator, so
                                        ' a path ending in a separator followed by Alpha yields
                                        ' Alpha. A path with no separator gives a LastIndexOf of
                                        ' -1, so the whole path is used.
                                        directoryName = directoryPath.Substring(directoryPath.LastIndexOf(ResourceText.PathSeparator) + 1)
                                        text = String.Empty
                                        If (listitem.Contains(directoryName) AndAlso File.Exists(TaskBase.BuildSettingsPath(directoryName))) Then

                                            text = ResourceText.ImageActive

                                            currentItemCount = currentItemCount + 1
                                            SecondaryWatcher.WriteStatus(String.Concat(ResourceText.LoadingProgress, processListName, ResourceText.CloseParen), CInt((currentItemCount / directoryCount) * 100))

                                            ''
                                            'Status message
                                            '
                                            ActiveWatcher.WriteStatus(String.Concat(ResourceText.StatusLoadingTasks, processListName, ResourceText.CloseParen), CInt((currentItemCount / directoryCount) * 100))

                                            ''
                                            'Add row
                                            '
                                            CreateGridRow(BuildTaskInfo(directoryName, text), text, e)

                                        End If
                                        ' Cancel is checked after every folder, matched or not, so
                                        ' a cancel takes effect even while non-matching folders
                                        ' are being skipped.
                                        If (SecondaryWatcher.CancelRequested()) Then
                                            Exit For
                                        End If
                                    Catch exp As Exception
                                        ' A failure on one folder is logged with its path, and the
                                        ' scan moves on to the next folder.
                                        ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorListTaskList", directoryPath, exp.Message)
                                    End Try

                                Next
                                ' Returning here still runs the Finally block below, so the update
                                ' pass and progress are closed out as on the other paths.
                                Return
                            End If
                        Else
                            ' Item names are collected from every task element, so the folders
                            ' left over are those not claimed by any category.
                            documentList = New List(Of String)
                            solutionPath1 = String.Concat(AppEnvironment.SettingsPath(), ResourceText.SourceSiteFile)

                            If File.Exists(solutionPath1) Then
                                htmlReader = New XmlTextReader(solutionPath1)
                                Using htmlReader
                                    htmlReader.XmlResolver = Nothing
                                    xmlDoc = New XmlDocument
                                    xmlDoc.Load(htmlReader)

                                    ''
                                    'We get the tasks list details
                                    '
                                    xmlNodeList = xmlDoc.GetElementsByTagName(ResourceText.TaskTag)
                                    If Not (xmlNodeList Is Nothing) Then
                                        For Each listNode In xmlNodeList
                                            For Each childElement In listNode.ChildNodes
                                                documentList.Add(childElement.InnerText)
                                            Next
                                        Next
                                    End If
                                End Using
                            End If

                            If Directory.Exists(AppEnvironment.TasksPath()) Then
                                otherDirectories = Directory.GetDirectories(AppEnvironment.TasksPath())

                                currentItemCount = 0

                                ' This is the number of folders whose names are not listed. For
                                ' example, 10 folders of which 7 are listed gives 3.
                                directoryCount = otherDirectories.Count(Function(folderPath) Not documentList.Contains(folderPath.Substring(folderPath.LastIndexOf(ResourceText.PathSeparator) + 1)))

                                For Each directoryPath As String In otherDirectories
                                    Try
                                        directoryName = directoryPath.Substring(directoryPath.LastIndexOf(ResourceText.PathSeparator) + 1)

                                        text = String.Empty
                                        If (Not documentList.Contains(directoryName) AndAlso File.Exists(TaskBase.BuildSettingsPath(directoryName))) Then
                                            ' The listed branch calls ProcessDirectoryFiles once
                                            ' for the whole list; this branch instead calls
                                            ' ShowTaskLoader once per matching folder, under the
                                            ' same knownRows and process conditions.
                                            If knownRows.Count = 0 AndAlso Not IsTargetProcessRunning() Then
                                                ShowTaskLoader(directoryName)
                                            End If
                                            text = ResourceText.ImageActive

                                            currentItemCount = currentItemCount + 1
                                            SecondaryWatcher.WriteStatus(String.Concat(ResourceText.LoadingProgress, processListName, ResourceText.CloseParen), CInt((currentItemCount / directoryCount) * 100))

                                            ''
                                            'Status message
                                            '
                                            ActiveWatcher.WriteStatus(String.Concat(ResourceText.StatusLoadingTasks, processListName, ResourceText.CloseParen), CInt((currentItemCount / directoryCount) * 100))

                                            ''
                                            'Add row
                                            '
                                            CreateGridRow(BuildTaskInfo(directoryName, text), text, e)
                                        End If

                                        If (SecondaryWatcher.CancelRequested()) Then
                                            Exit For
                                        End If
                                    Catch exp As Exception
                                        ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorListTaskList", directoryPath, exp.Message)
                                    End Try

                                Next
                            End If
                        End If
                    Catch exp As Exception
                        ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorListTaskList", exp.Message)
                    Finally
                        ' Reached on every path once the expand work starts, including the early
                        ' Return. The status lines carry the category name read from the row.
                        DisableAllControls()
                        currentProcessName = String.Empty
                        GridHelper.EndUpdate(CType(ActivityGrid, DataGridView))
                        SecondaryWatcher.WriteStatus(String.Concat(ResourceText.LoadingProgress, processListName, ResourceText.CloseParen), 100)
                        ActiveWatcher.WriteStatus(String.Concat(ResourceText.StatusLoadingTasks, processListName, ResourceText.CloseParen), 100)
                        Cursor.Current = Cursors.Default
                        CType(ActivityGrid, Control).Refresh()
                    End Try
                End If
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Adds a task row into the grid, under the given parent row if any.
        ''' </summary>
        ''' <param name="info">Task details</param>
        ''' <param name="text">Row state</param>
        ''' <param name="parentRow">Parent row</param>
        ''' <remarks></remarks>
        Private Function CreateGridRow(ByVal info As TaskInfo, ByVal text As String, Optional ByVal parentRow As ColorRow = Nothing) As ColorRow
            ' Both branches build the same cells: task name, run-as, start, end, elapsed time,
            ' source user, and a transparent 16×16 copy of the Settings image. Both tag the row
            ' with a NamePair of the name and the row state. They differ only in placement: the
            ' row goes under parentRow, or at the top level of ActivityGrid. The image Tag of True
            ' is the flag ExpandSelectedCategory reads as already expanded, and the new row is
            ' returned to the caller.
            Dim newRow As ColorRow = New ColorRow()
            Dim childImage As Bitmap
            Dim childPair As NamePair
            Dim rootImage As Bitmap
            Dim rootPair As NamePair

            If Not parentRow Is Nothing Then
                childImage = New Bitmap(My.Resources.Settings, New Size(16, 16))
                childImage.MakeTransparent()
                childImage.Tag = True
                newRow.CreateCells(CType(ActivityGrid, DataGridView), info.Name, info.RunAs, info.StartTime, info.EndTime, info.ElapsedTime, info.SourceUser, childImage)
                childPair = New NamePair(info.Name, text)
                newRow.Tag = childPair
                parentRow.ChildRows().Add(newRow)
            Else
                rootImage = New Bitmap(My.Resources.Settings, New Size(16, 16))
                rootImage.MakeTransparent()
                rootImage.Tag = True
                newRow.CreateCells(CType(ActivityGrid, DataGridView), info.Name, info.RunAs, info.StartTime, info.EndTime, info.ElapsedTime, info.SourceUser, rootImage)
                rootPair = New NamePair(info.Name, text)
                newRow.Tag = rootPair
                ActivityGrid.ChildRows().Add(newRow)
            End If
            Return newRow
        End Function

        ''' <summary>
        ''' Reloads the tasks of the selected category.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RefreshItemList()
            ' Rebuilds the grid for the category in the combo box. Items come from every task
            ' element whose name attribute equals the selected option's name. Each folder under
            ' the tasks path that is named there and has a settings file becomes a top-level row.
            Dim sourceListItemCollection As List(Of String) = New List(Of String)
            Me.Refresh()

            Cursor.Current = Cursors.WaitCursor
            Dim directoryCount As Integer
            Dim currentItemCount As Integer
            Dim solutiontemp As ColorOption
            Dim currentSolutionPath As String
            Dim xmlNode As XmlNodeList
            Dim xmlDoc As XmlDocument
            Dim taskNode As XmlElement
            Dim itemNode As XmlElement
            Dim directories() As String
            Dim directoryPath As String
            Dim directoryName As String
            Dim text As String
            Try
                GridHelper.BeginUpdate(CType(ActivityGrid, DataGridView))
                ClearGridRows()
                PostInitialize()
                ResetPlaceholder()
                ClearActivityRows()

                ' As in LoadTaskList, the clearing pass is ended on both grids before a fresh pass
                ' begins on ActivityGrid.
                GridHelper.EndUpdate(gridView)
                GridHelper.EndUpdate(CType(ActivityGrid, DataGridView))
                GridHelper.BeginUpdate(CType(ActivityGrid, DataGridView))

                ''
                'Get the information from the configuration file
                '
                solutiontemp = CType(ColorComboBox.SelectedItem, ColorOption)
                currentSolutionPath = String.Concat(AppEnvironment.SettingsPath(), ResourceText.SourceSiteFile)
                If File.Exists(currentSolutionPath) Then
                    Using htmlReader As New XmlTextReader(currentSolutionPath)
                        htmlReader.XmlResolver = Nothing
                        xmlDoc = New XmlDocument
                        xmlDoc.Load(htmlReader)

                        ''
                        'We get the solutions lists information
                        '
                        xmlNode = xmlDoc.GetElementsByTagName(ResourceText.TaskTag)
                        If Not (xmlNode Is Nothing) Then

                            For Each taskNode In xmlNode
                                ' Matching is exact and case-sensitive. Several task elements with
                                ' the same name all add their items, but each folder is still
                                ' added at most once because folders are walked, not names. With
                                ' no selection, GetName throws on the first task element, which
                                ' leaves the grid cleared and logs the error.
                                If taskNode.Attributes(ResourceText.NameAttribute).Value = solutiontemp.GetName() Then
                                    For Each itemNode In taskNode.ChildNodes
                                        sourceListItemCollection.Add(itemNode.InnerText)
                                    Next

                                End If
                            Next
                        End If
                    End Using
                End If

                If Directory.Exists(AppEnvironment.TasksPath()) Then
                    directories = Directory.GetDirectories(AppEnvironment.TasksPath())
                    currentItemCount = 0
                    ActiveWatcher.WriteStatus(ResourceText.ReloadProgress)
                    ' Progress uses the item count as its denominator, as in
                    ' ExpandSelectedCategory. An empty list matches no folder, so it never
                    ' divides.
                    directoryCount = CInt(sourceListItemCollection.LongCount())
                    If knownRows.Count = 0 AndAlso Not IsTargetProcessRunning() Then
                        ProcessDirectoryFiles(sourceListItemCollection)
                    End If

                    For Each directoryPath In directories
                        Try
                            directoryName = directoryPath.Substring(directoryPath.LastIndexOf(ResourceText.PathSeparator) + 1)
                            text = String.Empty
                            Cursor.Current = Cursors.WaitCursor
                            If (sourceListItemCollection.Contains(directoryName) AndAlso File.Exists(TaskBase.BuildSettingsPath(directoryName))) Then
                                text = ResourceText.ImageActive
                                currentItemCount = currentItemCount + 1
                                ActiveWatcher.WriteStatus(ResourceText.ReloadProgress, CInt((currentItemCount / directoryCount) * 100))
                                CreateGridRow(BuildTaskInfo(directoryName, text), text, Nothing)
                            End If
                        Catch exp As Exception
                            ' A failing folder is logged with its path, and the remaining folders
                            ' are still processed.
                            ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorReloadSourceTask", directoryPath, exp.Message)
                        End Try
                    Next
                End If

            Catch exp As Exception
                ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorReloadSourceTask", exp.Message)
            Finally
                ' This Finally block calls RefreshTaskControls where LoadTaskList calls
                ' DisableAllControls. It then clears the process name, ends the fill pass and
                ' forces progress to 100.
                RefreshTaskControls()
                currentProcessName = String.Empty
                GridHelper.EndUpdate(CType(ActivityGrid, DataGridView))
                ActiveWatcher.WriteStatus(ResourceText.ReloadProgress, 100)
                Cursor.Current = Cursors.Default
                CType(ActivityGrid, Control).Refresh()
            End Try
        End Sub

        ''' <summary>
        ''' Loads the settings and history of the given task.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ApplyTaskSettings(ByVal settingsName As String, ByVal settingsGroup As String, Optional ByVal loadSettings As Boolean = True, Optional ByVal loadRows As Boolean = True)
            ' An empty settingsName does nothing. Otherwise, loadSettings loads the named settings
            ' from settingsGroup and sets RunAsUser from its source site. loadRows shows the task
            ' loader and then fills the history grid. When settings are not loaded,
            ' UpdateUsageDisplay runs instead. The status returns to idle in the Finally block
            ' whatever happens.
            If settingsName <> String.Empty Then
                Try
                    Cursor.Current = Cursors.WaitCursor
                    OnProcessStatusUpdate(String.Concat(ResourceText.StatusLoadingTask, TextHelper.ToDisplayText(settingsName), ResourceText.CloseParen))
                    ActiveWatcher.SetCancelEnabled(False)
                    If loadSettings Then
                        Dim settings As TaskSettings = TaskSettings.Load(settingsName, settingsGroup)
                        ' A Nothing result leaves RunAsUser at its previous value.
                        If Not settings Is Nothing Then
                            RunAsUser = BuildSourceUserLabel(settings)
                        End If
                    End If
                    If loadRows Then
                        ShowTaskLoader(settingsName)
                        LoadRowsFromTable(settingsName)
                    End If
                    If Not loadSettings Then
                        UpdateUsageDisplay()
                    End If
                Catch exp As Exception
                    ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", ResourceText.ErrorApplyTaskSettings, exp.Message)
                Finally
                    Cursor.Current = Cursors.Default
                    OnProcessStatusUpdate(ResourceText.StatusIdle)
                    Me.Refresh()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Fills the history grid with the runs of the given task.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadRowsFromTable(ByVal settingsName As String)
            ' Clears the history grid and selects the history-table rows that match the task-name
            ' filter built from the display text of settingsName, sorted by the StartTimeSort
            ' expression. One grid row is added per run. currentIndex and rowCount are reset to
            ' zero and to the number of selected rows before the loop.
            Dim rowEnd As DateTime
            Dim elapsed As TimeSpan
            Dim totalCount As Integer
            Dim currentCount As Integer
            Dim userLabel As String
            Dim remarksText As String
            Dim rowStart As DateTime
            Dim newRow As DataGridViewRow
            Dim historyTable As DataTable
            Dim appEnv As AppEnvironment = Nothing
            Dim historyRows As DataRow()
            historyTable = Nothing
            rowStart = Nothing
            rowEnd = Nothing
            elapsed = Nothing
            userLabel = ""
            remarksText = ""
            Try
                ClearActivityRows()
                ActiveWatcher.WriteStatus(ResourceText.HistoryProgress)
                appEnv = New AppEnvironment()
                historyTable = appEnv.GetHistoryTable()
                historyRows = historyTable.Select(String.Concat(ResourceText.TaskNameFilter, TextHelper.ToDisplayText(settingsName)), ResourceText.StartTimeSort)
                currentIndex = 0
                rowCount = historyRows.Length
                currentCount = 0
                totalCount = historyRows.Length
                For Each historyRow As DataRow In historyRows
                    newRow = New DataGridViewRow()
                    rowStart = CDate(historyRow(ResourceText.StartTimeField))
                    rowEnd = CDate(historyRow(ResourceText.EndTimeField))
                    ' Elapsed is end minus start, so a run that ends 330 seconds after it starts
                    ' gives 5 minutes 30 seconds, which FormatTimeSpan turns into display text. A
                    ' null start or end fails CDate and ends the loop in the Catch, keeping the
                    ' rows already added.
                    elapsed = rowEnd.Subtract(rowStart)
                    ' IIf evaluates both arguments, so the user name field is read even for rows
                    ' that are not locked. The label shows that name only when the locked flag is
                    ' True; otherwise it shows the default user name. A DBNull remarks field
                    ' becomes an empty string.
                    userLabel = CStr(IIf(CBool(historyRow(ResourceText.LockedField)), historyRow(ResourceText.UserNameField), ResourceText.DefaultUserName))
                    remarksText = CStr(IIf(historyRow(ResourceText.RemarksField) IsNot DBNull.Value, historyRow(ResourceText.RemarksField), ""))
                    newRow.CreateCells(gridView, rowStart, rowEnd, AppEnvironment.FormatTimeSpan(elapsed), userLabel, historyRow(ResourceText.LockedField), remarksText)
                    ' The row Tag holds the full path of the run's log file, built from the log
                    ' folder and the row's log file name.
                    newRow.Tag = Path.Combine(AppEnvironment.LogFolderPath(), historyRow(ResourceText.LogFileField).ToString())
                    currentCount = currentCount + 1
                    ActiveWatcher.WriteStatus(ResourceText.HistoryProgress, CInt((currentCount / totalCount) * 100))
                    ' When called off the UI thread, the row is added through
                    ' GridHelper.AddRowSafe; otherwise it is added directly.
                    If gridView.InvokeRequired Then
                        GridHelper.AddRowSafe(gridView, newRow)
                    Else
                        gridView.Rows.Add(newRow)
                    End If
                Next
            Catch exp As Exception
                ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", ResourceText.ErrorLoadRows, exp.Message)
            Finally
                ' Disposes the connection returned by appEnv.GetConnection and the history table,
                ' whether or not the load succeeded.
                If Not appEnv Is Nothing Then
                    appEnv.GetConnection().Dispose()
                    appEnv = Nothing
                End If
                If Not historyTable Is Nothing Then
                    historyTable.Dispose()
                    historyTable = Nothing
                End If
                ' The first history row, if any, is selected, column auto-sizing is turned off,
                ' and any window-update lock is released.
                If gridView.Rows.Count > 0 Then
                    gridView.Rows(0).Selected = True
                End If
                gridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                GridHelper.LockWindowUpdate(IntPtr.Zero)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Builds the run-as label from a prefix that depends on whether the source site saves
        ''' credentials, then the domain user name, then a closing bracket. Any exception, such as a
        ''' settings object without a source site, yields an empty string and a log entry.
        ''' </summary>
        Private Function BuildSourceUserLabel(ByVal taskSettings As TaskSettings) As String
            Dim str As String = String.Empty
            Try
                If taskSettings.SourceSite.SaveCredentials Then
                    str = String.Concat(str, ResourceText.PersonWithCredentials, taskSettings.SourceSite.DomainUserName, ResourceText.CloseBracket)
                Else
                    str = String.Concat(str, ResourceText.PersonWithoutCredentials, taskSettings.SourceSite.DomainUserName, ResourceText.CloseBracket)
                End If
            Catch exp As Exception
                str = String.Empty
                ErrorLogHost.GetLoggerInstance().WriteToLog("TaskList", "ErrorGetWorkItemUserDetails", exp.Message)
            End Try
            Return str
        End Function

    End Class
End Namespace
