' A wizard page where the user picks a lookup file, often a spreadsheet, and optionally a sheet in
' it; the file is checked, and the choice is written back into the task settings. Load takes
' TaskSettings from the navigator, fills the file box, restores the sheet and the date and time
' formats, then runs a check if a name is present; Save writes the fields back. Every check goes
' through ExtractMetadataFile, which starts processStatusUpdater; its ProcessStart handler leaves
' the result in _extractionCompleted and _totalRecordCount for ExtractMetadataFile to read.
' _isDuringBrowseButtonClickEvent is raised while the code itself sets the file name or the batch
' checkbox, so change handlers neither run a second check nor clear the view.
Imports System.Data.OleDb
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.UIManagement.Dialogs

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Public Class LookupFileView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Set by the constructor, then replaced in Load by the navigator's TaskSettings, which is the
    ''' object Save writes to.
    ''' </summary>
    Private _taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    Private _folderOptions As Pelvera.XPlica.Exporting.Model.FolderOptions
    Private _externalTable As DataTable
    ''' <summary>
    ''' Only backs TaskType; the batch logic below reads _taskSettings.TaskType instead.
    ''' </summary>
    Private _taskType As String

#Region "Constructors.."
    ''' <summary>
    ''' The settings passed in are used only until Load swaps in the navigator's copy.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)


        ' This call is required by the WindowsFormsDesigner.
        _taskSettings = settings
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

    Private m_ItemCheckedByCode As Boolean = False
    ''' <summary>
    ''' Guard flag raised by Browse_Button_Click and LoadBatchPanel and lowered in their Finally
    ''' blocks; the sheet selection and batch checkbox handlers skip their work while it is True.
    ''' </summary>
    Private _isDuringBrowseButtonClickEvent As Boolean = False
    Private selectAllByCode As Boolean = False

#Region "properties..."
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Or evaluates both sides, so the wizard-object check runs even on the last page;
            ' Finish is offered on the last page or for a new wizard object.
            Return (Me.Navigator.NextViewName = String.Empty Or TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm))
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Going back does not run Validate, so a failed file check never blocks Back.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property


    Public Property TaskType() As String
        Get
            Return _taskType
        End Get
        Set(ByVal Value As String)
            _taskType = Value
        End Set
    End Property
#End Region

#Region "Class level code"
    ''' <summary>
    ''' Runs on every edit of the name. Each edit disables the sheet panel and clears the error. A
    ''' non-blank name that ends with neither StringConstants.xls nor StringConstants.xlsx empties
    ''' the sheet list. A matching name reloads the sheets. A blank name leaves the list as it was.
    ''' </summary>
    Private Sub FileNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        ClearError()
        Me.IsDirty = True
        If Trim(txtFileName.Text) <> "" Then
            If (Not txtFileName.Text.ToLower.EndsWith(StringConstants.xls, StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Not txtFileName.Text.ToLower.EndsWith(StringConstants.xlsx, StringComparison.InvariantCultureIgnoreCase)) Then
                cboSheetName.Items.Clear()
            Else
                SheetNamePanel.Enabled = True
                Cursor.Current = Cursors.WaitCursor
                LoadSheets()
                Cursor.Current = Cursors.Default
                ' The list is empty when LoadSheets failed, because it clears the list before
                ' reading, so the combo stays disabled after an error.
                cboSheetName.Enabled = (cboSheetName.Items.Count > 0)
                Me.IsDirty = True
                If cboSheetName.Enabled Then
                    ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so
                    ' no check runs here; Browse, Load and the user's own sheet choice start it.
                    cboSheetName.SelectedIndex = 0
                    ClearError()
                End If
            End If
        End If
    End Sub

    Private Sub SheetNameComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboSheetName.SelectionChangeCommitted
        Me.IsDirty = True
        ClearError()
        ' While Browse is running, its own ExtractMetadataFile call does the check, so none is
        ' started here.
        If Me._isDuringBrowseButtonClickEvent = False Then
            Try
                cmdClear.Enabled = True
                StatusLabel.Text = ""
                ' Failures are only logged; the page's state is carried by whether
                ' cmdViewExtractedMetadata ends up enabled, which Validate reads.
                ExtractMetadataFile()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_SOURCE, StringConstants.LOG_CATEGORY, ex.Message)
            End Try
        End If
    End Sub

    Private Sub DateAndTimeFormat_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDateFormat.SelectionChangeCommitted, cboTimeFormat.SelectionChangeCommitted
        Me.IsDirty = True
    End Sub

    Private Sub Browse_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Try
            _isDuringBrowseButtonClickEvent = True
            If LookupFileSelectorDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                ' CurrentDirectory is set back to CommonAppDataPath on both branches before
                ' anything else can read it.
                System.Environment.CurrentDirectory = TaskManagerBase.CommonAppDataPath
                Exit Sub
            Else
                System.Environment.CurrentDirectory = TaskManagerBase.CommonAppDataPath
                Me.IsDirty = True
                ClearError()
                Refresh()
                ' Setting Text raises TextChanged, which loads the sheet list and selects the
                ' first sheet before the check below runs on it.
                txtFileName.Text = LookupFileSelectorDialog.FileName
                cmdClear.Enabled = True
                StatusLabel.Text = ""
                ' An error on the text box here comes from LoadSheets reporting a bad file through
                ' TextChanged; the view button is then disabled, which makes Validate fail while
                ' Clear stays enabled.
                If GetError(txtFileName) = "" Then
                    ExtractMetadataFile()
                Else
                    cmdViewExtractedMetadata.Enabled = False
                End If
                ' Rechecks the batch box from whether the chosen file equals the batch file; with
                ' the guard flag raised, its handler neither checks the file nor clears the view.
                InvalidateBatchFileAsMetadata()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_SOURCE, StringConstants.LOG_CATEGORY2, ex.Message)
            ShowErrorMessage(txtFileName, ex.Message, My.Resources.ErrorMessage_FILE_NAME_FIELD, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Any exception resets the whole view, leaving an empty name that Validate accepts.
            ClearLookupFileView()
        Finally
            ' Lowered in Finally so that an exception cannot leave the change handlers suppressed.
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' The viewer reads pages through _taskSettings.Lookup, so the current file name in lowercase
    ''' and the sheet are copied into it first; RowCount is the count from the last check.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim _dataFileviewerDialog As New DataFileViewerDialog
        _taskSettings.Lookup.FileName = txtFileName.Text.ToLower
        _taskSettings.Lookup.SheetName = cboSheetName.Text.ToString
        _dataFileviewerDialog.RowCount = _totalRecordCount
        _dataFileviewerDialog.DataFilePageReader = _taskSettings.Lookup
        _dataFileviewerDialog.ShowDialog()
        Me.FindForm.Refresh()
    End Sub

    Private Sub Clear_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        ClearLookupFileView()
    End Sub

    Private Sub ColumnsListBox_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        ' Checks made while m_ItemCheckedByCode is True do not mark the page dirty.
        If m_ItemCheckedByCode = False Then
            Me.IsDirty = True
            ClearError()
            Select Case e.NewValue
                Case CheckState.Checked
                Case CheckState.Unchecked
            End Select
        End If
    End Sub

    Private Sub lbColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
        ClearError()
        selectAllByCode = True
        selectAllByCode = False
    End Sub

    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Changes made while selectAllByCode is True are not treated as user edits.
        If Not selectAllByCode Then
            Me.IsDirty = True
            ClearError()
        End If
    End Sub

    ''' <summary>
    ''' Acts only for batch tasks. Checking copies the batch file name into the box, and TextChanged
    ''' loads its sheets. The check is skipped while the guard flag is raised or before the view has
    ''' loaded, because Load runs its own. Unchecking by the user clears the view.
    ''' </summary>
    Private Sub UseBatchFileAsMetadataCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseBatchFileAsMetadataCheckBox.CheckedChanged
        If (Me._taskSettings.TaskType = StringConstants.TASK_TYPE_BATCH) Then
            If UseBatchFileAsMetadataCheckBox.Checked Then
                txtFileName.Text = _taskSettings.BatchOptions.BatchFileName
                If Me._isDuringBrowseButtonClickEvent = False And Me.IsLoaded Then
                    Try
                        cmdClear.Enabled = True
                        StatusLabel.Text = ""
                        ExtractMetadataFile()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_SOURCE, StringConstants.DLGMSG_07, ex.Message)
                    Finally
                        Me.IsDirty = True
                    End Try
                End If
            ElseIf Me._isDuringBrowseButtonClickEvent = False Then
                ' ClearLookupFileView sets the box to False again, but it is already False, so
                ' CheckedChanged is not raised a second time.
                ClearLookupFileView()
            End If
            Me.IsDirty = True
            ' Grey text in the file box shows that the batch file is in use.
            InvalidateBatchPanel()
        End If
    End Sub

    Private Sub ImportAllOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
        ClearError()
    End Sub

    Private Sub ImportOptionCheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.IsDirty = True
        ClearError()
    End Sub
