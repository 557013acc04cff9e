' Wizard page that chooses how job tasks are sourced, loads task rows from an OLE DB database in a
' tasks folder, and writes the page's choices back into the shared WizardContext. UpdateView
' resolves the tasks folder and the library paths, copies options into the radios and checkbox,
' and starts a background load when the job task table is empty. The completion handler then runs
' LoadMetadataTasks and LoadSourceTasks. LoadMetadataTasks matches each metadata row against
' tables from FillTaskSourceTable and FillTaskDetailsTable and uses GetTaskDuration to build
' duration text. Update copies the controls back, DoesPageContainValidData refuses to advance
' while no job task rows exist, and tasksFolder must be set by UpdateView before any loader runs
' because every connection string is built from it.
Imports System.Text
Imports App.Wizard

Namespace App.Credentials
    Partial Friend Class ImportSourcePage2
        ''' <summary>
        ''' Set to True in backgroundTask_Starting and back to False in backgroundTask_Completed.
        ''' </summary>
        Private isTaskRunning As Boolean = False
        ''' <summary>
        ''' Wizard state shared with the other pages; this page reads options and task tables from
        ''' it and writes choices and loaded rows back into it.
        ''' </summary>
        Private ReadOnly currentWizard As SourceModels.WizardContext
        ''' <summary>
        ''' Folder holding the task database; every loader places it between ConnectionStringStart
        ''' and ConnectionStringEnd, and it is passed to the task editor dialogs. It stays Nothing
        ''' until UpdateView runs.
        ''' </summary>
        Private tasksFolder As String

        ''' <summary>
        ''' Keeps the wizard context passed in; the page holds that reference and never creates a
        ''' context of its own.
        ''' </summary>
        Friend Sub New(ByVal pCurrentWizard As SourceModels.WizardContext)
            MyBase.New()
            currentWizard = pCurrentWizard
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Refreshes the page from the wizard context each time it is shown. It picks the tasks
        ''' folder, derives the library and downloaded-tasks file paths from it, mirrors options
        ''' into the controls, and queues a task load only when no job task rows exist yet.
        ''' </summary>
        Public Overrides Sub UpdateView()
            MyBase.UpdateView()
            ' When a job is being restored, the folder is the toolkit application path plus the
            ' tasks folder name; otherwise it is the document's TasksFolderPath. Both branches
            ' derive the two file paths the same way, by appending a file name to the folder.
            If currentWizard.P_IsJobRestoring = True Then
                tasksFolder = String.Concat(pvcJobFolder.P_ToolkitSettings.ApplicationPath, Strings2.TasksFolderName())
                currentWizard.JobTaskSettings.P_JobTasksLibrary = String.Concat(tasksFolder, Strings2.TasksLibraryFileName())
                currentWizard.JobTaskSettings.P_JobDownloadedTasksFile = String.Concat(tasksFolder, Strings2.DownloadedTasksFileName())
            Else
                ' The context is cast to DocumentWithMacro here and in the loaders, so a context
                ' of any other type raises InvalidCastException.
                tasksFolder = CType(currentWizard, ApplicationHost.DocumentWithMacro).TasksFolderPath
                currentWizard.JobTaskSettings.P_JobTasksLibrary = String.Concat(tasksFolder, Strings2.TasksLibraryFileName())
                currentWizard.JobTaskSettings.P_JobDownloadedTasksFile = String.Concat(tasksFolder, Strings2.DownloadedTasksFileName())
            End If

            If CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType() = Strings2.NamedJobTaskType() Then
                Dim pJobName As String = currentWizard.JobInfo.PJobName
            End If

            ' Each radio receives the negation of its stored option, so an option that is True
            ' leaves that radio unchecked.
            EditRadio.Checked = Not currentWizard.JobOptions.P_IsTaskConfiguredIndividually
            SecondaryOptionRadio.Checked = Not currentWizard.JobOptions.P_RepetitionPattern

            ' The load is queued only when the job task table is empty, so returning to the page
            ' keeps rows already loaded or edited. The message ID routes the completion in
            ' backgroundTask_Completed.
            If currentWizard.JobTaskSettings.P_JobTaskData.Rows.Count = 0 Then
                backgroundTask.Start(Me, Strings2.LoadTasksMessageId(), Nothing)
            End If

            ' The checkbox mirrors P_CreateTaskHistory; Update writes it back through
            ' SetCreateTaskHistory.
            If currentWizard.JobOptions.P_CreateTaskHistory Then
                ConfirmCheckBox.Checked = True
            Else
                ConfirmCheckBox.Checked = False
            End If
            ' Marks the page as modified on every display, even when no value changed.
            P_IsPageModified = True
        End Sub

        ''' <summary>
        ''' Copies the page's controls into the wizard options. It does not touch the task tables,
        ''' which the loaders and the editor dialogs fill.
        ''' </summary>
        Public Overrides Sub Update()
            MyBase.Update()
            ' P_UseSourceLists follows AddRadio, and the repetition pattern follows
            ' PrimaryOptionRadio.
            currentWizard.JobOptions.P_UseSourceLists = AddRadio.Checked
            currentWizard.JobOptions.SetRepetitionPattern(PrimaryOptionRadio.Checked)

            If ConfirmCheckBox.Checked Then
                currentWizard.JobOptions.SetCreateTaskHistory(True)
            Else
                currentWizard.JobOptions.SetCreateTaskHistory(False)
            End If
        End Sub

        ''' <summary>
        ''' Starts a validation load, then decides validity only from the job task row count. Zero
        ''' rows shows an information message chosen by AddRadio and returns False; any rows return
        ''' True.
        ''' </summary>
        Public Overrides Function DoesPageContainValidData() As Boolean
            ' The ValidateTasksMessageId completion reloads tables under the rules in
            ' backgroundTask_Completed.
            backgroundTask.Start(Me, Strings2.ValidateTasksMessageId(), Nothing)

            If currentWizard.JobTaskSettings.P_JobTaskData.Rows.Count = 0 Then
                ' With AddRadio checked the message refers to source tasks, otherwise to metadata
                ' tasks.
                If (AddRadio.Checked = True) Then
                    MessageBox.Show(Strings2.NoSourceTasksMessage(), Strings2.ValidationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(Strings2.NoMetadataTasksMessage(), Strings2.ValidationCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' One handler serves all four radios. Each change enables only the button that matches its
        ''' checked radio and marks the page modified. A change to SecondaryOptionRadio or
        ''' PrimaryOptionRadio recomputes the button states from AddRadio and EditRadio as they
        ''' stand.
        ''' </summary>
        Private Sub OptionRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddRadio.CheckedChanged, EditRadio.CheckedChanged, SecondaryOptionRadio.CheckedChanged, PrimaryOptionRadio.CheckedChanged
            AddButton.Enabled = AddRadio.Checked
            EditButton.Enabled = EditRadio.Checked
            P_IsPageModified = True
        End Sub

        ''' <summary>
        ''' Opens the task editor with True as the last argument and the source field text for the
        ''' toolkit's task type. The dialog is modal, so the page is flagged as modified only after
        ''' it closes.
        ''' </summary>
        Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
            Dim lIPJobFieldsInformation As Dialogs.TaskEditorDialog
            Dim lFieldsText As String = String.Empty
            ' Either single-level type name picks the single-level field text; any other type
            ' picks the multi-level text. The type here comes from the toolkit settings, while the
            ' loaders read it from the document's GetTaskType.
            If pvcJobFolder.P_ToolkitSettings.TaskType = Strings2.SingleLevelTaskType() Or pvcJobFolder.P_ToolkitSettings.TaskType = Strings2.SingleLevelTaskTypeAlternate() Then
                lFieldsText = Strings2.SourceFieldsSingleLevel()
            Else
                lFieldsText = Strings2.SourceFieldsMultiLevel()
            End If
            lIPJobFieldsInformation = New Dialogs.TaskEditorDialog(pvcJobFolder.P_ToolkitSettings.TaskType, tasksFolder, currentWizard, lFieldsText, True)

            lIPJobFieldsInformation.ShowDialog()
            ' Disposed as soon as ShowDialog returns, because a WinForms form shown modally is
            ' hidden rather than disposed when it closes.
            lIPJobFieldsInformation.Dispose()
            P_IsPageModified = True
        End Sub

        ''' <summary>
        ''' Same flow as AddButton_Click, but with metadata field text and False as the last
        ''' argument of the dialog constructor.
        ''' </summary>
        Private Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButton.Click
            Dim lIPJobFieldsInformation As Dialogs.TaskEditorDialog
            Dim lFieldsText As String = String.Empty
            If pvcJobFolder.P_ToolkitSettings.TaskType = Strings2.SingleLevelTaskType() Or pvcJobFolder.P_ToolkitSettings.TaskType = Strings2.SingleLevelTaskTypeAlternate() Then
                lFieldsText = Strings2.MetadataFieldsSingleLevel()
            Else
                lFieldsText = Strings2.MetadataFieldsMultiLevel()
            End If
            lIPJobFieldsInformation = New Dialogs.TaskEditorDialog(pvcJobFolder.P_ToolkitSettings.TaskType, tasksFolder, currentWizard, lFieldsText, False)

            lIPJobFieldsInformation.ShowDialog()
            lIPJobFieldsInformation.Dispose()
            P_IsPageModified = True
        End Sub

        ''' <summary>
        ''' Runs page work through WizardViews.BackgroundTask on a new thread. WithEvents lets the
        ''' Handles clauses below receive its starting and completion events.
        ''' </summary>
        Private WithEvents backgroundTask As New WizardViews.BackgroundTask(False, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.NewThread)

        ''' <summary>
        ''' Dispatches on the message ID given at start. After a load request, metadata tasks are
        ''' always reloaded, and source tasks only when AddRadio is checked or the source table is
        ''' empty. After validation, metadata and source tasks are each reloaded when AddRadio is
        ''' checked or their own table is empty.
        ''' </summary>
        Private Sub backgroundTask_Completed(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles backgroundTask.BackgroundTaskCompleted
            isTaskRunning = False
            Select Case e.P_MessageID
                Case Strings2.LoadTasksMessageId()
                    LoadMetadataTasks()
                    If AddRadio.Checked Then
                        LoadSourceTasks()
                    Else
                        ' Example: with EditRadio checked and 12 source rows already present, the
                        ' source table is kept; with 0 rows it is reloaded.
                        If currentWizard.SourceTasks().GetTaskTable().Rows.Count = 0 Then
                            LoadSourceTasks()
                        End If
                    End If

                Case Strings2.ValidateTasksMessageId()
                    If AddRadio.Checked Then
                        LoadMetadataTasks()
                    Else
                        ' Checks the job task table rather than the source table, so job rows
                        ' already present are kept during validation unless AddRadio is checked.
                        If currentWizard.JobTaskSettings.P_JobTaskData.Rows.Count = 0 Then
                            LoadMetadataTasks()
                        End If
                    End If

                    If AddRadio.Checked Then
                        LoadSourceTasks()
                    Else
                        If currentWizard.SourceTasks().GetTaskTable().Rows.Count = 0 Then
                            LoadSourceTasks()
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Lets every start proceed by passing False to SetCancel, and records that a task is
        ''' running.
        ''' </summary>
        Private Sub backgroundTask_Starting(ByVal sender As Object, ByVal e As WizardViews.TaskStartingEventArgs) Handles backgroundTask.TaskStarting
            isTaskRunning = True
            e.SetCancel(False)
        End Sub

        ''' <summary>
        ''' Reads source task rows into a temporary table, clears the wizard's source tasks, and
        ''' re-adds one row per run of consecutive rows that share a grouping key. The key is the
        ''' property name for single-level types and the sub-property and property pair otherwise. A
        ''' failed query is logged and the method goes on with an empty table, so ClearTasks still
        ''' runs and the source tasks end up empty.
        ''' </summary>
        Private Sub LoadSourceTasks()
            Dim lDataAdapter As OleDb.OleDbDataAdapter
            Dim lResultDataTable As DataTable
            Dim lCurrentPropertyName As String
            Dim lSubCurrentPropertyName As String
            Dim lLastPropertyName As String
            Dim lSubPropertyName As String
            Try
                Dim lDuration As String
                Dim lDurationType As String
                ' Columns are declared before Fill so that result columns with these names are
                ' matched by name and held as strings.
                lResultDataTable = New DataTable()

                lResultDataTable.Columns.Add(New DataColumn(Strings2.IdColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.TaskNameColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.SubPropertyNameColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.PropertyNameColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.TaskCategoryColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.TaskOrderColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.DurationColumn(), GetType(String)))
                lResultDataTable.Columns.Add(New DataColumn(Strings2.DurationTypeColumn(), GetType(String)))

                Dim lConnectionString As New StringBuilder(Strings2.ConnectionStringStart())
                lConnectionString.Append(tasksFolder)
                lConnectionString.Append(Strings2.ConnectionStringEnd())

                Try
                    ' The adapter builds its own connection from the string, and Fill opens and
                    ' closes it, so no connection object is kept.
                    lDataAdapter = New OleDb.OleDbDataAdapter(Strings2.SelectSourceTasksQuery(), lConnectionString.ToString)
                    lDataAdapter.Fill(lResultDataTable)
                    lResultDataTable.AcceptChanges()
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.LoadSourceTasksLogTitle(), ex.Message)
                Finally
                    ' lDataAdapter is still Nothing if the constructor threw, so the check skips
                    ' disposing it.
                    If lDataAdapter IsNot Nothing Then
                        lDataAdapter.Dispose()
                        lDataAdapter = Nothing
                    End If
                End Try

                Try
                    ' Clearing first makes this a full reload; the loops below rebuild the
                    ' collection from the fresh table.
                    currentWizard.SourceTasks().ClearTasks()

                    ' Single-level types group by property name only and use the AddJobTaskRow
                    ' overload without a sub-property. The Return skips the multi-level loop, and
                    ' Finally still disposes the table.
                    If CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType() = Strings2.SingleLevelTaskType() Or CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType() = Strings2.SingleLevelTaskTypeAlternate() Then
                        For Each lResultDataRow As DataRow In lResultDataTable.Rows
                            Dim lResultAmount As Double = 0
                            Dim lCurrentOrder As Integer = 0

                            ' Only the first row of each run of equal property names is added.
                            ' Example: property names A, A, B, A add three rows (A, B, A), because
                            ' each row is compared only with the previous key, so a name that
                            ' reappears later starts a new run.
                            If lLastPropertyName <> lResultDataRow(Strings2.PropertyNameColumn()) Then
                                ' DBNull fields become empty strings. IIf evaluates both branches,
                                ' and here each branch only reads the same field.
                                lCurrentPropertyName = IIf(lResultDataRow(Strings2.PropertyNameColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.PropertyNameColumn()))
                                lDuration = IIf(lResultDataRow(Strings2.DurationColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.DurationColumn()))
                                lDurationType = IIf(lResultDataRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.DurationTypeColumn()))
                                ' Amount and order start at 0 and stay 0 when the field is DBNull
                                ' or TryParse fails; for example, an order of "x" leaves
                                ' lCurrentOrder at 0.
                                If lResultDataRow(Strings2.AmountColumn()) IsNot DBNull.Value Then
                                    Double.TryParse(lResultDataRow(Strings2.AmountColumn()), lResultAmount)
                                End If
                                If lResultDataRow(Strings2.TaskOrderColumn()) IsNot DBNull.Value Then
                                    Integer.TryParse(lResultDataRow(Strings2.TaskOrderColumn()), lCurrentOrder)
                                End If
                                currentWizard.SourceTasks().AddJobTaskRow(True, lResultDataRow(Strings2.TaskNameColumn()), lCurrentPropertyName, lResultAmount, lCurrentOrder, lDuration, lDurationType)
                            End If
                            ' The key changes only when a row is added, because
                            ' lCurrentPropertyName is assigned only inside the If.
                            lLastPropertyName = lCurrentPropertyName
                        Next
                        Return
                    End If

                    ' Multi-level types start a new run when either the sub-property or the
                    ' property differs from the previous key. Example: (x, A), (x, A), (y, A) adds
                    ' two rows. OrElse skips the property comparison once the sub-property already
                    ' differs.
                    For Each lResultDataRow As DataRow In lResultDataTable.Rows
                        Dim lResultAmount As Double = 0
                        Dim lCurrentOrder As Integer = 0
                        If lSubPropertyName <> lResultDataRow(Strings2.SubPropertyNameColumn()) OrElse lLastPropertyName <> lResultDataRow(Strings2.PropertyNameColumn()) Then
                            lSubCurrentPropertyName = IIf(lResultDataRow(Strings2.SubPropertyNameColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.SubPropertyNameColumn()))
                            lCurrentPropertyName = IIf(lResultDataRow(Strings2.PropertyNameColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.PropertyNameColumn()))
                            lDuration = IIf(lResultDataRow(Strings2.DurationColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.DurationColumn()))
                            lDurationType = IIf(lResultDataRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lResultDataRow(Strings2.DurationTypeColumn()))
                            If lResultDataRow(Strings2.AmountColumn()) IsNot DBNull.Value Then
                                Double.TryParse(lResultDataRow(Strings2.AmountColumn()), lResultAmount)
                            End If
                            If lResultDataRow(Strings2.TaskOrderColumn()) IsNot DBNull.Value Then
                                Integer.TryParse(lResultDataRow(Strings2.TaskOrderColumn()), lCurrentOrder)
                            End If
                            currentWizard.SourceTasks().AddJobTaskRow(True, lResultDataRow(Strings2.TaskNameColumn()), lSubCurrentPropertyName, lCurrentPropertyName, lResultAmount, lCurrentOrder, lDuration, lDurationType)
                        End If
                        ' Both keys are carried forward together, so the next row is compared with
                        ' the last added pair.
                        lSubPropertyName = lSubCurrentPropertyName
                        lLastPropertyName = lCurrentPropertyName
                    Next
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.LoadSourceTasksLogTitle(), ex.Message)
                End Try
            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.LoadSourceTasksLogTitle(), ex.Message)
            Finally
                ' Disposed in Finally, so the temporary table is released on normal exit, on the
                ' single-level Return and after any logged error.
                If lResultDataTable IsNot Nothing Then
                    lResultDataTable.Dispose()
                    lResultDataTable = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Builds job task rows for each metadata row of the job. It finds the matching task source
        ''' row, re-reads the task detail table, and takes the first detail row for the same task
        ''' and property or sub-property. It then builds duration text and type, using
        ''' GetTaskDuration's stored values when a record is found and the detail row's own duration
        ''' columns otherwise. Metadata rows without a source match get a placeholder row when their
        ''' key fields are present, and an error on one metadata row is logged before the loop moves
        ''' to the next.
        ''' </summary>
        Private Sub LoadMetadataTasks()
            Dim lTaskDetailsDataTable As DataTable
            Dim lResultTaskDataTable As DataTable
            Dim lSecondValue As Integer
            Dim lTimeText As String
            Dim lLastIsDateTime As Boolean
            Dim lResultMetadataDataTable As DataTable
            Dim lDetailRow As DataRow
            Dim lDetailRows As DataRow()
            Dim lSourceRows As DataRow()
            Dim lSourceRow As DataRow
            Dim lResultOrder As Integer
            ' lResultAmount, lValue and lSecondValue receive GetTaskDuration's three ByRef
            ' integers. lLastIsDateTime receives its flag, which is set True when a duration
            ' record was read and False when none matched or the query failed.
            Dim lResultAmount As Integer = 0
            Dim lValue As Integer = 0
            lSecondValue = 0
            lResultOrder = 0
            lTimeText = String.Empty
            lLastIsDateTime = False
            Try
                lResultMetadataDataTable = currentWizard.JobInfo.GetMetadataTable()
                ' Loads the task source table once for the whole method; FillTaskSourceTable
                ' assigns a new table to the ByRef variable even when its query fails.
                FillTaskSourceTable(lResultTaskDataTable)

                ' Nothing is added unless both tables exist and hold rows. Because And evaluates
                ' every operand, a Nothing table still reaches .Rows and ends in the outer Catch,
                ' which logs it.
                If Not lResultMetadataDataTable Is Nothing And lResultMetadataDataTable.Rows.Count > 0 And Not lResultTaskDataTable Is Nothing And lResultTaskDataTable.Rows.Count > 0 Then
                    Dim lDuration As String = String.Empty
                    Dim lDurationType As String = String.Empty

                    ' Single-level types match on property name alone and Return after their loop,
                    ' skipping the sub-property path.
                    If CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType() = Strings2.SingleLevelTaskType() Or CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType() = Strings2.SingleLevelTaskTypeAlternate() Then
                        For Each lResultMatadataDataRow As DataRow In lResultMetadataDataTable.Rows
                            lSourceRows = Nothing
                            lSourceRow = Nothing
                            Try
                                ' Only the first matching source row is used when several share
                                ' the property name.
                                lSourceRows = lResultTaskDataTable.Select(Strings2.PropertyNameFilterStart() & TextUtilities.FilterQuoter.Quote(lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn())))
                                If lSourceRows IsNot Nothing And lSourceRows.Length > 0 Then
                                    lSourceRow = lSourceRows(0)

                                    ' The detail table is queried again for every metadata row
                                    ' that has a source match.
                                    FillTaskDetailsTable(lTaskDetailsDataTable)
                                    lDetailRows = Nothing
                                    lDetailRow = Nothing
                                    If Not lTaskDetailsDataTable Is Nothing And lTaskDetailsDataTable.Rows.Count > 0 Then
                                        ' Apostrophes in task and property names are doubled, the
                                        ' escape for a single quote inside a quoted Select
                                        ' literal.
                                        lDetailRows = lTaskDetailsDataTable.Select(Strings2.TaskNameFilterStart() & Replace(lSourceRow(Strings2.TaskNameColumn()).ToString(), "'", "''") & Strings2.PropertyNameFilterPart() & Replace(lSourceRow(Strings2.PropertyNameColumn()).ToString(), "'", "''") & Strings2.FilterEnd())

                                        If lDetailRows IsNot Nothing And lDetailRows.Length > 0 Then
                                            lDetailRow = lDetailRows(0)
                                            Dim lCurrentIsDateTime As Boolean
                                            ' The detail row's task name and property name select
                                            ' the duration record. On return lResultAmount holds
                                            ' the original value, lValue the value and
                                            ' lSecondValue the second value, all 0 when no record
                                            ' was read.
                                            lCurrentIsDateTime = GetTaskDuration(CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType(), lDetailRow(Strings2.TaskNameColumn()), CType(IIf(lDetailRow(Strings2.PropertyNameColumn()) Is DBNull.Value, "", lDetailRow(Strings2.PropertyNameColumn())), String), lResultAmount, lValue, lSecondValue, lLastIsDateTime)

                                            If lCurrentIsDateTime Then
                                                If lLastIsDateTime Then
                                                    ' The date duration type is set before the range
                                                    ' test, so the fallback in the Else below keeps that
                                                    ' type and takes only the duration text from the
                                                    ' detail row.
                                                    lDurationType = Strings2.DateDurationType()
                                                    ' Stored values are used only when the original
                                                    ' value is nonzero and at least the value;
                                                    ' lResultOrder is their difference. Example:
                                                    ' original 5, value 3, second 0 gives lResultOrder 2
                                                    ' and the text 3, FromText, 5, ToText, 2,
                                                    ' OffsetText. Original 4, value 4, second 2 gives 4,
                                                    ' AndText, 2, SecondUnitText.
                                                    If lResultAmount <> 0 And lResultAmount >= lValue Then
                                                        lResultOrder = lResultAmount - lValue
                                                        If lResultAmount = lValue Then
                                                            If lSecondValue > 0 Then
                                                                lDuration = lValue & Strings2.DurationAndText() & lSecondValue & Strings2.DurationSecondUnitText()
                                                            Else
                                                                lDuration = lValue & Strings2.DurationUnitText()
                                                            End If
                                                        Else
                                                            If lSecondValue > 0 Then
                                                                lDuration = lValue & Strings2.DurationFromText() & lResultAmount & Strings2.DurationToText() & lSecondValue & Strings2.DurationWithText() & lResultOrder & Strings2.DurationOffsetText()
                                                            Else
                                                                lDuration = lValue & Strings2.DurationFromText() & lResultAmount & Strings2.DurationToText() & lResultOrder & Strings2.DurationOffsetText()
                                                            End If
                                                        End If

                                                    Else
                                                        ' Example: original 2 with value 3 fails the test,
                                                        ' so the detail row's Duration is used, or an empty
                                                        ' string when it is DBNull.
                                                        lDuration = IIf(lDetailRow(Strings2.DurationColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationColumn()))
                                                    End If
                                                Else
                                                    lDuration = IIf(lDetailRow(Strings2.DurationColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationColumn()))
                                                    lDurationType = IIf(lDetailRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationTypeColumn()))
                                                End If
                                            Else
                                                lDuration = IIf(lDetailRow(Strings2.DurationColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationColumn()))
                                                lDurationType = IIf(lDetailRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationTypeColumn()))
                                            End If

                                            ' Adds one job task row per matched metadata row.
                                            ' DefaultAmount replaces a DBNull amount, and the
                                            ' detail row's order is passed through unchanged.
                                            currentWizard.JobTaskSettings.AddJobTaskRow(True, lDetailRow(Strings2.TaskNameColumn()), IIf(lDetailRow(Strings2.PropertyNameColumn()) Is DBNull.Value, "", lDetailRow(Strings2.PropertyNameColumn())), IIf(lDetailRow(Strings2.AmountColumn()) Is DBNull.Value, Strings2.DefaultAmount(), lDetailRow(Strings2.AmountColumn())), lDetailRow(Strings2.TaskOrderColumn()), lDuration, lDurationType)
                                        End If
                                    End If
                                Else
                                    ' Without a source match, a placeholder row is added with
                                    ' NotAvailableText for the task name and order, DefaultAmount,
                                    ' an empty duration and NoDurationText as the type. It is
                                    ' added only when the metadata property name is not DBNull.
                                    If lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn()) IsNot DBNull.Value Then
                                        currentWizard.JobTaskSettings.AddJobTaskRow(True, Strings2.NotAvailableText(), IIf(lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn()) Is DBNull.Value, "", lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn())), Strings2.DefaultAmount(), Strings2.NotAvailableText(), "", Strings2.NoDurationText())
                                    End If
                                End If

                            Catch ex As Exception
                                LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.LoadMetadataTasksLogTitle(), Strings2.SingleLevelMetadataLogText(), ex.Message)
                            End Try
                        Next
                        Return
                    End If

                    ' Multi-level path: both keys are rebuilt for each metadata row from its
                    ' sub-property and property columns.
                    Dim lCurrentPropertyName As String = String.Empty
                    Dim lCurrentPropertySubName As String = String.Empty
                    For Each lResultMatadataDataRow As DataRow In lResultMetadataDataTable.Rows
                        lSourceRows = Nothing
                        lSourceRow = Nothing
                        Try
                            lCurrentPropertySubName = IIf(System.DBNull.Value.Equals(lResultMatadataDataRow(Strings2.MetadataSubPropertyNameColumn())), "", lResultMatadataDataRow(Strings2.MetadataSubPropertyNameColumn()).ToString)
                            lCurrentPropertyName = IIf(System.DBNull.Value.Equals(lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn())), "", lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn()).ToString)

                            ' Only the property name goes through NormalizePropertyName; the
                            ' sub-property is used as read, and the placeholder in the Else
                            ' further down still uses the raw metadata values.
                            lCurrentPropertyName = ConnectionTypes.ClientConnection.NormalizePropertyName(lCurrentPropertyName)
                            lSourceRows = lResultTaskDataTable.Select(Strings2.SubPropertyNameFilterStart() & TextUtilities.FilterQuoter.Quote(lCurrentPropertySubName) & Strings2.PropertyNameFilterJoin() & TextUtilities.FilterQuoter.Quote(lCurrentPropertyName))

                            If lSourceRows IsNot Nothing And lSourceRows.Length > 0 Then
                                lSourceRow = lSourceRows(0)

                                FillTaskDetailsTable(lTaskDetailsDataTable)
                                lDetailRows = Nothing
                                lDetailRow = Nothing

                                If Not lTaskDetailsDataTable Is Nothing And lTaskDetailsDataTable.Rows.Count > 0 Then
                                    ' Detail rows are matched here on task name and sub-property
                                    ' rather than property name. GetTaskDuration below also
                                    ' receives the sub-property, which it matches through
                                    ' SubPropertyNameFilterPart for multi-level types.
                                    lDetailRows = lTaskDetailsDataTable.Select(Strings2.TaskNameFilterStart() & Replace(lSourceRow(Strings2.TaskNameColumn()).ToString(), "'", "''") & Strings2.SubPropertyNameFilterPart() & Replace(lSourceRow(Strings2.SubPropertyNameColumn()).ToString(), "'", "''") & Strings2.FilterEnd())

                                    If lDetailRows IsNot Nothing And lDetailRows.Length > 0 Then
                                        lDetailRow = lDetailRows(0)
                                        Dim lSubIsDateTime As Boolean
                                        lSubIsDateTime = GetTaskDuration(CType(currentWizard, ApplicationHost.DocumentWithMacro).GetTaskType(), lDetailRow(Strings2.TaskNameColumn()), IIf(lDetailRow(Strings2.SubPropertyNameColumn()) Is DBNull.Value, "", lDetailRow(Strings2.SubPropertyNameColumn())), lResultAmount, lValue, lSecondValue, lLastIsDateTime)
                                        ' lDayOffset is never changed from 0, so the text built in
                                        ' the first branch below begins with 0.
                                        Dim lDayOffset As Integer = 0
                                        If lSubIsDateTime = True Then
                                            If lLastIsDateTime Then
                                                lDurationType = Strings2.DateDurationType()

                                                ' Same range test as the single-level path, but
                                                ' different text when the original value equals the
                                                ' value. If the second value is positive and the
                                                ' original is above it, the text is 0, FromText,
                                                ' original, ToText, second, SecondUnitText; for
                                                ' example, 6, 6, 2 gives 0, FromText, 6, ToText, 2,
                                                ' SecondUnitText. If the second value is positive
                                                ' and not below the original, as in 2, 2, 5, the
                                                ' text is 5 plus SecondUnitText. If the second value
                                                ' is 0, it is the value plus DurationSingleUnitText.
                                                If lResultAmount <> 0 And lResultAmount >= lValue Then
                                                    lResultOrder = lResultAmount - lValue
                                                    If lResultAmount = lValue Then
                                                        If lSecondValue > 0 Then
                                                            If lResultAmount > lSecondValue Then
                                                                lDuration = lDayOffset & Strings2.DurationFromText() & lResultAmount & Strings2.DurationToText() & lSecondValue & Strings2.DurationSecondUnitText()
                                                            Else
                                                                lDuration = lSecondValue & Strings2.DurationSecondUnitText()
                                                            End If

                                                        Else
                                                            lDuration = lValue & Strings2.DurationSingleUnitText()
                                                        End If
                                                    Else
                                                        If lSecondValue > 0 Then
                                                            lDuration = lValue & Strings2.DurationFromText() & lResultAmount & Strings2.DurationToText() & lSecondValue & Strings2.DurationWithText() & lResultOrder & Strings2.DurationOffsetText()
                                                        Else
                                                            lDuration = lValue & Strings2.DurationFromText() & lResultAmount & Strings2.DurationToText() & lResultOrder & Strings2.DurationOffsetText()
                                                        End If
                                                    End If

                                                Else
                                                    ' Unlike the single-level path, this fallback also
                                                    ' takes the duration type from the detail row,
                                                    ' replacing the DateDurationType set above.
                                                    lDuration = IIf(lDetailRow(Strings2.DurationColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationColumn()))
                                                    lDurationType = IIf(lDetailRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationTypeColumn()))
                                                End If
                                            Else
                                                lDuration = IIf(lDetailRow(Strings2.DurationColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationColumn()))
                                                lDurationType = IIf(lDetailRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationTypeColumn()))
                                            End If
                                        Else
                                            lDuration = IIf(lDetailRow(Strings2.DurationColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationColumn()))
                                            lDurationType = IIf(lDetailRow(Strings2.DurationTypeColumn()) Is DBNull.Value, "", lDetailRow(Strings2.DurationTypeColumn()))
                                        End If

                                        ' Multi-level rows carry the sub-property and the property
                                        ' separately, with the same DefaultAmount fallback.
                                        currentWizard.JobTaskSettings.AddJobTaskRow(True, lDetailRow(Strings2.TaskNameColumn()), IIf(lDetailRow(Strings2.SubPropertyNameColumn()) Is DBNull.Value, "", lDetailRow(Strings2.SubPropertyNameColumn())), IIf(lDetailRow(Strings2.PropertyNameColumn()) Is DBNull.Value, "", lDetailRow(Strings2.PropertyNameColumn())), IIf(lDetailRow(Strings2.AmountColumn()) Is DBNull.Value, Strings2.DefaultAmount(), lDetailRow(Strings2.AmountColumn())), lDetailRow(Strings2.TaskOrderColumn()), lDuration, lDurationType)
                                    End If
                                End If
                            Else
                                ' The placeholder is added only when both the sub-property and the
                                ' property names are non-DBNull.
                                If lResultMatadataDataRow(Strings2.MetadataSubPropertyNameColumn()) IsNot DBNull.Value And lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn()) IsNot DBNull.Value Then
                                    currentWizard.JobTaskSettings.AddJobTaskRow(True, Strings2.NotAvailableText(), IIf(lResultMatadataDataRow(Strings2.MetadataSubPropertyNameColumn()) Is DBNull.Value, "", lResultMatadataDataRow(Strings2.MetadataSubPropertyNameColumn())), IIf(lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn()) Is DBNull.Value, "", lResultMatadataDataRow(Strings2.MetadataPropertyNameColumn())), Strings2.DefaultAmount(), Strings2.NotAvailableText(), "", Strings2.NoDurationText())
                                End If
                            End If

                        Catch ex As Exception
                            LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.LoadMetadataTasksLogTitle(), Strings2.MultiLevelMetadataLogText(), ex.Message)
                        End Try
                    Next
                End If

            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.LoadMetadataTasksLogTitle(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Assigns the caller's variable a new table holding the task source rows, with
        ''' AmountColumn and TaskSequenceColumn among its columns. A query failure is logged, and
        ''' the caller still receives the new table, left empty.
        ''' </summary>
        Private Sub FillTaskSourceTable(ByRef lResultTaskDataTable As DataTable)
            Dim lDataAdapterTaskSourceInformation As OleDb.OleDbDataAdapter
            Try
                lResultTaskDataTable = New DataTable()
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.IdColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.TaskNameColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.SubPropertyNameColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.PropertyNameColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.AmountColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.TaskSequenceColumn(), GetType(String)))

                Dim lConnectionString As New StringBuilder(Strings2.ConnectionStringStart())
                lConnectionString.Append(tasksFolder)
                lConnectionString.Append(Strings2.ConnectionStringEnd())

                Try
                    lDataAdapterTaskSourceInformation = New OleDb.OleDbDataAdapter(Strings2.SelectTaskSourceQuery(), lConnectionString.ToString)
                    lDataAdapterTaskSourceInformation.Fill(lResultTaskDataTable)
                    lResultTaskDataTable.AcceptChanges()
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.FillTaskSourceLogTitle(), ex.Message)
                Finally
                    ' Nothing when the adapter constructor threw.
                    If lDataAdapterTaskSourceInformation IsNot Nothing Then
                        lDataAdapterTaskSourceInformation.Dispose()
                        lDataAdapterTaskSourceInformation = Nothing
                    End If
                End Try

            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.FillTaskSourceLogTitle(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as FillTaskSourceTable but with SelectTaskDetailsQuery and TaskOrderColumn
        ''' in place of TaskSequenceColumn. Callers run it once per matched metadata row, so each
        ''' call is a fresh database read.
        ''' </summary>
        Private Sub FillTaskDetailsTable(ByRef lTaskDetailsDataTable As DataTable)
            Dim lDataAdapterTaskSourceInformation As OleDb.OleDbDataAdapter
            Try
                lTaskDetailsDataTable = New DataTable()
                lTaskDetailsDataTable.Columns.Add(New DataColumn(Strings2.IdColumn(), GetType(String)))
                lTaskDetailsDataTable.Columns.Add(New DataColumn(Strings2.TaskNameColumn(), GetType(String)))
                lTaskDetailsDataTable.Columns.Add(New DataColumn(Strings2.SubPropertyNameColumn(), GetType(String)))
                lTaskDetailsDataTable.Columns.Add(New DataColumn(Strings2.PropertyNameColumn(), GetType(String)))
                lTaskDetailsDataTable.Columns.Add(New DataColumn(Strings2.AmountColumn(), GetType(String)))
                lTaskDetailsDataTable.Columns.Add(New DataColumn(Strings2.TaskOrderColumn(), GetType(String)))

                Dim lConnectionString As New StringBuilder(Strings2.ConnectionStringStart())
                lConnectionString.Append(tasksFolder)
                lConnectionString.Append(Strings2.ConnectionStringEnd())

                Try
                    lDataAdapterTaskSourceInformation = New OleDb.OleDbDataAdapter(Strings2.SelectTaskDetailsQuery(), lConnectionString.ToString)
                    lDataAdapterTaskSourceInformation.Fill(lTaskDetailsDataTable)
                    lTaskDetailsDataTable.AcceptChanges()
                Catch ex As Exception
                    LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.FillTaskDetailsLogTitle(), ex.Message)
                Finally
                    If lDataAdapterTaskSourceInformation IsNot Nothing Then
                        lDataAdapterTaskSourceInformation.Dispose()
                        lDataAdapterTaskSourceInformation = Nothing
                    End If
                End Try

            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.FillTaskSourceLogTitle(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Looks up a duration record for a task and either a property (single-level types) or a
        ''' sub-property (others), and returns three integers from its first row through ByRef
        ''' parameters. It returns True with pblnTaskRow True when a row was read. It returns False
        ''' with pblnTaskRow False when no row matched or the query or a conversion failed. All
        ''' outputs are reset to 0 before any work, so values from an earlier call do not carry
        ''' over.
        ''' </summary>
        Private Function GetTaskDuration(ByVal strTypename As String, ByVal strAvailableTaskName As String, ByVal strvalue As String, ByRef pIntOriginalVal As Integer, ByRef pIntVal As Integer, ByRef pIntSeconVal As Integer, ByRef pblnTaskRow As Boolean) As Boolean
            Try
                Dim lDataAdapterTaskSourceInformation As OleDb.OleDbDataAdapter
                Dim lFound As Boolean = False

                Dim lResultTaskDataTable As DataTable
                Dim lConnectionString As StringBuilder
                pIntOriginalVal = 0
                pIntVal = 0
                pIntSeconVal = 0
                ' pblnTaskRow starts True and is cleared only on the no-row and inner-failure
                ' paths.
                pblnTaskRow = True
                lResultTaskDataTable = New DataTable()
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.IdColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.TaskNameColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.SubPropertyNameColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.PropertyNameColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.StartValueColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.ValueColumn(), GetType(String)))
                lResultTaskDataTable.Columns.Add(New DataColumn(Strings2.SecondValueColumn(), GetType(String)))

                lConnectionString = New StringBuilder(Strings2.ConnectionStringStart())
                lConnectionString.Append(tasksFolder)
                lConnectionString.Append(Strings2.ConnectionStringEnd())

                Try
                    ' Task name and value are concatenated into the SQL text with apostrophes
                    ' doubled. The type decides whether strvalue is matched through
                    ' PropertyNameFilterPart or SubPropertyNameFilterPart.
                    If strTypename = Strings2.SingleLevelTaskType() Or strTypename = Strings2.SingleLevelTaskTypeAlternate() Then
                        lDataAdapterTaskSourceInformation = New OleDb.OleDbDataAdapter(Strings2.SelectTaskDurationQuery() & Replace(strAvailableTaskName, "'", "''") & Strings2.PropertyNameFilterPart() & Replace(strvalue, "'", "''") & Strings2.FilterEnd(), lConnectionString.ToString)
                    Else
                        lDataAdapterTaskSourceInformation = New OleDb.OleDbDataAdapter(Strings2.SelectTaskDurationQuery() & Replace(strAvailableTaskName, "'", "''") & Strings2.SubPropertyNameFilterPart() & Replace(strvalue, "'", "''") & Strings2.FilterEnd(), lConnectionString.ToString)
                    End If

                    lDataAdapterTaskSourceInformation.Fill(lResultTaskDataTable)
                    lResultTaskDataTable.AcceptChanges()
                    If Not lResultTaskDataTable Is Nothing And lResultTaskDataTable.Rows.Count > 0 Then
                        ' Only the first row is read when several match. Each field goes through
                        ' ToString and Convert.ToInt32, so a DBNull field becomes an empty string
                        ' that throws FormatException, and the Catch then reports no record.
                        ' Outputs converted before the failure keep their values; for example,
                        ' original 5 with a blank value leaves pIntOriginalVal 5 and pIntVal 0,
                        ' and the function returns False.
                        pIntOriginalVal = Convert.ToInt32(lResultTaskDataTable.Rows(0)(Strings2.OriginalValueColumn()).ToString())
                        pIntVal = Convert.ToInt32(lResultTaskDataTable.Rows(0)(Strings2.ValueColumn()).ToString())
                        pIntSeconVal = Convert.ToInt32(lResultTaskDataTable.Rows(0)(Strings2.SecondValueColumn()).ToString())
                        lFound = True
                    Else
                        pblnTaskRow = False
                    End If
                Catch ex As Exception
                    lFound = False
                    pblnTaskRow = False
                    LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.GetTaskDurationLogTitle(), ex.Message)
                Finally
                    ' The adapter and the temporary table are both disposed here, after their
                    ' values have been copied into the ByRef integers.
                    If lDataAdapterTaskSourceInformation IsNot Nothing Then
                        lDataAdapterTaskSourceInformation.Dispose()
                        lDataAdapterTaskSourceInformation = Nothing
                    End If

                    If lResultTaskDataTable IsNot Nothing Then
                        lResultTaskDataTable.Dispose()
                        lResultTaskDataTable = Nothing
                    End If

                End Try

                Return lFound

            Catch ex As Exception
                ' A failure outside the inner Try is logged here, and the function then ends
                ' without a Return, which yields the Boolean default False; pblnTaskRow may still
                ' be True in that case.
                LoggerProvider.LogManager.GetLogger().WriteToLog("Step2", Strings2.GetTaskDurationLogTitle(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Any toggle marks the page modified; the value itself is saved only in Update.
        ''' </summary>
        Private Sub ConfirmCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConfirmCheckBox.CheckedChanged
            P_IsPageModified = True
        End Sub
    End Class
End Namespace
