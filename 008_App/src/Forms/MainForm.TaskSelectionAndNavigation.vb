' Holds the main form's selection and navigation state: it reads the selected task row and the
' selected activity-log row into fields that the IFormState properties expose, and steps through
' the activity grid for IActivityLogController callers. Every status change goes through
' OnProcessStatusUpdate, which raises ProcessStatusUpdate; the form handles its own event through
' the ProcessRunner field to update the status label. The color combo box filters the task grid,
' and SelectByTaskName keeps the same task selected when the combo changes. RefreshTaskControls,
' DisableAllControls and ApplyControlState set which buttons are enabled. OnShown loads the task
' list and then runs the license checks.
Imports System.Xml
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting
Imports Pelvera.SPListX.Exporting.Model

Namespace Forms
Partial Public Class MainForm
    Inherits Form
    Implements IFormHost, IFormState, IActivityLogController, ITaskHost, IProcessStatusNotifier

    ''' <summary>
    ''' Set by LoadSelectedTask from the last selected task row; empty when no row is selected.
    ''' </summary>
    Dim _taskName As String = String.Empty
    Dim _taskType As String = String.Empty
    Dim _runAsUser As String = String.Empty

    ''' <summary>
    ''' InitializeComponent must run first, because ApplyBranding and ClearGridRows use the controls
    ''' it creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Routes unhandled exceptions from UI thread message handling to HandleThreadException.
        AddHandler Application.ThreadException, AddressOf HandleThreadException
        ApplyBranding()
        ClearGridRows()
        PostInitialize()
    End Sub

    Public ReadOnly Property TaskName As String Implements IFormState.TaskName
        Get
            Return _taskName
        End Get
    End Property

    Public ReadOnly Property TaskType As String Implements IFormState.TaskType
        Get
            Return _taskType
        End Get
    End Property

    Public Property RunAsUser As String Implements IFormState.DomainUserName
        Get
            Return _runAsUser
        End Get
        Set(ByVal value As String)
            ' A blank value falls back to the current Windows account as domain, separator, user
            ' name, so the property never stores an empty user.
            If Not value.Trim = String.Empty Then
                _runAsUser = value
            Else
                _runAsUser = Environment.UserDomainName & StringTable.DomainSeparator & Environment.UserName
            End If

            ' The chosen user is also stored on the NamePair of the last selected task row, so
            ' LoadSelectedTask reads it back the next time that row is loaded.
            Dim row As DataGridViewRow
            Dim pair As NamePair
            If Me.ActivityGrid.SelectedRows.Count > 0 Then
                row = Me.ActivityGrid.SelectedRows(Me.ActivityGrid.SelectedRows.Count - 1)
                If row IsNot Nothing Then
                    pair = row.Tag
                    pair.RunAsUser = _runAsUser
                    ' The updated pair is assigned back to the row's Tag so the row holds the
                    ' changed pair.
                    row.Tag = pair
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears the three task fields first, so with no selection TaskName, TaskType and RunAsUser
    ''' all read as empty strings.
    ''' </summary>
    Private Sub LoadSelectedTask()
        _taskName = String.Empty
        _taskType = String.Empty
        _runAsUser = String.Empty
        ' Resets the working directory to the application directory before any task settings are
        ' loaded.
        Environment.CurrentDirectory = AppEnvironment.ApplicationDirectory
        Dim row As DataGridViewRow
        Dim pair As NamePair
        Dim settings As TaskSettings
        If Me.ActivityGrid.SelectedRows.Count > 0 Then
            ' With several rows selected, the last entry in SelectedRows is the one used;
            ' RunAsUser and SelectByTaskName use the same row.
            row = Me.ActivityGrid.SelectedRows(Me.ActivityGrid.SelectedRows.Count - 1)
            If row IsNot Nothing Then
                pair = row.Tag
                _taskName = pair.TaskName
                ' A type that is missing or equal to the unknown marker is resolved once from the
                ' task's saved settings, and the export mode is cached in the row's Tag, so later
                ' calls skip TaskSettings.Load.
                If String.IsNullOrEmpty(pair.TaskType) OrElse String.Equals(pair.TaskType, StringTable.UnknownTaskType, StringComparison.InvariantCultureIgnoreCase) Then
                    settings = TaskSettings.Load(pair.TaskName, StringTable.UnknownTaskType)
                    pair.TaskType = settings.GetExportMode()
                    row.Tag = pair
                End If
                _taskType = pair.TaskType
                _runAsUser = pair.RunAsUser
            End If
        End If
    End Sub

    Dim _activityLogPath As String
    Public ReadOnly Property ActivityLogPath As String Implements IFormState.ActivityLogPath
        Get
            Return _activityLogPath
        End Get
    End Property

    Dim _endTime As String
    Public ReadOnly Property EndTime As String Implements IFormState.EndTime
        Get
            Return _endTime
        End Get
    End Property

    Dim _elapsedTime As String
    Public ReadOnly Property ElapsedTime As String Implements IFormState.ElapsedTime
        Get
            Return _elapsedTime
        End Get
    End Property

    Dim _remarks As String
    Public ReadOnly Property Remarks As String Implements IFormState.Remarks
        Get
            Return _remarks
        End Get
    End Property

    Dim _startTime As String
    Public ReadOnly Property StartTime As String Implements IFormState.StartTime
        Get
            Return _startTime
        End Get
    End Property

    Dim _sourceDomainUserName As String
    Public ReadOnly Property SourceDomainUserName As String Implements IFormState.SourceDomainUserName
        Get
            Return _sourceDomainUserName
        End Get
    End Property

    Dim _unread As Boolean
    Public Property Unread As Boolean Implements IFormState.Unread
        Get
            Return _unread
        End Get
        Set(ByVal Value As Boolean)
            _unread = Value
        End Set
    End Property

    Dim _unlock As Boolean
    Public Property Unlock As Boolean Implements IFormState.Unlock
        Get
            Return _unlock
        End Get
        Set(ByVal Value As Boolean)
            _unlock = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills the fields behind the IFormState log properties from gridView row currentIndex.
    ''' Callers must keep currentIndex below Rows.Count, because only the lower bound is checked
    ''' here; SelectCurrentRow checks both bounds before calling.
    ''' </summary>
    Private Sub LoadSelectedRowDetails()

        _startTime = ""
        _endTime = ""
        _elapsedTime = ""
        _remarks = ""
        _activityLogPath = ""
        _sourceDomainUserName = ""
        ' Defaults used when there is no row: treated as unread and not unlocked.
        _unread = True
        _unlock = False

        If Me.gridView.Rows.Count >= 1 And Me.currentIndex >= 0 Then
            Dim row As DataGridViewRow = Me.gridView.Rows(Me.currentIndex)
            _startTime = row.Cells(StringTable.StartTimeKey).Value.ToString
            _endTime = row.Cells(StringTable.EndTimeKey).Value.ToString
            _elapsedTime = row.Cells(StringTable.ElapsedTimeKey).Value.ToString
            _remarks = row.Cells(StringTable.RemarksKey).Value.ToString
            _sourceDomainUserName = row.Cells(StringTable.SourceUserKey).Value.ToString
            ' The row's Tag holds the activity log path.
            _activityLogPath = row.Tag.ToString
            ' Unread state is taken from the display font: a bold row counts as unread.
            _unread = row.InheritedStyle.Font.Bold
            _unlock = row.Cells(StringTable.LockKey).Value
        End If

    End Sub

    ''' <summary>
    ''' Next moves toward index 0. With rowCount 5 and currentIndex 2, CanMoveNext is true and
    ''' DoNext selects index 1; at index 0 it returns False.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements IActivityLogController.CanMoveNext
        Return Me.currentIndex > 0
    End Function

    ''' <summary>
    ''' Previous moves toward the last row, bounded by rowCount rather than by gridView.Rows.Count.
    ''' With rowCount 5, index 3 can move to 4, and index 4 cannot move further.
    ''' </summary>
    Public Function CanMovePrevious() As Boolean Implements IActivityLogController.CanMovePrevious
        Return Me.rowCount - 1 > Me.currentIndex
    End Function

    ''' <summary>
    ''' Returns False without changing currentIndex when the move is not allowed. Otherwise it
    ''' returns SelectCurrentRow's result.
    ''' </summary>
    Public Function DoNext() As Boolean Implements IActivityLogController.DoNext
        If Me.CanMoveNext Then
            Me.currentIndex = Me.currentIndex - 1
            Return SelectCurrentRow()
        Else
            Return False
        End If
    End Function

    Public Function DoPrevious() As Boolean Implements IActivityLogController.DoPrevious
        If Me.CanMovePrevious() Then
            Me.currentIndex = Me.currentIndex + 1
            Return SelectCurrentRow()
        Else
            Return False
        End If
    End Function

    Dim _unreadItemCount As Integer
    Public ReadOnly Property UnreadItemCount As Integer Implements IFormState.UnreadItemCount
        Get
            Return _unreadItemCount
        End Get
    End Property

    Dim selectingRowFlag As Boolean = False
    ''' <summary>
    ''' Returns True only when currentIndex is a valid row. Details are loaded before the grid's
    ''' current cell moves, so the form state already matches the new row while the grid's selection
    ''' events run.
    ''' </summary>
    Private Function SelectCurrentRow() As Boolean

        Dim selected As Boolean = False

        Try

            If Me.gridView.Rows.Count >= 1 And Me.currentIndex >= 0 And Me.currentIndex < Me.gridView.Rows.Count Then

                LoadSelectedRowDetails()

                Dim row As DataGridViewRow = Me.gridView.Rows(Me.currentIndex)
                ' Setting CurrentCell raises the grid's selection events, and SelectingRow is True
                ' while they run. The Finally block lowers the flag again even if the change
                ' throws.
                Me.SelectingRow = True

                Me.gridView.CurrentCell = row.Cells(StringTable.StartTimeKey)
                selected = True
            End If

        Finally
            Me.SelectingRow = False
        End Try

        Return selected

    End Function

    Private Property SelectingRow As Boolean
        Get
            Return selectingRowFlag
        End Get
        Set(ByVal value As Boolean)
            selectingRowFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the viewer modally, owned by this form, and disposes it once the dialog closes.
    ''' </summary>
    Public Sub LoadActivityLogViewerDialog(ByVal controller As IActivityLogController, ByVal viewer As IActivityLogViewer)
        Dim viewerForm As New ActivityLogViewerForm(controller, viewer)
        viewerForm.ShowDialog(Me)
        viewerForm.Dispose()
        viewerForm = Nothing
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusNotifier.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusEventArgs(statusText))
    End Sub

    ''' <summary>
    ''' Raises the same event as the one-argument overload, with the same status text.
    ''' </summary>
    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusNotifier.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusEventArgs(statusText))
    End Sub

    Public Event ProcessStatusUpdate As IProcessStatusNotifier.ProcessStatusUpdateEventHandler Implements IProcessStatusNotifier.ProcessStatusUpdate

    Private Sub ApplyBranding()
        My.Application.Branding.SetProduct(StringTable.ApplicationKey)
        Me.Text = ProductInfo.ProductTitle
        Me.titleLabel.Text = StringTable.TitlePrefix & ProductInfo.ProductVersion & StringTable.TitleSuffix
        ' Registers the form as the application's status notifier, so status updates sent through
        ' AppEnvironment also reach this form.
        AppEnvironment.RegisterStatusNotifier(Me)
    End Sub

    ''' <summary>
    ''' clearingGrid is False only while ClearGridRows clears the color rows and True at all other
    ''' times.
    ''' </summary>
    Dim clearingGrid As Boolean = True
    Dim initialized As Boolean = True
    Dim expandingRow As Boolean = False

    ''' <summary>
    ''' Clears the color group rows of the task grid, with clearingGrid lowered during the Clear
    ''' call.
    ''' </summary>
    Private Sub ClearGridRows()
        Me.clearingGrid = False
        Me.ActivityGrid.ColorRows.Clear()
        Me.clearingGrid = True
    End Sub

    Private Sub PostInitialize()

    End Sub

    Dim isBusy As Boolean = False

    Dim [syncLock] As New Object

    Dim knownRows As New ArrayList

    Dim processNames As New Dictionary(Of System.Diagnostics.Process, String)


    Dim hasStarted As Boolean = False

    ''' <summary>
    ''' Reselects a color filter by caption, or the all-tasks group, and keeps the previously
    ''' selected task selected. Nothing happens when the default color entry is already selected or
    ''' when the target caption is already selected. Any exception is logged and swallowed.
    ''' </summary>
    Private Sub SelectByTaskName(ByVal TaskGridActivityLogPath As String)

        Try

            Dim selectedCaption As String = String.Empty
            If Me.ColorComboBox.SelectedItem IsNot Nothing Then
                Dim selectedOption As ColorOption = Me.ColorComboBox.SelectedItem
                selectedCaption = selectedOption.Caption
            End If

            If selectedCaption <> StringTable.DefaultColorName AndAlso selectedCaption <> TaskGridActivityLogPath Then
                ' The task name is captured before the combo selection changes, so it names the
                ' row that was selected beforehand.
                Dim selectedTaskName As String = String.Empty
                If Me.ActivityGrid.SelectedRows.Count > 0 Then
                    Dim selectedRow As DataGridViewRow = Me.ActivityGrid.SelectedRows(Me.ActivityGrid.SelectedRows.Count - 1)
                    If selectedRow IsNot Nothing Then
                        Dim pair As NamePair = selectedRow.Tag
                        selectedTaskName = pair.TaskName
                    End If
                End If

                ' For the all-tasks group, the combo goes back to the default entry and the color
                ' row whose task-name cell equals the group name is expanded. expandingRow is True
                ' only during that Expand call.
                If TaskGridActivityLogPath = StringTable.AllTasksGroup Then
                    For Each item As Object In Me.ColorComboBox.Items
                        Dim itemOption As ColorOption = item
                        If itemOption.Caption = StringTable.DefaultColorName Then
                            Me.ColorComboBox.SelectedItem = item
                            For Each colorGroup As ColorRow In Me.ActivityGrid.ColorRows
                                If colorGroup.Cells.Item(StringTable.TaskNameKey).Value = TaskGridActivityLogPath Then
                                    Me.expandingRow = True
                                    colorGroup.Expand()
                                    Me.expandingRow = False
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                Else
                    For Each item As Object In Me.ColorComboBox.Items
                        Dim itemOption As ColorOption = item
                        If itemOption.Caption = TaskGridActivityLogPath Then
                            Me.ColorComboBox.SelectedItem = item
                            Exit For
                        End If
                    Next
                End If

                If selectedTaskName <> String.Empty Then
                    Dim rowIndex As Integer = 0

                    ' rowIndex follows the position in TaskRows, so it can be used to select and
                    ' scroll to the matched row.
                    For Each row As DataGridViewRow In Me.ActivityGrid.TaskRows
                        Dim isLocked As Boolean
                        ' The lock state is stored as the Tag of the lock-column bitmap. A row
                        ' matches only when its name equals the captured task name and that tag is
                        ' True.
                        isLocked = CType(CType(row.Cells(StringTable.LockImageKey).Value, Drawing.Bitmap).Tag, Boolean)
                        If row.Cells(StringTable.TaskNameKey).Value = selectedTaskName And isLocked Then
                            Me.ActivityGrid.Select()
                            Me.ActivityGrid.ClearSelection()
                            Me.ActivityGrid.TaskRows.Item(rowIndex).Selected = True
                            ' Scrolls so the matched row is the first one displayed.
                            Me.ActivityGrid.FirstDisplayedScrollingRowIndex = rowIndex
                            Exit For
                        End If
                        rowIndex = rowIndex + 1
                    Next

                End If
            End If

        Catch ex As Exception
            ErrorLogHost.Instance().WriteToLog(StringTable.LogSource, StringTable.SelectByTaskNameError, ex.Message)
        End Try

    End Sub

    Dim loadingColors As Boolean = True

    ''' <summary>
    ''' Rebuilds the color combo box with a White default entry first, followed by one entry per
    ''' color element in the settings XML file. loadingColors is False while loading and True again
    ''' afterwards, including after an error.
    ''' </summary>
    Private Sub LoadColorOptions()

        Try

            Me.loadingColors = False

            Dim colorFile As String = AppEnvironment.SettingsDirectory & StringTable.ColorFileName
            Me.ColorComboBox.Items.Clear()
            Me.ColorComboBox.Items.Add(New ColorOption(Color.White, StringTable.DefaultColorName))

            If File.Exists(colorFile) Then
                Using reader As XmlTextReader = New XmlTextReader(colorFile)
                    ' With no resolver, the reader does not fetch external DTDs or entities that
                    ' the file refers to.
                    reader.XmlResolver = Nothing
                    Dim doc As XmlDocument = New XmlDocument()
                    doc.Load(reader)

                    Dim nodes As XmlNodeList = doc.GetElementsByTagName(StringTable.ColorElementName)
                    If nodes IsNot Nothing Then
                        For Each node As XmlElement In nodes
                            Dim itemName As String
                            Dim itemColor As System.Drawing.Color = Nothing
                            ' A missing attribute or an unparseable color throws here. The catch
                            ' logs it, entries already added stay, and the default entry is still
                            ' reselected.
                            itemName = node.Attributes(StringTable.NameAttribute).Value
                            Dim converter As New ColorConverter()
                            ' ColorConverter accepts forms such as a known color name like "Red"
                            ' or a hex value like "#FF0000".
                            itemColor = converter.ConvertFromString(node.Attributes(StringTable.ColorAttribute).Value)
                            Me.ColorComboBox.Items.Add(New ColorOption(itemColor, itemName))
                        Next
                    End If
                End Using
            End If

        Catch ex As Exception
            ErrorLogHost.Instance().WriteToLog(StringTable.LogSource, StringTable.LoadColorOptionsError, ex.Message)
        Finally
            ' Whatever was loaded, the default entry ends up selected. This runs in Finally, so it
            ' also happens after a partial load.
            For Each item As Object In Me.ColorComboBox.Items
                Dim itemOption As ColorOption = item
                If itemOption.Caption = StringTable.DefaultColorName Then
                    Me.ColorComboBox.SelectedItem = item
                    Exit For
                End If
            Next

            Me.loadingColors = True

        End Try
    End Sub

    Private Sub ResetPlaceholder()

    End Sub

    ''' <summary>
    ''' Clears the activity grid and resets navigation. With currentIndex and rowCount both 0,
    ''' CanMoveNext (0 &gt; 0) and CanMovePrevious (-1 &gt; 0) are both False until rows are counted
    ''' again.
    ''' </summary>
    Private Sub ClearActivityRows()
        GridHelper.SuspendGrid(Me.gridView)
        ' When the call comes from another thread, clearing goes through GridHelper.ClearRowsSafe
        ' instead of touching Rows directly.
        If (Me.gridView.InvokeRequired) Then
            GridHelper.ClearRowsSafe(Me.gridView)
        Else
            Me.gridView.Rows.Clear()
        End If

        Me.currentIndex = 0
        Me.rowCount = 0

    End Sub

    ''' <summary>
    ''' Points at this form so that the Handles clause below receives the form's own
    ''' ProcessStatusUpdate event. Every OnProcessStatusUpdate call therefore updates statusLabel.
    ''' </summary>
    Private WithEvents ProcessRunner As IProcessStatusNotifier = Me

    Private Sub UpdateStatusLabel(sender As Object, e As ProcessStatusEventArgs) Handles ProcessRunner.ProcessStatusUpdate
        Me.statusLabel.Text = e.StatusText
    End Sub

    Private Sub OnListViewItemChanged(ByVal item As System.Windows.Forms.ListViewItem, ByVal itemIndex As Integer)

    End Sub