#End Region

#Region "Base overrides"
    ''' <summary>
    ''' Order matters. LoadBatchPanel sets the file name first, so TextChanged fills the sheet list
    ''' before the saved sheet is looked up. The formats are restored next, and the check runs last,
    ''' against the restored sheet. Painting is locked with LockWindowUpdate for the whole load and
    ''' unlocked in Finally.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            DuplicationGroupBox.Visible = True
            GridView.LockWindowUpdate(Me.Handle)
            _taskSettings = CType(Me.Navigator, ITaskContext).TaskSettings
            LoadBatchPanel()
            ' With no saved sheet, the combo keeps the first sheet that TextChanged selected.
            If _taskSettings.Lookup.MetadataSheet <> "" Then
                ' The saved sheet is restored only when the sheet list loaded; with an empty list
                ' it is not shown.
                If (cboSheetName.Items.Count > 0) Then
                    ' FindStringExact matches the whole name and returns -1 when nothing matches.
                    ' A name missing from the list, as a sheet typed through the hidden-sheet
                    ' button, is added to it, as that button does.
                    If (cboSheetName.FindStringExact(_taskSettings.Lookup.MetadataSheet) < 0) Then
                        cboSheetName.Items.Add(_taskSettings.Lookup.MetadataSheet)
                    End If
                    cboSheetName.Text = _taskSettings.Lookup.MetadataSheet
                End If
            End If
            ' Index 0 stands for no format, matching Save, which stores "" for index 0.
            If _taskSettings.Lookup.DateFormat = "" Then
                Me.cboDateFormat.SelectedIndex = 0
            Else
                Me.cboDateFormat.Text = _taskSettings.Lookup.DateFormat
            End If
            If _taskSettings.Lookup.TimeFormat = "" Then
                Me.cboTimeFormat.SelectedIndex = 0
            Else
                Me.cboTimeFormat.Text = _taskSettings.Lookup.TimeFormat
            End If

            If txtFileName.Text.Trim <> String.Empty Then
                ExtractMetadataFile()
            End If

            With _taskSettings.Lookup

                Select Case .MetadataOption
                    Case Exporting.Model.MetadataOptions.AllFields

                    Case Else
                        SetAllSelected(False)
                End Select
                If .MetadataFile <> String.Empty Then
                    Me.DuplicationGroupBox.Visible = True
                End If

                If _taskSettings.Metadata.OverrideSharePointColumns = True Then

                Else

                End If

            End With
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_SOURCE, StringConstants.LOG_CATEGORY3, ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()
            ' Runs after MyBase.Load, so a new batch task is marked dirty after the base view has
            ' loaded.
            EndBatchPanelLoad()
        End Try
    End Sub


    ''' <summary>
    ''' Fails only when a name is entered, Clear is enabled and the view button is disabled, meaning
    ''' the last check or Browse failed. A name typed right after Clear passes, because typing does
    ''' not enable Clear, and an empty name always passes.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Not String.IsNullOrEmpty(txtFileName.Text.Trim()) AndAlso cmdClear.Enabled AndAlso Not cmdViewExtractedMetadata.Enabled Then
            ShowErrorMessage(txtFileName, My.Resources.ErrorMessage_LOOKUP_FILE_INVALID_DATA, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try
            _taskSettings.Lookup.MetadataFile = txtFileName.Text
            ' The panel is enabled only after TextChanged saw a spreadsheet name, so other files
            ' are saved with no sheet.
            If SheetNamePanel.Enabled Then
                _taskSettings.Lookup.MetadataSheet = cboSheetName.Text
            Else
                _taskSettings.Lookup.MetadataSheet = ""
            End If
            If cboDateFormat.SelectedIndex = 0 Then
                _taskSettings.Lookup.DateFormat = ""
            Else
                _taskSettings.Lookup.DateFormat = cboDateFormat.Text
            End If
            If cboTimeFormat.SelectedIndex = 0 Then
                _taskSettings.Lookup.TimeFormat = ""
            Else
                _taskSettings.Lookup.TimeFormat = cboTimeFormat.Text
            End If
            ' These three values are written on every save, whatever the page shows.
            _taskSettings.Lookup.MetadataUserIDQueryType = Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.Email
            _taskSettings.Lookup.MetadataOption = Exporting.Model.MetadataOptions.AllFields
            _taskSettings.Metadata.OverrideSharePointColumns = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_SOURCE, StringConstants.LOG_MESSAGE, ex.Message)
        Finally
            ' In Finally, so the navigator is marked dirty and the base save runs even when a
            ' write above threw.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region "Helper methods..."
    ''' <summary>
    ''' Clears first so that a failed read leaves an empty list; the error is set on the text box,
    ''' where Browse reads it through GetError.
    ''' </summary>
    Private Sub LoadSheets()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray)
        Catch ex As Exception
            ShowErrorMessage(txtFileName, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub SetAllSelected(ByVal Selected As Boolean)
    End Sub

    ''' <summary>
    ''' Reads _extractionCompleted right after StartProcess, so it relies on the ProcessStart
    ''' handler having finished by then. Painting is unlocked for the progress display, then locked
    ''' while the controls are enabled, and unlocked again at the end. On success a count of 250
    ''' shows as "250" followed by StringConstants.ENTRIES_FOUND.
    ''' </summary>
    Private Sub ExtractMetadataFile()
        Dim extractionCompleted As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()
        Me.processStatusUpdater.StartProcess(Me, "", Nothing)
        extractionCompleted = Me._extractionCompleted
        Me.Refresh()
        GridView.LockWindowUpdate(Me.Handle)
        cmdViewExtractedMetadata.Enabled = extractionCompleted
        cmdClear.Enabled = True
        DateAndTimeFormatLabel.Enabled = extractionCompleted
        cboDateFormat.Enabled = extractionCompleted
        cboTimeFormat.Enabled = extractionCompleted

        If extractionCompleted Then
            StatusLabel.Text = Me._totalRecordCount & StringConstants.ENTRIES_FOUND
            Me.DuplicationGroupBox.Enabled = True
            Me.DuplicationGroupBox.Visible = True
        Else
            StatusLabel.Text = ""
            ' On failure the duplication group is disabled but keeps its current visibility.
            Me.DuplicationGroupBox.Enabled = False
        End If
        Me.Cursor = Cursors.Default
        GridView.LockWindowUpdate(IntPtr.Zero)
        Me.Refresh()

    End Sub

    Private Sub InvalidateBatchPanel()
        Me.BatchPanel.Visible = (Me._taskSettings.TaskType = StringConstants.TASK_TYPE_BATCH)
        ' IIf returns Object, which is converted to Color when assigned.
        Me.txtFileName.ForeColor = IIf(Me.UseBatchFileAsMetadataCheckBox.Checked, Drawing.Color.FromKnownColor(KnownColor.GrayText), Drawing.Color.FromKnownColor(KnownColor.WindowText))
    End Sub

    ''' <summary>
    ''' The guard flag keeps the text and checkbox changes made here from starting a check or
    ''' clearing the view. A new batch task, with an empty TaskName, falls back to the batch file:
    ''' with MetadataFile "" the box gets BatchFileName, and InvalidateBatchFileAsMetadata then
    ''' checks the batch box.
    ''' </summary>
    Private Sub LoadBatchPanel()
        Try
            _isDuringBrowseButtonClickEvent = True
            If String.IsNullOrEmpty(Me._taskSettings.TaskName) AndAlso Me._taskSettings.TaskType = StringConstants.TASK_TYPE_BATCH Then
                If String.IsNullOrEmpty(Me._taskSettings.Lookup.MetadataFile) Then
                    Me.txtFileName.Text = Me._taskSettings.BatchOptions.BatchFileName
                Else
                    Me.txtFileName.Text = Me._taskSettings.Lookup.MetadataFile
                End If
            Else
                Me.txtFileName.Text = Me._taskSettings.Lookup.MetadataFile
            End If


            Me.InvalidateBatchFileAsMetadata()
            Me.InvalidateBatchPanel()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_MESSAGE, StringConstants.DLGMSG_09, ex.Message)
        Finally
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    Private Sub EndBatchPanelLoad()
        ' Uses the same condition as LoadBatchPanel, so a new batch task whose file was filled in
        ' by default counts as changed.
        If String.IsNullOrEmpty(Me._taskSettings.TaskName) AndAlso Me._taskSettings.TaskType = StringConstants.TASK_TYPE_BATCH Then
            Me.IsDirty = True
        End If
    End Sub

    Private Sub InvalidateBatchFileAsMetadata()
        ' Compares without regard to case, so a chosen name that differs from the batch file only
        ' in letter case still checks the box.
        Me.UseBatchFileAsMetadataCheckBox.Checked = String.Equals(_taskSettings.BatchOptions.BatchFileName, txtFileName.Text, StringComparison.InvariantCultureIgnoreCase)
    End Sub
    ''' <summary>
    ''' Leaves the name empty and Clear disabled, both of which make Validate pass.
    ''' </summary>
    Private Sub ClearLookupFileView()
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        DateAndTimeFormatLabel.Enabled = False
        cboDateFormat.Enabled = False
        cboTimeFormat.Enabled = False
        StatusLabel.Text = ""
        UseBatchFileAsMetadataCheckBox.Checked = False
        Me.IsDirty = True
        ClearError()
        Me.DuplicationGroupBox.Enabled = False
    End Sub

