' Fills the main form's task tree grid and task history grid from files on disk. A mapping XML
' file in the global task folder lists task names under named categories, and each task is a
' subfolder of the task folder that must also hold its task file. ReloadTaskTree builds one top
' row per category plus an unassigned row; LoadChildTasks later expands such a row into task rows,
' while LoadCategoryTasks lists the combo box's chosen category as top rows. Task rows all pass
' through AddTaskRow, which tags them with a TaskKey and marks their settings bitmap True.
' OpenTaskSettings loads a chosen task's run-as text and history, and SaveTemplateManager writes a
' default metadata format template.
Imports System.Xml
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.TaskBase

Namespace TaskTree
Partial Public Class MainForm
    Inherits Form

#Region "TaskOperations"

    '''<summary>
    ''' Reload saved tasks
    '''</summary>
    Private Sub ReloadTaskTree()
        ' Counts the categories read so far; it drives the progress percentage at the step after
        ' each category.
        Dim count As Integer = 0
        ' Sets the process-wide current directory, so any relative path resolved later in this
        ' process points into the working directory.
        System.Environment.CurrentDirectory = AppPaths.WorkingDirectory()
        ProcessStatusUpdater.CreateDialog(False)
        Me.Refresh()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Try
            ' Everything a previous load put on screen is cleared first, so calling this again
            ' never doubles the rows.
            GridHelper.ClearUserInterface(TaskTreeGridView)
            ClearTaskTree()
            InitializeCustomizations()
            ResetLayout()
            ClearTaskHistory()
            GridHelper.RefreshGrid(TaskHistoryGridView)
            GridHelper.RefreshGrid(TaskTreeGridView)
            GridHelper.ClearUserInterface(TaskTreeGridView)
            ' The path is joined by plain concatenation, so it only resolves when the folder value
            ' ends with a separator or the file name begins with one.
            Dim path As String = AppPaths.GlobalTaskFolder() & ResourceStrings.TaskMappingFileName()

            ' A missing mapping file is not an error: no category rows are made and only the
            ' unassigned row below is added.
            If IO.File.Exists(path) Then
                Using reader As New XmlTextReader(path)
                    ' With no resolver the reader does not fetch external entities or DTDs that
                    ' the mapping file refers to.
                    reader.XmlResolver = Nothing
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(reader)
                    ' GetElementsByTagName matches at any depth, so every element with this tag
                    ' becomes one category row, in document order.
                    Dim taskNodes As XmlNodeList = xmlDoc.GetElementsByTagName(ResourceStrings.TasksElement())
                    If Not taskNodes Is Nothing Then
                        Dim taskCount As Integer = taskNodes.Count
                        ProcessStatusUpdater.UpdateProcessState(ResourceStrings.LoadTaskName())
                        For Each taskElement As XmlElement In taskNodes
                            Dim items As New List(Of String)
                            ' A category element lacking either attribute throws here; the outer
                            ' Catch then ends the whole load and the unassigned row below is never
                            ' added.
                            Dim value As String = taskElement.Attributes(ResourceStrings.NameAttribute()).Value
                            Dim taskCategoryName As String = taskElement.Attributes(ResourceStrings.TaskCategoryAttribute()).Value
                            ' Each child is cast to XmlElement, so only elements may sit inside a
                            ' category; a comment or text node there throws.
                            For Each element As XmlElement In taskElement.ChildNodes
                                Dim itemName As String = element.InnerText
                                items.Add(itemName)
                            Next
                            count += 1
                            ' VB's / on integers gives a Double: with 3 categories, after the
                            ' second count is 2 and the bar shows 2/3*100, about 66.7.
                            ProcessStatusUpdater.UpdateProcessState(ResourceStrings.LoadTaskName(), (count / taskCount) * 100)
                            ' Passes the item list with the name and category; LoadChildTasks
                            ' later reads a category row's Tag back as a List(Of String) of task
                            ' names.
                            AddTaskRow(value, taskCategoryName, items)
                        Next
                    End If
                End Using
            End If

            ' Added even when no mapping file exists; LoadChildTasks treats a row whose Tag is
            ' Nothing as holding every task that no category names.
            AddTaskRow(ResourceStrings.UnAssignedTasks(), "", Nothing)
            LoadTaskCategories()
        Catch ex As Exception
            ' Only the message is logged, and the Finally still resets the commands, cursor and
            ' progress.
            Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadExceptionMessage(), ex.Message)
        Finally
            DisableTaskCommands()
            SelectedTaskName = String.Empty
            GridHelper.RefreshGrid(TaskTreeGridView)
            ' Forced to 100 whether the load ended normally, early or empty, so the dialog always
            ' reaches its end.
            ProcessStatusUpdater.UpdateProcessState(ResourceStrings.LoadTaskName(), 100)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TaskTreeGridView.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Expands one category row in the tree by adding a child row for each of its tasks, or, for
    ''' the unassigned row, for each task no category lists.
    ''' </summary>
    Private Sub LoadChildTasks(selectedRow As TaskTreeRow)
        Dim categoryName As String = String.Empty
        ProcessStatusUpdaterWithCancel.CreateDialog(True)
        ' Task rows built by AddTaskRow carry a bitmap tagged True, so the body runs only for
        ' category rows; a bitmap with no Tag counts as False.
        If Not CBool(DirectCast(selectedRow.Cells(ResourceStrings.SettingsColumn()).Value, Bitmap).Tag) Then
            GridHelper.ClearUserInterface(TaskTreeGridView)
            categoryName = CStr(selectedRow.Cells(ResourceStrings.TaskNameColumn()).Value)
            Try
                ' A list in the Tag means a named category; a Tag of Nothing means the unassigned
                ' row, handled in the Else branch.
                If Not selectedRow.Tag Is Nothing Then
                    Dim TaskCategoryItems As List(Of String) = DirectCast(selectedRow.Tag, List(Of String))
                    If IO.Directory.Exists(AppPaths.TaskFolder()) Then
                        Dim directories() As String = IO.Directory.GetDirectories(AppPaths.TaskFolder())
                        Dim count As Integer = 0
                        ' The total is the count of names in the category, not of folders found:
                        ' with 5 names and only 4 matching folders the bar peaks at 80 until the
                        ' Finally sets 100.
                        Dim total As Integer = TaskCategoryItems.LongCount()

                        ' Process files for the whole category are loaded in one call, and only
                        ' while activeProcessNames is empty and IsTaskProcessRunning returns
                        ' False.
                        If activeProcessNames.Count = 0 AndAlso Not IsTaskProcessRunning() Then
                            LoadProcessFiles(TaskCategoryItems)
                        End If

                        For Each taskDirectory As String In directories
                            Try
                                ' Takes the text after the last separator: a folder path ending in
                                ' a folder named Daily gives Daily; with no separator LastIndexOf
                                ' is -1, so the whole string is kept.
                                Dim taskName As String = taskDirectory.Substring(taskDirectory.LastIndexOf(ResourceStrings.PathSeparator()) + 1)
                                Dim result As String = String.Empty
                                ' A folder is shown only if the category names it and its task
                                ' file exists; any other folder is skipped and not counted.
                                If TaskCategoryItems.Contains(taskName) AndAlso System.IO.File.Exists(GetTaskFilePath(taskName)) Then
                                    result = ResourceStrings.NotStarted()
                                    count += 1

                                    ' Both dialogs get the same percentage so whichever one is
                                    ' visible stays in step.
                                    ProcessStatusUpdaterWithCancel.UpdateProcessState(ResourceStrings.ShowProgress() & categoryName & ResourceStrings.ProgressSuffix(), (count / total) * 100)
                                    ProcessStatusUpdater.UpdateProcessState(ResourceStrings.Progress() & categoryName & ResourceStrings.ProgressSuffix(), (count / total) * 100)
                                    ' The same not-started text goes to LoadTaskInfo and into the
                                    ' row's TaskKey as its status.
                                    AddTaskRow(LoadTaskInfo(taskName, result), result, selectedRow)
                                End If

                                ' Cancellation is checked after every folder, shown or skipped;
                                ' rows already added stay in the tree.
                                If ProcessStatusUpdaterWithCancel.IsCancellationRequested() Then
                                    Exit For
                                End If
                            Catch ex As Exception
                                ' One failing folder is logged with its path and the loop goes on
                                ' to the next.
                                Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadExceptionMessage(), taskDirectory, ex.Message)
                            End Try
                        Next
                    End If
                Else
                    ' Gathers the task names of every category, so the loop below can pick out the
                    ' folders no category claims.
                    Dim tasksList As New List(Of String)
                    Dim path As String = AppPaths.GlobalTaskFolder() & ResourceStrings.TaskMappingFileName()
                    If IO.File.Exists(path) Then
                        Using reader As New XmlTextReader(path)
                            reader.XmlResolver = Nothing
                            Dim xmlDoc As New XmlDocument
                            xmlDoc.Load(reader)
                            Dim taskNodes As XmlNodeList = xmlDoc.GetElementsByTagName(ResourceStrings.TasksElement())
                            If Not taskNodes Is Nothing Then
                                For Each taskElement As XmlElement In taskNodes
                                    For Each element As XmlElement In taskElement.ChildNodes
                                        Dim itemName As String = element.InnerText
                                        tasksList.Add(itemName)
                                    Next
                                Next
                            End If
                        End Using
                    End If

                    If IO.Directory.Exists(AppPaths.TaskFolder()) Then
                        Dim directories() As String = IO.Directory.GetDirectories(AppPaths.TaskFolder())
                        Dim count As Integer = 0
                        ' Folders whose names no category assigns: 10 folders with 4 of them
                        ' assigned gives 6. Only such folders are shown, so the count never
                        ' passes this total, and a total of zero means no row is divided.
                        Dim total As Integer = directories.LongCount(Function(d) Not tasksList.Contains(d.Substring(d.LastIndexOf(ResourceStrings.PathSeparator()) + 1)))

                        For Each taskDirectory As String In directories
                            Try
                                Dim taskName As String = taskDirectory.Substring(taskDirectory.LastIndexOf(ResourceStrings.PathSeparator()) + 1)
                                Dim result As String = String.Empty
                                If Not tasksList.Contains(taskName) AndAlso System.IO.File.Exists(GetTaskFilePath(taskName)) Then
                                    ' Unlike the category branch, process files are loaded one
                                    ' task at a time here, under the same two conditions.
                                    If activeProcessNames.Count = 0 AndAlso Not IsTaskProcessRunning() Then
                                        LoadProcessFile(taskName)
                                    End If
                                    result = ResourceStrings.NotStarted()
                                    count += 1

                                    ProcessStatusUpdaterWithCancel.UpdateProcessState(ResourceStrings.ShowProgress() & categoryName & ResourceStrings.ProgressSuffix(), (count / total) * 100)
                                    ProcessStatusUpdater.UpdateProcessState(ResourceStrings.Progress() & categoryName & ResourceStrings.ProgressSuffix(), (count / total) * 100)
                                    AddTaskRow(LoadTaskInfo(taskName, result), result, selectedRow)
                                End If

                                If ProcessStatusUpdaterWithCancel.IsCancellationRequested() Then
                                    Exit For
                                End If
                            Catch ex As Exception
                                Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadExceptionMessage(), taskDirectory, ex.Message)
                            End Try
                        Next
                    End If
                End If
            Catch ex As Exception
                ' Catches failures outside the per-folder handlers, such as reading the mapping
                ' file or listing the task folder.
                Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadExceptionMessage(), ex.Message)
            Finally
                DisableTaskCommands()
                SelectedTaskName = String.Empty
                GridHelper.RefreshGrid(TaskTreeGridView)
                ' Both dialogs end at 100 even after a cancel or an error, using the category name
                ' read before the Try.
                ProcessStatusUpdaterWithCancel.UpdateProcessState(ResourceStrings.ShowProgress() & categoryName & ResourceStrings.ProgressSuffix(), 100)
                ProcessStatusUpdater.UpdateProcessState(ResourceStrings.Progress() & categoryName & ResourceStrings.ProgressSuffix(), 100)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                TaskTreeGridView.Refresh()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds one task row, marks it as a task row, and places it under selectedRow or at the top
    ''' of the tree.
    ''' </summary>
    Private Function AddTaskRow(info As TaskInfo, result As String, Optional selectedRow As TaskTreeRow = Nothing) As TaskTreeRow
        Dim row As New TaskTreeRow
        Dim TaskCellStyle As New DataGridViewCellStyle
        ' A task with an empty or blank type is drawn italic in light gray, and its TaskType is
        ' replaced with the not-assigned text before the cells are made.
        If String.IsNullOrWhiteSpace(info.TaskType) Then
            ' 8.25 point italic in the resource font, with character set 0.
            TaskCellStyle.Font = New Font(ResourceStrings.FontName(), 8.25F, FontStyle.Italic, GraphicsUnit.Point, CType(0, Byte))
            TaskCellStyle.ForeColor = Color.LightGray
            info.TaskType = ResourceStrings.NotAssigned()
        End If

        ' Both branches build identical cells and tags; they differ only in whether the row
        ' becomes a child of selectedRow or a top-level node.
        If Not selectedRow Is Nothing Then
            Dim settingsImage As New Bitmap(My.Resources.Settings, New Size(16, 16))
            settingsImage.MakeTransparent()
            ' This True tag is what LoadChildTasks checks to refuse to expand a task row.
            settingsImage.Tag = True
            row.CreateCells(TaskTreeGridView, info.TaskName, info.TaskType, info.Source, info.Destination, info.LastRunTime, info.LastRunStatus, settingsImage)
            ' The TaskKey pairs the task name with the status text passed in, and is kept as the
            ' row's Tag.
            Dim taskgridViewCellData As New TaskKey(info.TaskName, result)
            row.Tag = taskgridViewCellData
            selectedRow.Nodes.Add(row)
        Else
            Dim settingsImage As New Bitmap(My.Resources.Settings, New Size(16, 16))
            settingsImage.MakeTransparent()
            settingsImage.Tag = True
            row.CreateCells(TaskTreeGridView, info.TaskName, info.TaskType, info.Source, info.Destination, info.LastRunTime, info.LastRunStatus, settingsImage)
            Dim taskgridViewCellData As New TaskKey(info.TaskName, result)
            row.Tag = taskgridViewCellData
            TaskTreeGridView.Nodes.Add(row)
        End If

        ' Every row gets this style on the type column; for typed tasks it is an empty style, so
        ' the grid's defaults show through.
        row.Cells(ResourceStrings.TypeColumn()).Style = TaskCellStyle
        ' Callers in this file ignore the returned row.
        Return row
    End Function
    ''' <summary>
    ''' Replaces the tree with the tasks of the category chosen in cbTaskListCategory, shown as
    ''' top-level rows.
    ''' </summary>
    Private Sub LoadCategoryTasks()
        Dim TaskCategoryItems As New List(Of String)
        Me.Refresh()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            GridHelper.ClearUserInterface(TaskTreeGridView)
            ClearTaskTree()
            InitializeCustomizations()
            ResetLayout()
            ClearTaskHistory()
            GridHelper.RefreshGrid(TaskHistoryGridView)
            GridHelper.RefreshGrid(TaskTreeGridView)
            GridHelper.ClearUserInterface(TaskTreeGridView)

            ' With nothing selected this is Nothing, and reading its Name below throws into the
            ' outer Catch.
            Dim taskCategoryDetails As CategoryItem = DirectCast(cbTaskListCategory.SelectedItem, CategoryItem)
            Dim path As String = AppPaths.GlobalTaskFolder() & ResourceStrings.TaskMappingFileName()
            If IO.File.Exists(path) Then
                Using reader As New XmlTextReader(path)
                    reader.XmlResolver = Nothing
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(reader)
                    Dim taskNodes As XmlNodeList = xmlDoc.GetElementsByTagName(ResourceStrings.TasksElement())
                    If Not taskNodes Is Nothing Then
                        For Each taskElement As XmlElement In taskNodes
                            ' Every category element with this name adds its items, so two entries
                            ' with the same name merge their task lists.
                            If taskElement.Attributes(ResourceStrings.NameAttribute()).Value = taskCategoryDetails.Name Then
                                For Each element As XmlElement In taskElement.ChildNodes
                                    Dim itemName As String = element.InnerText
                                    TaskCategoryItems.Add(itemName)
                                Next
                            End If
                        Next
                    End If
                End Using
            End If

            If IO.Directory.Exists(AppPaths.TaskFolder()) Then
                Dim directories() As String = IO.Directory.GetDirectories(AppPaths.TaskFolder())
                Dim count As Integer = 0
                ProcessStatusUpdater.UpdateProcessState(ResourceStrings.ProcessTasks())
                ' As in LoadChildTasks, the total counts names in the category, not folders that
                ' match.
                Dim total As Integer = TaskCategoryItems.LongCount()

                If activeProcessNames.Count = 0 AndAlso Not IsTaskProcessRunning() Then
                    LoadProcessFiles(TaskCategoryItems)
                End If

                For Each taskDirectory As String In directories
                    Try
                        Dim taskName As String = taskDirectory.Substring(taskDirectory.LastIndexOf(ResourceStrings.PathSeparator()) + 1)
                        Dim result As String = String.Empty

                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        If TaskCategoryItems.Contains(taskName) AndAlso System.IO.File.Exists(GetTaskFilePath(taskName)) Then
                            result = ResourceStrings.NotStarted()
                            count += 1
                            ProcessStatusUpdater.UpdateProcessState(ResourceStrings.ProcessTasks(), (count / total) * 100)
                            ' Nothing as the parent makes each task a top-level row rather than a
                            ' child.
                            AddTaskRow(LoadTaskInfo(taskName, result), result, Nothing)
                        End If

                    Catch ex As Exception
                        Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadCategoryExceptionMessage(), taskDirectory, ex.Message)
                    End Try
                Next
            End If
        Catch ex As Exception
            Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadCategoryExceptionMessage(), ex.Message)
        Finally
            ' The menu state is recomputed here, where the other loaders only disable the task
            ' commands.
            UpdateTaskMenuState()
            SelectedTaskName = String.Empty
            GridHelper.RefreshGrid(TaskTreeGridView)
            ProcessStatusUpdater.UpdateProcessState(ResourceStrings.ProcessTasks(), 100)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TaskTreeGridView.Refresh()
        End Try
    End Sub

#End Region


#Region "TaskHistoryOperations"
    ''' <summary>
    ''' Load the settings and the history of the selected task
    ''' </summary>
    ''' <param name="selectedTask">Selected Task Name</param>
    Private Sub OpenTaskSettings(selectedTask As String, taskFolder As String, Optional ByVal loadSettings As Boolean = True, Optional loadHistory As Boolean = True)
        ' An empty task name makes the whole call do nothing.
        If selectedTask <> String.Empty Then
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                OnProcessStatusUpdate(ResourceStrings.LoadTasksStatus() & NameFormatter.GetText(selectedTask) & ResourceStrings.ProgressSuffix())
                ProcessStatusUpdater.CreateDialog(False)
                If loadSettings Then
                    ' The task name is passed as both of the first two arguments, with the folder
                    ' given by the caller.
                    Dim settings As TaskSettings = TaskSettings.Load(selectedTask, selectedTask, taskFolder)
                    If Not settings Is Nothing Then
                        ' RunAsAccount changes only when settings load; otherwise the previous
                        ' text stays.
                        RunAsAccount = BuildCredentialsText(settings)
                    End If
                End If

                If loadHistory Then
                    ' The task's process file is loaded before its history rows are read.
                    LoadProcessFile(selectedTask)
                    LoadTaskHistory(selectedTask)
                End If

                ' When settings are not loaded, the usage display is refreshed on its own.
                If Not loadSettings Then
                    UpdateUsageDisplay()
                End If
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.OpenTaskExceptionMessage(), ex.Message)
            Finally
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                ' The status line returns to ready even after an error.
                OnProcessStatusUpdate(ResourceStrings.ReadyStatus())
                Me.Refresh()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Show Task history in TaskHistory Grid View
    ''' </summary>
    ''' <param name="selectedTask">Selected Task Name</param>
    Private Sub LoadTaskHistory(selectedTask As String)
        Dim TaskstartTimeHour As DateTime = DateTime.MinValue
        Dim TaskEndTimeHour As DateTime = DateTime.MinValue
        Dim TaskDuration As New TimeSpan
        Dim historyStatus As String = ""
        Dim currentUser As String = ""

        Try
            ClearTaskHistory()
            ProcessStatusUpdater.UpdateProcessState(ResourceStrings.LoadHistoryStatus())
            ' The history must be loaded for this task before the table is read below.
            LicenseChecker.LoadHistory(selectedTask)

            Dim itemCount As Integer
            Dim subitemCount As Integer
            ' Calls, by late binding, the method named by SelectMethodName on the history table
            ' with a filter built from the task name and a sort order, and expects an array of
            ' DataRow back.
            Dim dr() As DataRow = CallByName(LicenseChecker.GetHistoryTable(), ResourceStrings.SelectMethodName(), CallType.Get, ResourceStrings.TaskNameFilter() & NameFormatter.GetText(selectedTask), ResourceStrings.HistorySortOrder())
            TotalNoOfTasksIterated = 0
            ' Resets the shared counters: none iterated yet, and the total is the number of
            ' matching history rows.
            totalNoOfTasks = dr.Length

            itemCount = 0
            subitemCount = dr.Length
            For Each r As DataRow In dr
                Dim taskgrid As New DataGridViewRow
                TaskstartTimeHour = CDate(r(ResourceStrings.StartTimeColumn()))
                TaskEndTimeHour = CDate(r(ResourceStrings.EndTimeColumn()))
                TaskDuration = TaskEndTimeHour.Subtract(TaskstartTimeHour)
                ' IIf evaluates both branches, so the status column is read even for launched
                ' runs; manual runs show their stored status, the rest show the launched text.
                historyStatus = CStr(IIf(CBool(r(ResourceStrings.ManualTaskColumn())), r(ResourceStrings.TaskStatusColumn()), ResourceStrings.LaunchedStatus()))
                ' A DBNull process name becomes an empty string so the cell never holds DBNull.
                currentUser = CStr(IIf(r(ResourceStrings.ProcessNameColumn()) IsNot DBNull.Value, r(ResourceStrings.ProcessNameColumn()), ""))
                ' The duration is end minus start: a run from 10:00 to 10:45 gives a 45 minute
                ' TimeSpan for the readable text.
                taskgrid.CreateCells(TaskHistoryGridView, TaskstartTimeHour, TaskEndTimeHour, AppPaths.GetReadableTimeDuration(TaskDuration), historyStatus, r(ResourceStrings.ManualTaskColumn()), currentUser)
                ' The Tag holds the full path of the run's history file in the history folder.
                taskgrid.Tag = IO.Path.Combine(AppPaths.GetTaskHistoryFolder(), r(ResourceStrings.FileNameColumn()).ToString())
                itemCount += 1
                ' With no rows the loop never runs, so subitemCount of 0 is never divided by.
                ProcessStatusUpdater.UpdateProcessState(ResourceStrings.LoadHistoryStatus(), (itemCount / subitemCount) * 100)

                ' From another thread the row is added through the helper's invoke; on the UI
                ' thread it is added directly.
                If TaskHistoryGridView.InvokeRequired Then
                    GridHelper.AddRowInvoke(TaskHistoryGridView, taskgrid)
                Else
                    TaskHistoryGridView.Rows.Add(taskgrid)
                End If
            Next
        Catch ex As Exception
            Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.TaskLoadHistoryExceptionMessage(), ex.Message)
        Finally
            If TaskHistoryGridView.Rows.Count > 0 Then
                ' The first row is selected even when loading stopped on an error partway through.
                TaskHistoryGridView.Rows(0).Selected = True
            End If
            TaskHistoryGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            GridHelper.DoWindowsEvents(IntPtr.Zero)
        End Try
    End Sub
#End Region

#Region "GlobalTaskSettingsConfiguration"

    ''' <summary>
    ''' Build the run-as account text of the task
    ''' </summary>
    Private Function BuildCredentialsText(ByVal currentTaskSettings As TaskSettings) As String
        ' Both branches give a prefix, the source site's domain user name and a closing brace;
        ' SaveCredentials picks the task runtime prefix over the process user prefix.
        Dim currentUserName As String = String.Empty
        Try
            If currentTaskSettings.SourceSite.SaveCredentials Then
                currentUserName &= ResourceStrings.CurrentTaskRunTimeUser() & currentTaskSettings.SourceSite.DomainUserName & ResourceStrings.ClosingBrace()
            Else
                currentUserName &= ResourceStrings.CurrentProcessUser() & currentTaskSettings.SourceSite.DomainUserName & ResourceStrings.ClosingBrace()
            End If
        Catch ex As Exception
            ' Any failure, such as a missing source site, yields an empty string after logging.
            currentUserName = String.Empty
            Logger.GetInstance().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.GetCurrentUserErrorMessage(), ex.Message)
        End Try
        Return currentUserName
    End Function