#Region "Command Manager"

    ''' <summary>
    ''' Enables buttons from the task row count alone, ignoring lock state. If counting throws, the
    ''' count is treated as 0, so all row-dependent buttons are disabled. Refresh always stays
    ''' enabled, and the move buttons also need rowCount above 0.
    ''' </summary>
    Private Sub RefreshTaskControls()

        Dim hasRows As Boolean
        Dim taskCount As Integer = 0
        hasRows = False
        Try
            taskCount = Me.ActivityGrid.TaskRows.Count

        Catch ex As Exception
            taskCount = 0
        Finally
            hasRows = (taskCount <> 0)
        End Try

        Me.startButton.Enabled = hasRows
        Me.stopButton.Enabled = hasRows
        Me.addButton.Enabled = hasRows
        Me.editButton.Enabled = hasRows
        Me.refreshButton.Enabled = True
        Me.deleteButton.Enabled = hasRows
        Me.runButton.Enabled = hasRows
        Me.moveUpButton.Enabled = hasRows And Me.rowCount > 0
        Me.moveDownButton.Enabled = hasRows And Me.rowCount > 0
        Me.exportButton.Enabled = hasRows
        Me.importButton.Enabled = hasRows
        Me.copyButton.Enabled = hasRows
        Me.pasteButton.Enabled = hasRows
        Me.previewButton.Enabled = hasRows
        Me.logButton.Enabled = hasRows

        ' Scheduling is always off here; only ApplyControlState can enable it.
        Me.scheduleMenuItem.Enabled = False

        Me.UpdateCommandState()

        Me.Text = ProductInfo.ProductTitle
        Me.OnProcessStatusUpdate(StringTable.ReadyStatus)
    End Sub

    ''' <summary>
    ''' Disables every command except Refresh, which remains the way to reload.
    ''' </summary>
    Private Sub DisableAllControls()

        Me.startButton.Enabled = False
        Me.stopButton.Enabled = False
        Me.addButton.Enabled = False
        Me.editButton.Enabled = False
        Me.refreshButton.Enabled = True
        Me.deleteButton.Enabled = False
        Me.runButton.Enabled = False
        Me.moveUpButton.Enabled = False
        Me.moveDownButton.Enabled = False
        Me.exportButton.Enabled = False
        Me.importButton.Enabled = False
        Me.copyButton.Enabled = False
        Me.pasteButton.Enabled = False
        Me.previewButton.Enabled = False
        Me.logButton.Enabled = False

        Me.scheduleMenuItem.Enabled = False
        Me.pauseButton.Enabled = False
        Me.resumeButton.Enabled = False
        Me.cancelButton.Enabled = False
        Me.closeButton.Enabled = False
        Me.helpButton.Enabled = False
        Me.Text = ProductInfo.ProductTitle
        Me.OnProcessStatusUpdate(StringTable.ReadyStatus)
    End Sub

    ''' <summary>
    ''' Lock-aware version of RefreshTaskControls. isLocked disables add, edit, copy and paste and
    ''' appends the read-only suffix to the title. The move buttons depend only on rowCount.
    ''' </summary>
    Private Sub ApplyControlState(ByVal TaskGridActivityLogPath As String, Optional isLocked As Boolean = False)

        Dim hasRows As Boolean
        Dim canEdit As Boolean
        Dim taskCount As Integer = 0
        Dim eventcount As Integer = 0
        hasRows = False
        canEdit = False
        Try
            taskCount = Me.ActivityGrid.TaskRows.Count
            eventcount = knownRows.Count
        Catch ex As Exception
            taskCount = 0
            eventcount = 0
        Finally
            hasRows = (taskCount <> 0)
            canEdit = (Not isLocked)
        End Try

        Me.startButton.Enabled = hasRows
        Me.stopButton.Enabled = hasRows
        Me.deleteButton.Enabled = hasRows
        Me.runButton.Enabled = hasRows
        Me.addButton.Enabled = canEdit
        Me.editButton.Enabled = canEdit
        Me.moveUpButton.Enabled = Me.rowCount > 0
        Me.moveDownButton.Enabled = Me.rowCount > 0
        Me.exportButton.Enabled = hasRows
        Me.importButton.Enabled = hasRows
        Me.previewButton.Enabled = hasRows
        Me.logButton.Enabled = hasRows
        Me.copyButton.Enabled = canEdit
        Me.pasteButton.Enabled = canEdit

        ' Scheduling is enabled only when the file exists and no scheduled task exists for it. For
        ' example, file present and task present gives Not (False OrElse True), which is False.
        Me.scheduleMenuItem.Enabled = Not (Not FileExistsInDirectory(TaskGridActivityLogPath) OrElse Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskExists(TaskGridActivityLogPath, True))

        Me.UpdateCommandState()

        If canEdit Then
            Me.Text = ProductInfo.ProductTitle
        Else
            Me.Text = ProductInfo.ProductTitle & StringTable.ReadOnlySuffix
        End If

        Me.OnProcessStatusUpdate(StringTable.ReadyStatus)
    End Sub