#End Region

#Region "Process Status updater..."
    ''' <summary>
    ''' Its ProcessStart event does the actual file check for ExtractMetadataFile.
    ''' </summary>
    Private WithEvents processStatusUpdater As New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)
    ''' <summary>
    ''' Written only by the ProcessStart handler and read by ExtractMetadataFile.
    ''' </summary>
    Private _extractionCompleted As Boolean = False
    ''' <summary>
    ''' Passed to IsValidMetadataTable; the status text and the viewer's RowCount show it as the row
    ''' count.
    ''' </summary>
    Private _totalRecordCount As Long = 0
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Reset first so that an exception, or a check that never runs, reads as failure.
        Me._extractionCompleted = False
        Try
            processStatusUpdater.OnProcessStatusUpdate(StringConstants.ROW_VALIDATION_STARTED)
            processStatusUpdater.MarqueeStyle = True
            _extractionCompleted = _taskSettings.Lookup.IsValidMetadataTable(txtFileName.Text.ToLower, cboSheetName.Text.ToString, _totalRecordCount)
        Catch ex As Exception
            Me._extractionCompleted = False
            ' The message box is owned by the progress UI so that it appears above it; the failure
            ' then shows as a disabled view button.
            MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try

    End Sub

#End Region

#Region "Extension Options"
    ''' <summary>
    ''' Shows the sample CSV embedded in the assembly. GetManifestResourceStream returns Nothing for
    ''' an unknown name, hence the check in Finally, which closes the stream whether or not
    ''' ShowFileStream succeeded.
    ''' </summary>
    Private Sub LaunchCSVMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchCSVMenuItem.Click
        Dim resourceStream As IO.Stream = Nothing
        Const ResourceName As String = "Pelvera.XPlica.UIManagement.Metadata.csv"
        Try

            resourceStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceName)
            TaskWizardManager.ShowFileStream("Metadata.csv", resourceStream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Does the same as the CSV item, for the embedded sample workbook.
    ''' </summary>
    Private Sub LaunchXLSMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchXLSMenuItem.Click
        Dim resourceStream As IO.Stream = Nothing
        Const ResourceName As String = "Pelvera.XPlica.UIManagement.Metadata.xlsx"
        Try

            resourceStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceName)
            TaskWizardManager.ShowFileStream("Metadata.xlsx", resourceStream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
        End Try

    End Sub
    Private Sub LaunchSampleFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchSampleFileButton.Click
        ' The point is in button coordinates, so (0, Height) opens the menu just below the
        ' button's left edge.
        Me.LaunchSampleFileMenuStrip.Show(LaunchSampleFileButton, New Drawing.Point(0, LaunchSampleFileButton.Height))
    End Sub


    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim sheetName As String = String.Empty
        ' InputBox returns an empty string on Cancel, so cancelling does nothing.
        sheetName = InputBox(My.Resources.Ask_To_Enter_Hidden_Sheet_Name, My.Resources.Ask_To_Enter_Hidden_Sheet_Title)
        If String.IsNullOrEmpty(sheetName) = False Then
            Try
                ' A name already in the list is ignored entirely, with no reselection and no
                ' check; Contains compares strings by exact case.
                If cboSheetName.Items.Contains(sheetName) = False Then
                    Dim itemIndex As Integer = cboSheetName.Items.Add(sheetName)
                    cboSheetName.SelectedIndex = itemIndex
                    ' Called directly because setting SelectedIndex from code does not raise
                    ' SelectionChangeCommitted.
                    ExtractMetadataFile()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringConstants.LOG_SOURCE, StringConstants.LOOKUPFILE_RETREIVAL_ERROR, ex.Message)
            End Try
        End If
    End Sub


    Private Sub UseSPColumnRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region

    Private Delegate Sub ShowErrorMessageCallBack(ByVal textBoxObject As System.Windows.Forms.Control, ByVal errorMessage As String)

End Class

End Namespace
