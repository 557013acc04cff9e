' Wizard step where the user picks a metadata file and, for a workbook, a sheet. The file is read
' through the task's lookup reader, and its columns are offered as a checked list and as the
' reference, attachment and action column choices. Load copies saved choices from the task
' settings into the controls, Validate checks the required choices, and Save writes them back.
' FillColumn starts the ProcessStart handler and then reads the success flag, row count and error
' message that handler leaves. _SheetNameBlankFlag and _InChangeMetadataFilePath stop event
' handlers from reacting while code, not the user, changes controls.
Imports System.IO
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting

Namespace App.FieldMapping
''' <summary>
''' Implements IWizardViewTransition so the hosting wizard can ask which navigation buttons to offer
''' and whether to validate on Back.
''' </summary>
Public Class MetadataImportView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition
    ''' <summary>
    ''' Filled from the wizard host in SetSheetNameStatus; when false, saved column choices replace
    ''' the all-checked default that FillColumn leaves.
    ''' </summary>
    Private _IsNewTask As Boolean = False
    ''' <summary>
    ''' Guard flag: while true, chkSelectAll_CheckedChanged returns at once, so code can sync the
    ''' checkbox to the list without checking or unchecking every item.
    ''' </summary>
    Private _SheetNameBlankFlag As Boolean = False
    ''' <summary>
    ''' The one settings object that every read and write of file, sheet, column and format choices
    ''' goes through; Load replaces the constructor's instance with the navigator's.
    ''' </summary>
    Private _TaskSetting As TaskSettings
    Private _MetadataSettings As MetadataSettings
    Private _FolderOptions As FolderOptions
    Private _LookupColumns As DataTable
    Private _LookupFile As LookupDataFile
    Private _selectedMetadataItems As List(Of String) = New List(Of String)
    Private _AddFillInFieldCollection As List(Of String) = New List(Of String)
    Private _FileAllowFillIn As FillInFieldAppendType
    Private _DateFormatnotExist As Boolean = False
    Private _OnSheetLoadContent As List(Of String) = New List(Of String)
    ''' <summary>
    ''' True while code sets the file path (browse, populate); cboSheetName_SelectedIndexChanged
    ''' then skips its reload, because txtFileName_TextChanged selects the first sheet as a side
    ''' effect.
    ''' </summary>
    Private _InChangeMetadataFilePath As Boolean = False
    ''' <summary>
    ''' Message from the last failed load, set by the ProcessStart handler and shown by FillColumn;
    ''' reset to empty before each attempt.
    ''' </summary>
    Private _ErrorMessage As String = String.Empty
#Region "Members"
    ''' <summary>
    ''' WithEvents so StartProcess calls reach processStatusUpdater_ProcessStart below.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
#End Region
    Private Delegate Sub CheckTextBoxEmpty(ByVal textBoxObject As Control, ByVal errorMessage As String)
    Private Delegate Sub ShowInformationMessage(ByVal textBoxObject As Control, ByVal errorMessage As String)

    ''' <summary>
    ''' Result of the last LoadLookupReader call; FillColumn uses it to enable or disable the panels
    ''' and the preview button.
    ''' </summary>
    Private LoadlookupFileSuccessful As Boolean = False
    ''' <summary>
    ''' Passed to LoadLookupReader, then shown in the status label and handed to the preview dialog
    ''' as its row count.
    ''' </summary>
    Private SelectRowCount As Long = 0
    ''' <summary>
    ''' Stores the given settings before the designer builds the controls; Load later swaps in the
    ''' navigator's settings object.
    ''' </summary>
    Public Sub New(ByVal ViewName As String, ByVal taskSetting As TaskSettings)
        MyBase.New(ViewName)
        _TaskSetting = taskSetting
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub


    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True on the last view, or whenever the host form is not a new-task form, so an existing task
    ''' can be finished from this step. Or evaluates both sides.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return Me.Navigator.NextViewName = String.Empty Or (Not TaskWizard.WizardBase.IsNewTaskForm(Me.ParentForm))
        End Get
    End Property

    ''' <summary>
    ''' Back is offered only when a previous view name exists.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Not Me.Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Next is offered only when a next view name exists.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Not Me.Navigator.NextViewName = String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Going back skips Validate, so the user can leave this step with incomplete choices.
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
        Set(ByVal value As String)
            _taskType = value
        End Set
    End Property
    Private _taskType As String

    ''' <summary>
    ''' Reapplies the saved column selection after FillColumn has checked every column. For an
    ''' existing task, unticking chkSelectAll fires its handler (the guard is false), which unchecks
    ''' every item, so only saved names stay checked. If the box was already unticked, no change
    ''' event fires and nothing is unchecked. Saved names missing from the list are skipped (IndexOf
    ''' gives -1).
    ''' </summary>
    Private Sub SetSheetNameStatus()
        Try
            ' If the parent form is not a WizardHost the cast throws, and the outer catch logs it
            ' and skips the rest.
            Dim checkNewTask As TaskWizard.WizardHost = CType(ParentForm, TaskWizard.WizardHost)
            _IsNewTask = checkNewTask.WizardBaseObject.IsNewTask
            If _TaskSetting.Metadata.selectedColumns.Count >= 0 And _IsNewTask = False Then
                chkSelectAll.Checked = False
            End If
            ' Select Each lookup column
            For Each selectColumn As String In _TaskSetting.Metadata.selectedColumns
                Try
                    Dim itemIndex As Integer
                    itemIndex = LBColumns.Items.IndexOf(selectColumn)
                    If Not itemIndex.Equals(-1) Then
                        LBColumns.SetItemChecked(itemIndex, True)
                    End If
                    ' Once every item is checked, select-all is ticked under the guard so its
                    ' handler does not recheck everything. Example: three columns, saved A, B, C;
                    ' after C, 3 = 3 and the box is ticked.
                    If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                        _SheetNameBlankFlag = True
                        chkSelectAll.Checked = True
                        _SheetNameBlankFlag = False
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SetSheetNameStatusItemError(), ex.Message)
                End Try
            Next
            ' Count label always reflects the final checked count, even if some names failed to
            ' apply.
            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SetSheetNameStatusError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the item whose text matches exactly, else index 0, which is the placeholder added by
    ''' ComboBoxReset. Example: saved reference "Ref" no longer in the file, so index 0 is chosen
    ''' and Save then stores ReferenceOption False with an empty column. An empty combo is left
    ''' unselected.
    ''' </summary>
    Private Sub SetComboBoxItem(ByVal cbo As ComboBox, ByVal selectText As String)
        Try
            Dim sItemText As String
            Dim nSelectItem As Integer
            sItemText = selectText
            nSelectItem = cbo.FindStringExact(sItemText)
            If nSelectItem < 0 Then
                nSelectItem = 0
            End If

            'Select item in combo, in case item not exist using default
            If cbo.Items.Count > 0 Then cbo.SelectedIndex = nSelectItem
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SetComboBoxItemModule(), ResourceStrings.SetComboBoxItemError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Common code part of reseting the combo box controls Attachement,Action,ReferenceComboBox
    ''' </summary>
    Private Sub ComboBoxReset()
        Me.AttachmentComboBox.Items.Clear()
        Me.AttachmentComboBox.Items.Add(ResourceStrings.SelectItem())
        Me.ActionComboBox.Items.Clear()
        Me.ActionComboBox.Items.Add(ResourceStrings.SelectItem())
        Me.ReferenceComboBox.Items.Clear()
        Me.ReferenceComboBox.Items.Add(ResourceStrings.SelectItem())
    End Sub

    ' The Combo box control is filled with the data in the table
    Private Sub ComboBoxItemAdd(ByVal itemName As String)
        'Add lookup column to the dropdowns
        If itemName.ToLower() <> ResourceStrings.ExcludedColumn() Then
            Me.AttachmentComboBox.Items.Add(itemName)
            Me.ActionComboBox.Items.Add(itemName)
        End If
        Me.ReferenceComboBox.Items.Add(itemName)
    End Sub

    ''' <summary>
    ''' Resetting the Combo Box Controls AttachmentComboBox,ReferenceComboBox,ActionComboBox to default
    ''' </summary>
    Private Sub ComboBoxDefault()
        AttachmentComboBox.SelectedIndex = 0
        ActionComboBox.SelectedIndex = 0
        ReferenceComboBox.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Replaces the saved list with the checked items in list order; no checked items yields an
    ''' empty list.
    ''' </summary>
    Private Sub copySelectedColumns()
        Try
            _TaskSetting.Metadata.selectedColumns.Clear()
            For Each selectedLookup As String In LBColumns.CheckedItems
                _TaskSetting.Metadata.selectedColumns.Add(selectedLookup)
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.CopySelectedColumnsError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every item to the same state; used by the select-all handler.
    ''' </summary>
    Private Sub SetSelectAll(ByVal chkStatus As Boolean)
        Try
            For index As Integer = 0 To LBColumns.Items.Count - 1
                LBColumns.SetItemChecked(index, chkStatus)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SetSelectAllError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears first, so a failed sheet read leaves the combo empty; txtFileName_TextChanged then
    ''' disables the sheet combo.
    ''' </summary>
    Private Sub FillSheetName()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(AppUtilities.ConnectionStrings.GetAllSheets(txtFileName.Text).ToArray())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FillSheetNameModule(), ResourceStrings.FillSheetNameError(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the chosen file and sheet, then rebuilds every column control from the loaded table.
    ''' It runs on browse, on a sheet change, on an added sheet name and on Load when the path
    ''' passes ValidateFilePath.
    ''' </summary>
    Private Sub FillColumn()
        Try
            Dim bReaderCount As Boolean = False
            Me.Cursor = Cursors.WaitCursor
            AppUtilities.ComHandles.SetRedraw(IntPtr.Zero)
            Me.Refresh()
            ' The ProcessStart handler reads txtFileName and cboSheetName and sets
            ' LoadlookupFileSuccessful, _ErrorMessage and SelectRowCount. The lines below read
            ' these at once, so they rely on the handler having finished when StartProcess
            ' returns.
            processStatusUpdater.StartProcess(Me, ResourceStrings.ReadingSampleRecordProcess(), Nothing)
            ' The load error is shown before the panels are updated; the panels then stay disabled
            ' because the success flag is false.
            If Not String.IsNullOrEmpty(_ErrorMessage) Then
                ShowInfo(txtFileName, _ErrorMessage, Title, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            bReaderCount = LoadlookupFileSuccessful
            Me.Refresh()
            AppUtilities.ComHandles.SetRedraw(Me.Handle)
            ' Validate reads a disabled preview button as "metadata not extracted". cmdClear is
            ' enabled even after a failure so the user can reset.
            cmdViewExtractedMetadata.Enabled = bReaderCount
            cmdClear.Enabled = True
            ReferencePanel.Enabled = bReaderCount
            ActionPanel.Enabled = bReaderCount
            AttachmentPanel.Enabled = bReaderCount
            DateTimePanel.Enabled = bReaderCount
            If bReaderCount = True Then
                ' Example: SelectRowCount 25 shows "25" followed by the records-read suffix.
                StatusLabel.Text = SelectRowCount & ResourceStrings.RecordsReadSuffix()
            Else
                StatusLabel.Text = ""
            End If

            Dim lookupData As DataTable = Nothing
            If bReaderCount Then
                ' Columns come from the lookup's ContentTable; if it is Nothing, the existing
                ' lists and combos are left unchanged.
                lookupData = _TaskSetting.Lookup.ContentTable
                If Not lookupData Is Nothing Then
                    'Reset combox control
                    ComboBoxReset()
                    Me.LBColumns.Items.Clear()
                    Me.MetadataColumns.Enabled = True
                    ' Separate Try blocks per column and per target, so one bad column does not
                    ' stop the combos, the list or later columns.
                    For Each lookupColumn As DataColumn In lookupData.Columns
                        Try
                            ComboBoxItemAdd(lookupColumn.ColumnName)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldMappingModule(), ResourceStrings.FillColumnError(), New Object() {ResourceStrings.AddComboBoxColumnError(), ex.Message})
                        End Try
                        Try
                            ' Adding column to the checked list box
                            If Not String.Equals(ResourceStrings.ExcludedListColumn1(), lookupColumn.ColumnName.ToLower(), StringComparison.InvariantCultureIgnoreCase) _
                            AndAlso Not String.Equals(ResourceStrings.ExcludedListColumn2(), lookupColumn.ColumnName.ToLower(), StringComparison.InvariantCultureIgnoreCase) Then
                                Me.LBColumns.Items.Add(lookupColumn.ColumnName, True)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldMappingModule(), ResourceStrings.FillColumnError(), New Object() {ResourceStrings.AddListColumnError(), ex.Message})
                        End Try
                    Next
                    ' Clearing the guard lets ticking select-all run its handler, which checks
                    ' every item and updates the count.
                    _SheetNameBlankFlag = False
                    chkSelectAll.Checked = True
                    lblCounts.Text = LBColumns.CheckedItems.Count.ToString()

                    ' New combo contents start on the placeholder; Load restores saved choices
                    ' afterwards with SetComboBoxItem.
                    ComboBoxDefault()
                End If
            Else
                ' On failure the column list is disabled, and unticking select-all unchecks any
                ' items still there, if the box had been ticked.
                Me.MetadataColumns.Enabled = False
                chkSelectAll.Checked = False
            End If
            Me.Cursor = Cursors.Default
            AppUtilities.ComHandles.SetRedraw(IntPtr.Zero)
            Me.Refresh()

            Me.IsDirty = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldMappingModule(), ResourceStrings.FillColumnError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the path shown for the task. A task with no task file path and the batch-fields action
    ''' falls back to the batch file name when no lookup file is saved. The guard stops the sheet
    ''' handler reloading during the text change, and Finally clears it even on error.
    ''' </summary>
    Private Sub PopulateOtherLookupDetails()
        Try
            _InChangeMetadataFilePath = True
            If String.IsNullOrEmpty(_TaskSetting.GetTaskFilePath()) AndAlso _TaskSetting.GetActionOption() = ResourceStrings.UpdateBatchFieldsOption() Then
                If String.IsNullOrEmpty(_TaskSetting.Lookup.MetadataFile) Then
                    txtFileName.Text = _TaskSetting.BatchOptions.BatchFileName
                Else
                    txtFileName.Text = _TaskSetting.Lookup.MetadataFile
                End If
            Else
                txtFileName.Text = _TaskSetting.Lookup.MetadataFile
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldMappingModule(), ResourceStrings.PopulateOtherLookupDetailsError(), ex.Message)
        Finally
            _InChangeMetadataFilePath = False
        End Try
    End Sub

    ''' <summary>
    ''' Clears the selected file and resets the 'Clear' and "View Extracted Metadata" buttons and the column selections.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetButtonOnFileSelect()
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        ReferencePanel.Enabled = False
        ActionPanel.Enabled = False
        AttachmentPanel.Enabled = False
        DateTimePanel.Enabled = False
        LBColumns.Items.Clear()
        chkSelectAll.Checked = False
        lblCounts.Text = ResourceStrings.LblCountsText()
        ReferenceComboBox.Items.Clear()
        ActionComboBox.Items.Clear()
        AttachmentComboBox.Items.Clear()
        StatusLabel.Text = ""
        IsDirty = True
        RefreshNavigation()
    End Sub

    ''' <summary>
    ''' Order matters. Combos get their placeholders first, then the saved file name, whose
    ''' TextChanged fills the sheet list. Next come the saved sheet, the column load, the saved
    ''' column selection, panel visibility and the saved combo and format choices. Finally always
    ''' calls the base Load, even after an error.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            AppUtilities.ComHandles.SetRedraw(Me.Handle)
            ComboBoxReset()
            ' Takes the navigator's settings object so this view edits the same instance the rest
            ' of the wizard uses; the cast throws if the navigator is another type.
            _TaskSetting = CType(Navigator, ActivityLogExport.NavigatorHost).TaskSettings
            Me.txtFileName.Text = _TaskSetting.Lookup.MetadataFile
            ' Example: saved sheet "Data" at index 2 is shown by text; not found (-1) or at index
            ' 0 both end on index 0.
            If _TaskSetting.Lookup.MetadataSheet <> "" AndAlso (cboSheetName.Items.Count > 0) Then
                'in case the sheet name is not found, default to the 0th index position
                If cboSheetName.FindStringExact(_TaskSetting.Lookup.MetadataSheet) > 0 Then
                    cboSheetName.Text = _TaskSetting.Lookup.MetadataSheet
                Else
                    cboSheetName.SelectedIndex = 0
                End If
                HiddenSheetButton.Enabled = True
            End If
            ' Columns load only when ValidateFilePath returns an empty string for the path.
            If Not (txtFileName.Text.Trim() = String.Empty) Then
                If String.IsNullOrEmpty(ValidateFilePath(txtFileName)) Then
                    FillColumn()
                End If
            End If
            ' Runs after FillColumn so saved selections override the all-checked default.
            SetSheetNameStatus()
            ' Panel visibility follows the action type; other types keep the designer's
            ' visibility. Save later branches on ActionPanel and AttachmentPanel visibility.
            If _TaskSetting.GetBaseActionType() = BaseActionType.Attachment Then
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = False
            ElseIf _TaskSetting.GetBaseActionType() = BaseActionType.StandardActionOnly Then
                DateTimePanel.Visible = False
                AttachmentPanel.Visible = False
                ReferencePanel.Visible = False
                ActionPanel.Visible = True
            ElseIf _TaskSetting.GetBaseActionType() = BaseActionType.AttachmentAndStandardAction Then
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = True
                ' The action column is restored only for the combined type, the one case where
                ' both the action and attachment panels show.
                SetComboBoxItem(ActionComboBox, _TaskSetting.Metadata.ActionColumn)
            End If
            ' The ProcessStart handler acts only on the sample-record process name, so this start
            ' loads nothing in this view.
            If DateTimePanel.Visible = True Then
                processStatusUpdater.StartProcess(Me, ResourceStrings.ReadingOtherLookupDetailsProcess(), Nothing)
            End If

            ' Saved attachment and reference columns are restored only when their option flags are
            ' set; otherwise the placeholder from FillColumn stays.
            If _TaskSetting.Metadata.AttachmentOption Then SetComboBoxItem(AttachmentComboBox, _TaskSetting.Metadata.AttachmentColumn)

            If _TaskSetting.Metadata.ReferenceOption Then SetComboBoxItem(ReferenceComboBox, _TaskSetting.Metadata.ReferenceColumn)

            ' An empty saved format maps to index 0, the reverse of Save, which stores index 0 as
            ' an empty string.
            If _TaskSetting.Lookup.DateFormat = "" Then
                cboDateFormat.SelectedIndex = 0
            Else
                cboDateFormat.Text = _TaskSetting.Lookup.DateFormat
            End If
            If _TaskSetting.Lookup.TimeFormat = "" Then
                cboTimeFormat.SelectedIndex = 0
            Else
                cboTimeFormat.Text = _TaskSetting.Lookup.TimeFormat
            End If
            ' Fill-in settings are forced to None on every load and again on save.
            _TaskSetting.Metadata.AllowFillInSettings = FillInFieldAppendType.None
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldMappingModule(), ResourceStrings.ViewLoadError(), ex.Message)
        Finally
            AppUtilities.ComHandles.SetRedraw(IntPtr.Zero)
            MyBase.Load()

        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, showing a message against the control to
    ''' fix. A reference column is required unless the type is Attachment or StandardActionOnly; an
    ''' action column only for AttachmentAndStandardAction. Example: combined type with a reference
    ''' chosen but action on the placeholder fails at the action check.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        If Trim(txtFileName.Text) = "" Then
            ShowInfo(txtFileName, ResourceStrings.SelectFileMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf cmdViewExtractedMetadata.Enabled = False Then
            ShowInfo(txtFileName, ResourceStrings.ExtractMetadataMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf _TaskSetting.GetBaseActionType() <> BaseActionType.Attachment And _TaskSetting.GetBaseActionType() <> BaseActionType.StandardActionOnly And ReferenceComboBox.SelectedIndex = 0 Then
            ShowInfo(ReferenceComboBox, ResourceStrings.SelectReferenceFieldMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf _TaskSetting.GetBaseActionType() = BaseActionType.AttachmentAndStandardAction And ActionComboBox.SelectedIndex = 0 Then
            ShowInfo(ActionComboBox, ResourceStrings.SelectActionFieldMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes the path to both Lookup and BatchOptions so either consumer sees the same file. The
    ''' sheet is stored only when the sheet panel is enabled (workbook path), else empty. Combo
    ''' index 0 stores the option as False with an empty column. Finally marks the navigator dirty
    ''' and calls the base Save even if an exception occurred.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _TaskSetting.Lookup.MetadataFile = txtFileName.Text
            _TaskSetting.BatchOptions.BatchFileName = txtFileName.Text()
            If SheetNamePanel.Enabled = True Then
                _TaskSetting.Lookup.MetadataSheet = cboSheetName.Text
                _TaskSetting.BatchOptions.BatchSheetName = cboSheetName.Text
            Else
                _TaskSetting.Lookup.MetadataSheet = ""
                _TaskSetting.BatchOptions.BatchSheetName = ""
            End If
            If Me.ReferenceComboBox.SelectedIndex = 0 Then
                _TaskSetting.Metadata.ReferenceOption = False
                _TaskSetting.Metadata.ReferenceColumn = ""
            Else
                _TaskSetting.Metadata.ReferenceOption = True

                _TaskSetting.Metadata.ReferenceColumn = Me.ReferenceComboBox.Text
            End If
            If Me.AttachmentComboBox.SelectedIndex = 0 Then
                _TaskSetting.Metadata.AttachmentOption = False
                _TaskSetting.Metadata.AttachmentColumn = ""

            Else
                _TaskSetting.Metadata.AttachmentOption = True
                _TaskSetting.Metadata.AttachmentColumn = AttachmentComboBox.Text
            End If
            If cboDateFormat.SelectedIndex = 0 Then
                _TaskSetting.Lookup.DateFormat = ""
            Else
                _TaskSetting.Lookup.DateFormat = cboDateFormat.Text
            End If
            If cboTimeFormat.SelectedIndex = 0 Then
                _TaskSetting.Lookup.TimeFormat = ""
            Else
                _TaskSetting.Lookup.TimeFormat = cboTimeFormat.Text
            End If
            copySelectedColumns()
            ' Visible action panel means mixed actions read from the chosen column (empty when the
            ' placeholder is selected).
            If Me.ActionPanel.Visible = True Then
                _TaskSetting.Metadata.StandardActionOption = False
                _TaskSetting.Metadata.MixedActionOption = True
                _TaskSetting.Metadata.ItemAction = ItemActionOptions.Mixed
                _TaskSetting.Metadata.ActionColumn = If(Me.ActionComboBox.SelectedIndex = 0, "", Me.ActionComboBox.Text)
            Else
                ' With neither panel visible the standard action uses the unapproved state; with
                ' attachments visible, ItemAction is left as it was.
                If AttachmentPanel.Visible = False Then
                    _TaskSetting.Metadata.StandardActionOption = True
                    _TaskSetting.Metadata.MixedActionOption = False
                    _TaskSetting.Metadata.ItemAction = ItemActionOptions.UnapprovedState
                    _TaskSetting.Metadata.ActionColumn = ""
                Else
                    _TaskSetting.Metadata.StandardActionOption = True
                    _TaskSetting.Metadata.MixedActionOption = False

                    _TaskSetting.Metadata.ActionColumn = ""
                End If
            End If
            _TaskSetting.Metadata.AllowFillInSettings = FillInFieldAppendType.None
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldMappingModule(), ResourceStrings.SaveError(), ex.Message)
        Finally
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
#Region "processStatusUpdater_ProcessStart Event"
    ''' <summary>
    ''' Runs when FillColumn calls StartProcess. Flags are reset before the attempt so a stale
    ''' success never survives a failed reload. The path is passed lowercased with the current sheet
    ''' text. The marquee is turned off in Finally whatever the outcome.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName
        Select Case processName
            Case ResourceStrings.ReadingSampleRecordProcess()
                LoadlookupFileSuccessful = False
                _ErrorMessage = String.Empty
                Try
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ReadingFileStatus())
                    processStatusUpdater.MarqueeStyle = True
                    LoadlookupFileSuccessful = _TaskSetting.Lookup.LoadLookupReader(txtFileName.Text.ToLower(), cboSheetName.Text.ToString(), SelectRowCount)
                Catch ex As Exception
                    LoadlookupFileSuccessful = False
                    _ErrorMessage = ex.Message
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Based on file name Extension clear or fill the sheetname and column.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        RefreshNavigation()
        IsDirty = True
        'If textbox filename is blank we simply return without doing anything
        If Trim(txtFileName.Text) = "" Then Exit Sub

        ' Extension test is on the lowercased path, so "Book.XLSX" counts as a workbook.
        If txtFileName.Text.ToLower().EndsWith(ResourceStrings.XlsExtension()) = False AndAlso txtFileName.Text.ToLower().EndsWith(ResourceStrings.XlsxExtension()) = False Then
            cboSheetName.Items.Clear()
            Exit Sub
        End If
        SheetNamePanel.Enabled = True
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        FillSheetName()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        cboSheetName.Enabled = (cboSheetName.Items.Count > 0)
        IsDirty = True
        If cboSheetName.Enabled = True Then
            HiddenSheetButton.Enabled = True
            cboSheetName.SelectedIndex = 0
            RefreshNavigation()
        End If

    End Sub
    ''' <summary>
    ''' Browse the file having the metadata 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Try
            _InChangeMetadataFilePath = True
            If LookupFileSelectorDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                ' The file dialog can leave the process current directory changed, so it is
                ' restored to the startup path on both cancel and accept.
                Environment.CurrentDirectory = AppUtilities.CredentialParser.ApplicationStartupPath()
                Exit Sub
            End If
            Environment.CurrentDirectory = AppUtilities.CredentialParser.ApplicationStartupPath()
            IsDirty = True
            RefreshNavigation()
            Me.Refresh()
            txtFileName.Text = LookupFileSelectorDialog.FileName
            cmdClear.Enabled = True
            StatusLabel.Text = ""
            'start to load the column as soon as the metadata file path is selected
            If (String.IsNullOrEmpty(ValidateFilePath(txtFileName))) Then
                FillColumn()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.BrowseModule(), ResourceStrings.BrowseError(), ex.Message)
            ShowInfo(txtFileName, ex.Message, ResourceStrings.BrowseErrorTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ResetButtonOnFileSelect()
        Finally
            _InChangeMetadataFilePath = False
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current file and sheet onto the lookup, then hands the lookup to the dialog as
    ''' its page reader with the last row count; the dialog is disposed after it closes.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim previewDialog As New App.CredentialPrompts.DataPreviewDialog()
        _TaskSetting.Lookup.FileName = txtFileName.Text.ToLower()
        _TaskSetting.Lookup.SheetName = cboSheetName.Text.ToString()
        previewDialog.RowCount = SelectRowCount
        previewDialog.DataFilePageReader = _TaskSetting.Lookup
        previewDialog.ShowDialog()
        previewDialog.Dispose()
        previewDialog = Nothing
        Me.FindForm().Refresh()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ResetButtonOnFileSelect()
    End Sub

    Private Sub ViewSampleMetadataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Opens the sample-format menu just below the button.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New System.Drawing.Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Copies an embedded sample CSV to the working folder and opens it with Process.Start on the
    ''' file path. The combined type and every other non-Attachment type use the mixed-action
    ''' resource. FileMode.Create overwrites an earlier copy. A missing resource (Nothing) does
    ''' nothing. Finally closes the resource and the writer, and closing the writer closes the file
    ''' stream.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim csvFileDataStream As Stream = Nothing
        Dim csvSettingDataStream As StreamReader = Nothing
        Dim fsOutCSV As FileStream = Nothing
        Dim strCSVText As String = Nothing
        Dim swOutDISVData As IO.StreamWriter = Nothing
        Try
            If _TaskSetting.GetBaseActionType() = BaseActionType.Attachment Then
                csvFileDataStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.SampleMetadataResource())

            ElseIf _TaskSetting.GetBaseActionType() = BaseActionType.AttachmentAndStandardAction Then
                csvFileDataStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.SampleMetadataMixedActionResource())
            Else
                csvFileDataStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.SampleMetadataMixedActionResource())
            End If
            If Not csvFileDataStream Is Nothing Then
                If (Not System.IO.Directory.Exists(AppUtilities.CredentialParser.GetWorkingFolder())) Then
                    ' if it doesn't, create it
                    System.IO.Directory.CreateDirectory(AppUtilities.CredentialParser.GetWorkingFolder())
                End If
                fsOutCSV = New FileStream(AppUtilities.CredentialParser.GetWorkingFolder() + ResourceStrings.SampleMetadataFile(), FileMode.Create, FileAccess.ReadWrite)
                csvSettingDataStream = New StreamReader(csvFileDataStream)
                strCSVText = csvSettingDataStream.ReadToEnd()
                swOutDISVData = New StreamWriter(fsOutCSV)
                swOutDISVData.Write(strCSVText)
                If swOutDISVData IsNot Nothing Then
                    swOutDISVData.Flush()
                End If
                Process.Start(AppUtilities.CredentialParser.GetWorkingFolder() + ResourceStrings.SampleMetadataFile())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SampleFileModule(), ResourceStrings.SampleFileError(), ex)
        Finally
            If Not csvFileDataStream Is Nothing Then
                csvFileDataStream.Close()
                csvFileDataStream.Dispose()
                csvFileDataStream = Nothing
            End If
            If swOutDISVData IsNot Nothing Then
                swOutDISVData.Flush()
                swOutDISVData.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the CSV sample, copied as binary. The VB array bound 4096 gives a 4097-byte
    ''' buffer; each pass writes only the count bytes read, and the loop ends when Read returns 0.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim excelFileDataStream As BinaryReader = Nothing
        Dim excelSettingDataStream As Stream = Nothing
        Dim fsOutExcel As FileStream = Nothing
        Dim strExcelText As String = Nothing
        Dim wrtbinary As BinaryWriter = Nothing

        Try
            If _TaskSetting.GetBaseActionType() = BaseActionType.Attachment Then
                excelSettingDataStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.SampleExcelResource())

            ElseIf _TaskSetting.GetBaseActionType() = BaseActionType.AttachmentAndStandardAction Then
                excelSettingDataStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.SampleExcelMixedActionResource())
            Else
                excelSettingDataStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.SampleExcelMixedActionResource())
            End If


            If Not excelSettingDataStream Is Nothing Then
                If (Not System.IO.Directory.Exists(AppUtilities.CredentialParser.GetWorkingFolder())) Then
                    ' if it doesn't, create it
                    System.IO.Directory.CreateDirectory(AppUtilities.CredentialParser.GetWorkingFolder())
                End If
                fsOutExcel = New FileStream(AppUtilities.CredentialParser.GetWorkingFolder() + ResourceStrings.SampleExcelFile(), FileMode.Create, FileAccess.ReadWrite)
                wrtbinary = New BinaryWriter(fsOutExcel)
                If wrtbinary IsNot Nothing Then
                    Dim buffer() As Byte = New [Byte](4096) {}
                    Dim count As Integer = excelSettingDataStream.Read(buffer, 0, buffer.Length)
                    While (count > 0)
                        wrtbinary.Write(buffer, 0, count)
                        System.Array.Clear(buffer, 0, buffer.Length)
                        count = excelSettingDataStream.Read(buffer, 0, buffer.Length)
                    End While
                End If
                If wrtbinary IsNot Nothing Then
                    wrtbinary.Flush()
                End If
                Process.Start(AppUtilities.CredentialParser.GetWorkingFolder() + ResourceStrings.SampleExcelFile())
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SampleFileModule(), ResourceStrings.SampleFileError(), ex)
        Finally
            If Not excelSettingDataStream Is Nothing Then
                excelSettingDataStream.Close()
                excelSettingDataStream.Dispose()
                excelSettingDataStream = Nothing
            End If

            If wrtbinary IsNot Nothing Then
                wrtbinary.Flush()
                wrtbinary.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user type a sheet name that is not listed. An empty result (including Cancel) or a
    ''' name already listed is ignored; Contains is case-sensitive, so "sheet1" is added beside
    ''' "Sheet1". Selecting the new entry also raises cboSheetName_SelectedIndexChanged.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim SheetName As String = String.Empty
        SheetName = InputBox(ResourceStrings.EnterSheetNamePrompt(), ResourceStrings.AddSheetNameTitle())
        If String.IsNullOrEmpty(SheetName) = False And cboSheetName.Items.Contains(SheetName) = False Then
            Dim nidx As Integer = cboSheetName.Items.Add(SheetName)
            cboSheetName.SelectedIndex = nidx
            FillColumn()
        End If
    End Sub

    ''' <summary>
    ''' A user-chosen sheet reloads the columns; skipped while code sets the path under the guard.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSheetName.SelectedIndexChanged
        If _InChangeMetadataFilePath = False Then
            RefreshNavigation()
            If (String.IsNullOrEmpty(ValidateFilePath(txtFileName))) Then
                FillColumn()
            End If
            IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' RefreshNavigation lets the wizard re-query which buttons to offer after the choice changes.
    ''' </summary>
    Private Sub ReferenceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ReferenceComboBox.SelectedIndexChanged
        IsDirty = True
        RefreshNavigation()

    End Sub

    Private Sub ActionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ActionComboBox.SelectedIndexChanged
        IsDirty = True
        RefreshNavigation()

    End Sub
    Private Sub cboTimeFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTimeFormat.SelectedIndexChanged
        IsDirty = True
    End Sub

    Private Sub cboDateFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDateFormat.SelectedIndexChanged
        IsDirty = True
    End Sub


    ''' <summary>
    ''' Skipped while code syncs the checkbox under the guard; otherwise a user click checks or
    ''' unchecks every column.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If _SheetNameBlankFlag Then Exit Sub
            IsDirty = True
            SetSelectAll(chkSelectAll.Checked)
            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SelectAllError(), ex.Message)
        End Try
    End Sub

    Private Sub LBColumns_ItemCheck(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' S toggles the focused item. With no item selected, SelectedIndex is -1 and the call throws,
    ''' which is logged. Any key then re-syncs select-all and the count under the guard.
    ''' </summary>
    Private Sub LBColumns_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LBColumns.KeyDown
        Try
            If e.KeyCode = Keys.S Then
                If LBColumns.GetItemChecked(LBColumns.SelectedIndex) = True Then
                    LBColumns.SetItemChecked(LBColumns.SelectedIndex, False)
                Else
                    LBColumns.SetItemChecked(LBColumns.SelectedIndex, True)
                End If
            End If
            IsDirty = True
            _SheetNameBlankFlag = True
            If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
            _SheetNameBlankFlag = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ColumnsKeyDownError(), ex.Message)
        Finally
            IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Mouse capture ends after a click on an item, so select-all and the count are re-synced then;
    ''' the guard stops the checkbox handler from changing every item.
    ''' </summary>
    Private Sub LBColumns_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseCaptureChanged
        Try
            IsDirty = True
            _SheetNameBlankFlag = True
            If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
            _SheetNameBlankFlag = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ColumnsMouseCaptureError(), ex.Message)
        End Try
    End Sub

    Private Sub AttachmentComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AttachmentComboBox.SelectedIndexChanged
        IsDirty = True
        RefreshNavigation()
    End Sub

    ''' <summary>
    ''' Same re-sync as the mouse handler, run on each selection change.
    ''' </summary>
    Private Sub LBColumns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.SelectedIndexChanged
        Try
            IsDirty = True
            _SheetNameBlankFlag = True
            If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If
            lblCounts.Text = LBColumns.CheckedItems.Count.ToString
            _SheetNameBlankFlag = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ColumnsSelectionError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the list focus on hover so key presses such as S reach LBColumns_KeyDown without a
    ''' click.
    ''' </summary>
    Private Sub LBColumns_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles LBColumns.MouseHover
        Me.LBColumns.Select()
    End Sub
    ''' <summary>
    ''' Widens the drop-down to its widest item, never below 124 pixels. The scroll bar width is
    ''' added only when items exceed MaxDropDownItems. Example: widest item measures 150.4, rounds
    ''' to 150, plus a 17-pixel scroll bar gives 167.
    ''' </summary>
    Private Sub cboDateFormat_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cboDateFormat.DropDown
        Try
            Dim cbo As ComboBox = CType(sender, ComboBox)
            cbo.DropDownWidth = 124
            Dim maxWidth As Integer = cbo.DropDownWidth
            Dim g As Graphics = cbo.CreateGraphics()
            Dim itemFont As Font = cbo.Font
            Dim vertScrollBarWidth As Integer = CType(IIf(cbo.Items.Count > cbo.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0), Integer)

            Dim newWidth As Integer
            For Each item As String In cbo.Items
                newWidth = CType(g.MeasureString(item, itemFont).Width, Integer) + vertScrollBarWidth
                If maxWidth < newWidth Then maxWidth = newWidth
            Next
            g.Dispose()
            cbo.DropDownWidth = maxWidth
        Catch objException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DropDownWidthError(), objException.Message)
        End Try
    End Sub


End Class
End Namespace