#End Region

    ''' <summary>
    ''' Refresh paints the form before the slower startup work runs. The templates file is exported
    ''' only when it is missing.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            Me.Refresh()
            UpdateUsageDisplay()

            If Not File.Exists(AppEnvironment.TemplatesDirectory & StringTable.TemplatesFileName) Then
                ExportTemplates()
            End If

            ' Counts as evaluation when the product is a trial or its evaluation type is None.
            Dim isEvaluation As Boolean = ProductInfo.IsTrial Or ProductInfo.EvalType = Pelvera.Windows.Application.Usage.EvalTypeEnum.None
            Dim noLicense As Boolean = False
            If ProductInfo.LicenseKey IsNot Nothing AndAlso ProductInfo.LicenseKey.Trim() <> "" Then
                noLicense = False
            Else
                noLicense = True
            End If

            ' The task list is loaded in every branch before any dialog appears. The license form
            ' is shown when the product is an evaluation, has no key, is expired or invalid, or
            ' fails LicenseValidator. Only a fully valid license goes on to CheckActivation.
            If isEvaluation Or noLicense Or ProductInfo.EvalType = Pelvera.Windows.Application.Usage.EvalTypeEnum.Expired Or ProductInfo.EvalType = Pelvera.Windows.Application.Usage.EvalTypeEnum.Invalid Then
                LoadTaskList()
                Dim activationForm As New LicenseForm
                activationForm.ShowDialog()
            Else
                If Not LicenseValidator.IsValid() Then
                    LoadTaskList()
                    Dim activationForm As New LicenseForm
                    activationForm.ShowDialog()
                Else
                    LoadTaskList()
                    CheckActivation()
                End If
            End If

        Catch ex As Exception
            ErrorLogHost.Instance().WriteToLog(StringTable.LogSource, StringTable.OnShownError, ex.Message)
        Finally
            ' Runs in Finally, so the base handler, and with it the Shown event, runs even when
            ' startup fails.
            MyBase.OnShown(e)
        End Try
    End Sub

End Class
End Namespace