#End Region

    ''' <summary>
    ''' Writes a TemplateManager holding one default format per column type to the metadata template
    ''' file as XML.
    ''' </summary>
    Private Sub SaveTemplateManager()
        Try
            Dim serializer1 As System.Xml.Serialization.XmlSerializer
            Dim Metadatastreamwriter1 As System.IO.StreamWriter
            Dim template As New TemplateManager

            ' Dictionary.Add throws on a duplicate key, so two equal type names would abort the
            ' save before any file is written.
            Dim lookup As New Dictionary(Of String, String)
            lookup.Add(ResourceStrings.StringType(), ResourceStrings.StringFormat())
            lookup.Add(ResourceStrings.IntegerType(), ResourceStrings.IntegerFormat())
            lookup.Add(ResourceStrings.ByteType(), ResourceStrings.ByteFormat())
            lookup.Add(ResourceStrings.Int32Type(), ResourceStrings.Int32Format())
            lookup.Add(ResourceStrings.HtmlType(), ResourceStrings.HtmlFormat())
            lookup.Add(ResourceStrings.DateTimeType(), ResourceStrings.DateTimeFormat())
            lookup.Add(ResourceStrings.UserType(), ResourceStrings.UserFormat())
            lookup.Add(ResourceStrings.UrlType(), ResourceStrings.UrlFormat())
            lookup.Add(ResourceStrings.ImageType(), ResourceStrings.ImageFormat())
            lookup.Add(ResourceStrings.FileType(), ResourceStrings.FileFormat())
            lookup.Add(ResourceStrings.PdfType(), ResourceStrings.PdfFormat())
            lookup.Add(ResourceStrings.PptType(), ResourceStrings.PptFormat())
            lookup.Add(ResourceStrings.DocType(), ResourceStrings.DocFormat())
            lookup.Add(ResourceStrings.ExeType(), ResourceStrings.ExeFormat())
            lookup.Add(ResourceStrings.VerifyColumnType(), ResourceStrings.VerifyColumnFormat())

            ' Each pair becomes one MetadataFormats entry of column type and default format.
            For Each kvp In lookup
                template.MetadataTypeCustomization.Add(New MetadataFormats With {.columnType = kvp.Key, .defaultFormat = kvp.Value})
            Next

            ' CreateDirectory also makes any missing parent folders.
            If Not IO.Directory.Exists(AppPaths.ApplicationPath() & ResourceStrings.TemplatesFolder()) Then
                IO.Directory.CreateDirectory(AppPaths.ApplicationPath() & ResourceStrings.TemplatesFolder())
            End If
            serializer1 = New System.Xml.Serialization.XmlSerializer(GetType(TemplateManager))
            ' The StreamWriter replaces any existing template file.
            Metadatastreamwriter1 = New System.IO.StreamWriter(AppPaths.ApplicationPath() & ResourceStrings.MetadataTemplatesFilePath())
            ' The writer is closed even when serialization throws; that error then reaches the
            ' outer Catch and is logged.
            Try
                serializer1.Serialize(Metadatastreamwriter1, template)
                Metadatastreamwriter1.Flush()
            Finally
                Metadatastreamwriter1.Close()
            End Try
        Catch ex As Exception
            Logger.GetInstance().WriteToLog(ResourceStrings.TemplateLogSource(), ResourceStrings.TaskMetadataTemplateExceptionMessage(), ResourceStrings.MetadataTemplateName(), ex.Message)
        End Try
    End Sub

End Class
End Namespace
