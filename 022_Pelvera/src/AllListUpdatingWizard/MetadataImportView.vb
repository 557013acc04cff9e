' A wizard page that takes a lookup file, reads one of its sheets into the task's lookup table,
' and records which columns to import and which columns carry reference, attachment and action
' values. Typing or browsing a file name binds the sheet list when the name has one of two
' extensions. Choosing a sheet, browsing, or adding a sheet name then calls LoadMetadata, which
' runs the file load through processStatusUpdater and its processStart handler. processStart
' leaves its outcome in Is_SheetExist, TotalRowCounts and LoadMetadataError. LoadMetadata reads
' those fields after StartProcess returns, enables the page, fills the column combo boxes and
' restores saved selections through LoadColumnSelections. Load restores the page from the
' navigator's TaskSettings and shows panels by task type; Validate checks the choices, and Save
' and SaveColumnOptions write them back to the same TaskSettings.
Imports System.IO
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports BdcRecordLookup
Imports CredentialDialogs
Imports CredentialHelpers

Namespace AllListUpdatingWizard
Public Class MetadataImportView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Settings shared with the wizard: the constructor stores the one passed in, Load replaces it
    ''' with the navigator's TaskSettings, and every load and save reads or writes its Lookup,
    ''' Metadata and BatchOptions.
    ''' </summary>
    Private _taskSettings As TaskSettings

    Private _metadataSetting As MetadataSettings

    Private _folderOptions As FolderOptions
    Private _sourceDataTable As DataTable

    Private _taskType As String

    Private _lookups As LookupDataFile

    Private _loadedColumns As New List(Of String)
    Private _selectedColumns As New List(Of String)
    ''' <summary>
    ''' True means the ItemCheck handler skips its work; CheckUncheckAllItem sets it around bulk
    ''' checking so mass changes do not switch the import option.
    ''' </summary>
    Private enableSelectCheckEvents As Boolean = False
    Private columnChecks As New List(Of String)
    ''' <summary>
    ''' True while code sets the file name itself (BrowseFolder, LoadMetadataWithoutBrowseFunction);
    ''' a committed sheet selection does not reload metadata while it is set.
    ''' </summary>
    Private textchangeEventFired As Boolean = False
    ''' <summary>
    ''' Message of the last failed file load, written by processStart and shown by LoadMetadata;
    ''' empty means the last load raised nothing.
    ''' </summary>
    Private LoadMetadataError As String = String.Empty

    ''' <summary>
    ''' Declared WithEvents so processStart can handle its ProcessStart event, which is where the
    ''' file is actually read.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Result of the last LoadFromFile call; processStart resets it to False before each attempt so
    ''' a failed load never leaves an earlier success behind.
    ''' </summary>
    Private Is_SheetExist As Boolean = False
    ''' <summary>
    ''' Row count reported by the last load; shown in the status label and handed to the preview
    ''' dialog.
    ''' </summary>
    Private TotalRowCounts As Long = 0

    ''' <summary>
    ''' Keeps ts only until Load, which takes the TaskSettings from the navigator instead.
    ''' </summary>
    Public Sub New(ByVal modelType As String, ByVal ts As TaskSettings)
        MyBase.New(modelType)

        _taskSettings = ts

        InitializeComponent()

    End Sub

    Public ReadOnly Property SupportsCancel As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only when the navigator has no next view name, that is, on the
            ' last page.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardViewTransition.ValidateOnBack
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

    ''' <summary>
    ''' Re-binds the sheet list whenever the file name changes. The sheet panel is disabled first
    ''' and re-enabled only for names ending, case-insensitively, in ResourceStrings.bnx() or
    ''' ResourceStrings.bny(); any other non-blank name clears the sheet list and stops. A blank
    ''' name leaves the panel disabled and the list as it was. Selecting index 0 here does not raise
    ''' SelectionChangeCommitted, so this handler never loads metadata itself.
    ''' </summary>
    Private Sub txtTextFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        Me.SheetNamePanel.Enabled = False
        ButtonsColumnCheck()
        Me.IsDirty = True
        If Not Trim(txtFileName.Text) = "" Then
            If (Not (Me.txtFileName.Text.ToLower.EndsWith(ResourceStrings.bnx()))) AndAlso Not (Me.txtFileName.Text.ToLower.EndsWith(ResourceStrings.bny())) Then
                Me.cboSheetName.Items.Clear()
                Exit Sub
            Else
                Me.SheetNamePanel.Enabled = True

            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            BindSheetName()


            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' BindSheetName leaves the list empty when reading sheet names fails, so the combo box
            ' is enabled only when at least one sheet was found.
            Me.cboSheetName.Enabled = (Me.cboSheetName.Items.Count > 0)
            Me.IsDirty = True
            If Me.cboSheetName.Enabled = True Then
                Me.HiddenSheetButton.Enabled = True
                Me.cboSheetName.SelectedIndex = 0
                ButtonsColumnCheck()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A user-committed sheet change reloads the lookup data for that sheet, with errors logged
    ''' rather than shown. It is skipped while textchangeEventFired is set by code that loads on its
    ''' own.
    ''' </summary>
    Private Sub cboSheetName_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectionChangeCommitted
        Me.IsDirty = True
        ButtonsColumnCheck()
        If Not textchangeEventFired Then
            Try
                Me.cmdClear.Enabled = True
                Me.StatusLabel.Text = ""
                LoadMetadata()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bnz(), ResourceStrings.bpb(), ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick the lookup file. The flag set here keeps the sheet selection handler from
    ''' loading while the file name is set, and this method calls LoadMetadata once itself. Any
    ''' exception is logged, shown against the file name box, and the page is cleared; the Finally
    ''' always drops the flag.
    ''' </summary>
    Private Sub BrowseFolder(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Dim result As Windows.Forms.DialogResult
        Try
            textchangeEventFired = True
            result = LookupFileSelectorDialog.ShowDialog
            If result = Windows.Forms.DialogResult.Cancel Then
                ' The current directory is put back to AppPaths.ExecutionPath on both cancel and
                ' accept.
                Environment.CurrentDirectory = AppPaths.ExecutionPath
                Exit Sub
            Else
                Environment.CurrentDirectory = AppPaths.ExecutionPath
                Me.IsDirty = True
                ButtonsColumnCheck()
                Me.Refresh()
                ' Setting Text raises TextChanged, which binds the sheets and preselects the first
                ' one before LoadMetadata below reads cboSheetName.Text.
                txtFileName.Text = LookupFileSelectorDialog.FileName

                Me.cmdClear.Enabled = True
                Me.StatusLabel.Text = ""
                If txtFileName.Text <> "" Then
                    LoadMetadata()
                End If
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bnz(), ResourceStrings.boa(), exp.Message)
            SetErrorMessage(txtFileName, exp.Message, ResourceStrings.bob(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearControls()
        Finally
            textchangeEventFired = False
        End Try

    End Sub

    ''' <summary>
    ''' Opens the preview over the loaded data. The lookup's FileName and SheetName are refreshed
    ''' from the controls first, with the file name lowercased as in processStart. RowCount comes
    ''' from the last load, so the preview reflects the most recent LoadMetadata run.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim popup As New LookupPreviewDialog()
        _taskSettings.Lookup.FileName = txtFileName.Text.ToLower
        _taskSettings.Lookup.SheetName = Me.cboSheetName.Text.ToString
        popup.RowCount = TotalRowCounts
        popup.DataFilePageReader = _taskSettings.Lookup
        popup.ShowDialog()
        popup.Dispose()
        popup = Nothing
        Me.FindForm().Refresh()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearControls()
    End Sub

    ''' <summary>
    ''' With do-not-import chosen, the column list and select-all box are disabled; otherwise both
    ''' are enabled. Only optDonotImport is wired here, so this runs when that button is checked or
    ''' unchecked.
    ''' </summary>
    Private Sub ImportOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDonotImport.CheckedChanged

        If Me.optDonotImport.Checked = True Then
            Me.lbColumns.Enabled = False
            Me.chkSelectAll.Enabled = False
        Else
            Me.lbColumns.Enabled = True
            Me.chkSelectAll.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Choosing import-all checks every column through CheckUncheckAllItem, which suppresses the
    ''' ItemCheck handler so the option is not switched back.
    ''' </summary>
    Private Sub OptImportAll_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles optImportAll.CheckedChanged
        Me.IsDirty = True
        If optImportAll.Checked Then
            CheckUncheckAllItem(True)
        End If
        ButtonsColumnCheck()
    End Sub

    Private Sub optImportSelected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImportSelected.CheckedChanged
        Me.IsDirty = True
        ButtonsColumnCheck()
    End Sub

    ''' <summary>
    ''' Handles user edits only, because bulk changes set enableSelectCheckEvents and skip this.
    ''' Checking an item changes nothing else, while unchecking one moves the option to
    ''' import-selected unless ignore-selected is already chosen. Example: with import-all on and
    ''' three columns checked, unchecking one selects import-selected, so the two still checked are
    ''' what SaveColumnOptions stores.
    ''' </summary>
    Private Sub lbColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbColumns.ItemCheck
        If Not enableSelectCheckEvents Then
            Me.IsDirty = True
            ButtonsColumnCheck()
            If e.NewValue = CheckState.Checked Then
                Exit Sub
            End If
            If Me.optIgnoreSelected.Checked = False Then
                optImportSelected.Checked = True
            End If
        End If
    End Sub

    Private Sub lbColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbColumns.SelectedIndexChanged
        Me.IsDirty = True
        ButtonsColumnCheck()
    End Sub
    Private Sub IgnoreSelected_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.IsDirty = True

    End Sub

    ''' <summary>
    ''' Restores the page from the navigator's TaskSettings. Window updates are locked during the
    ''' restore and released in the Finally, which also calls MyBase.Load whether or not an
    ''' exception was logged. The combo placeholders are added first so every restore below can
    ''' treat index 0 as none.
    ''' </summary>
    Public Overloads Overrides Sub Load()
        Try
            ControlInvoker.LockWindowUpdate(Me.Handle)
            AddItemsToComboBoxColumn()
            _taskSettings = DirectCast(Navigator, ITaskWizardNavigator).TaskSettings
            ' Setting the text raises TextChanged, which binds the sheet list and selects the
            ' first sheet for the supported extensions, so the saved sheet below can only be
            ' restored when that list was filled.
            txtFileName.Text = _taskSettings.Lookup.MetadataFile

            If _taskSettings.Lookup.MetadataSheet <> "" AndAlso cboSheetName.Items.Count > 0 Then
                ' FindStringExact is a case-insensitive whole-name match. No match (-1) takes the
                ' Else branch, which selects the first sheet.
                If cboSheetName.FindStringExact(_taskSettings.Lookup.MetadataSheet) >= 0 Then
                    cboSheetName.Text = _taskSettings.Lookup.MetadataSheet
                Else
                    cboSheetName.SelectedIndex = 0
                End If
                HiddenSheetButton.Enabled = True
            End If

            If txtFileName.Text.Trim() <> String.Empty Then
                ' LoadMetadata reads the current file and sheet, refills the column combo boxes
                ' and restores the saved column choices.
                LoadMetadata()
            End If

            ' Set before the CountAsError branch below, which then selects the saved item.
            Me.ErrorOptionComboBox.SelectedIndex = 0

            ' Save also uses panel visibility to decide the action settings, so a change here
            ' changes what Save writes. UpdateItem hides the columns, date/time and attachment
            ' panels and the skip checkbox. CreateItem is the only type that shows the action
            ' panel and restores the action column.
            If _taskSettings.TaskTypeOption = BaseActionType.UpsertList Then

                Me.ColumnsPanel.Visible = True
                Me.DateTimePanel.Visible = True
                Me.AttachmentPanel.Visible = True
                Me.ActionPanel.Visible = False
                Me.ReferencePanel.Visible = True
                Me.FailSafePanel.Visible = True

            ElseIf _taskSettings.TaskTypeOption = BaseActionType.UpdateItem Then

                Me.ColumnsPanel.Visible = False
                Me.DateTimePanel.Visible = False
                Me.AttachmentPanel.Visible = False
                Me.ActionPanel.Visible = False
                Me.FailSafePanel.Visible = True
                Me.ReferencePanel.Visible = True
                SkipTheItemCheckbox.Visible = False

            ElseIf (_taskSettings.TaskTypeOption = BaseActionType.CreateItem) Then
                Me.ColumnsPanel.Visible = True
                Me.DateTimePanel.Visible = True
                Me.AttachmentPanel.Visible = True
                Me.ActionPanel.Visible = True
                Me.ReferencePanel.Visible = True

                Me.FailSafePanel.Visible = True
                SetComboBoxItems(ActionComboBox, _taskSettings.Metadata.ActionColumn)
            End If

            ' The combo boxes were just refilled by LoadMetadata, so a saved column not found in
            ' the file falls back to the placeholder at index 0 through SetComboBoxItems.
            If _taskSettings.Metadata.AttachmentOption Then
                SetComboBoxItems(AttachmentComboBox, _taskSettings.Metadata.AttachmentColumn)
            End If
            If _taskSettings.Metadata.ReferenceOption Then
                SetComboBoxItems(ReferenceComboBox, _taskSettings.Metadata.ReferenceColumn)
            End If
            If _taskSettings.Metadata.CountAsError Then
                Me.ErrorOptionComboBox.SelectedItem = ResourceStrings.btb()
            Else
                Me.ErrorOptionComboBox.SelectedItem = ResourceStrings.btf()
            End If

            ' The checkbox holds the inverse of DoesContinueWithWarnings; Save inverts it back.
            If _taskSettings.Metadata.DoesContinueWithWarnings Then

                SkipTheItemCheckbox.Checked = False

            Else

                SkipTheItemCheckbox.Checked = True

            End If
            ' An empty saved format maps to the first entry, and Save maps the first entry back to
            ' an empty string, so the round trip keeps the value.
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

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.blp(), ResourceStrings.bdd(), ex.Message)
        Finally

            ControlInvoker.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the column list from the loaded table and reapplies the saved MetadataOption. For
    ''' import-selected or ignore-selected it unchecks everything and rechecks each saved column
    ''' found by exact match in the list; saved columns absent from the file are dropped. Example:
    ''' saved {A, D} against file columns A, B, C checks only A. Its Finally calls MyBase.Load and
    ''' marks the page dirty even after a logged error.
    ''' </summary>
    Public Sub LoadColumnSelections()

        Try
            _lookups = _taskSettings.Lookup

            _metadataSetting = _taskSettings.Metadata

            Try
                Dim column As String
                Dim index As Integer

                Dim _contentTable As DataTable = _taskSettings.Lookup.ContentTable

                ' Every column arrives checked, and a do-not-import option becomes import-all once
                ' the file has columns; the Select Case below then restores the saved option.
                Call CreateListOfColumnsInFile()  '' Get the list of available columns

                Select Case _taskSettings.Lookup.MetadataOption

                    Case MetadataOptions.DoNotImport
                        Me.optDonotImport.Checked = True
                    Case MetadataOptions.ImportAll
                        ' If this changes the radio, OptImportAll_CheckedChanged checks every
                        ' item.
                        Me.optImportAll.Checked = True
                    Case Else

                        ' Both radios are set from the saved option; a value other than these two
                        ' leaves both unchecked.
                        Me.optImportSelected.Checked = (_taskSettings.Lookup.MetadataOption = MetadataOptions.ImportSelected)
                        Me.optIgnoreSelected.Checked = (_taskSettings.Lookup.MetadataOption = MetadataOptions.IgnoreSelected)

                        CheckUncheckAllItem(False)
                        For Each column In _taskSettings.Lookup.Columns
                            index = lbColumns.Items.IndexOf(column)
                            If (index <> -1) Then
                                lbColumns.SetItemChecked(index, True)
                            End If
                        Next
                End Select

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bsr(), ResourceStrings.bdd(), ex.Message)
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bsr(), ResourceStrings.bdd(), ex.Message)
        Finally
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the list from ContentTable's columns, all checked. If ContentTable is Nothing the
    ''' exception is logged and the list stays empty.
    ''' </summary>
    Private Sub CreateListOfColumnsInFile()
        Try
            Me.lbColumns.Items.Clear()
            If _taskSettings.Lookup.ContentTable.Columns.Count > 0 Then
                Dim itm As DataColumn
                For Each itm In _taskSettings.Lookup.ContentTable.Columns
                    Me.lbColumns.Items.Add(itm.ColumnName, True)
                Next itm
                If Me.optDonotImport.Checked = True Then
                    Me.optImportAll.Checked = True
                End If
            End If
            Me.Refresh()
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bsr(), ResourceStrings.bte(), exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every item to status with enableSelectCheckEvents raised, so lbColumns_ItemCheck
    ''' ignores these changes.
    ''' </summary>
    Private Sub CheckUncheckAllItem(ByVal status As Boolean)
        Try

            enableSelectCheckEvents = True
            For itemIndex As Integer = 0 To lbColumns.Items.Count - 1
                lbColumns.SetItemChecked(itemIndex, status)
            Next
            enableSelectCheckEvents = False
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bsr(), ResourceStrings.btd(), Ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the item matching findString as a whole name, ignoring case; with no match, index 0
    ''' (the placeholder) is chosen. An empty combo box is left untouched.
    ''' </summary>
    Private Sub SetComboBoxItems(ByVal comboBox As ComboBox, ByVal findString As String)
        Try
            Dim comboBoxItemIndex As Integer = comboBox.FindStringExact(findString)

            If comboBoxItemIndex < 0 Then
                comboBoxItemIndex = 0
            End If
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = comboBoxItemIndex
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.boz(), ResourceStrings.bpa(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the three column combo boxes to a single placeholder item at index 0; Validate and
    ''' Save treat index 0 as no column chosen.
    ''' </summary>
    Private Sub AddItemsToComboBoxColumn()
        AttachmentComboBox.Items.Clear()
        AttachmentComboBox.Items.Add(ResourceStrings.boy())
        ActionComboBox.Items.Clear()
        ActionComboBox.Items.Add(ResourceStrings.boy())
        ReferenceComboBox.Items.Clear()
        ReferenceComboBox.Items.Add(ResourceStrings.boy())
    End Sub

    ''' <summary>
    ''' A column whose lowercased name equals ResourceStrings.bgo() is offered only as a reference
    ''' column, never as attachment or action.
    ''' </summary>
    Private Sub AddItemsToComboBox(ByVal columnName As String)
        If columnName.ToLower() <> ResourceStrings.bgo() Then
            AttachmentComboBox.Items.Add(columnName)
            ActionComboBox.Items.Add(columnName)
        End If

        ReferenceComboBox.Items.Add(columnName)
    End Sub
    Private Sub SetDefaultItemsInComboBox()
        AttachmentComboBox.SelectedIndex = 0
        ActionComboBox.SelectedIndex = 0
        ReferenceComboBox.SelectedIndex = 0
    End Sub

#Region "Validate and Clear"

    ''' <summary>
    ''' Checks run in order, and the first failure shows its message and returns False. The
    ''' reference column is required for every task type except UpsertList, and the action column
    ''' only for CreateItem. cmdViewExtractedMetadata is enabled only after a load that succeeded,
    ''' so its state stands for a loaded file.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        If Trim(txtFileName.Text) = "" Then
            SetErrorMessage(txtFileName, ResourceStrings.bou(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If cmdViewExtractedMetadata.Enabled = False Then
            SetErrorMessage(txtFileName, ResourceStrings.bov(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Not _taskSettings.TaskTypeOption = BaseActionType.UpsertList And _
        ReferenceComboBox.SelectedIndex = 0 Then
            SetErrorMessage(ReferenceComboBox, ResourceStrings.bow(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If _taskSettings.TaskTypeOption = BaseActionType.CreateItem And _
        ActionComboBox.SelectedIndex = 0 Then
            SetErrorMessage(ActionComboBox, ResourceStrings.box(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False

        End If
        If (Me.optImportSelected.Checked And Me.lbColumns.CheckedItems.Count = 0) Then
            SetErrorMessage(lbColumns, ResourceStrings.btc(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Ignoring every column is rejected: with 5 columns all checked, 5 = 5 fails. An empty
        ' list also fails here, since 0 = 0.
        If (Me.optIgnoreSelected.Checked = True And Me.lbColumns.CheckedItems.Count = Me.lbColumns.Items.Count) Then
            SetErrorMessage(lbColumns, ResourceStrings.btc(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the page back into TaskSettings, storing the file name in both Lookup and
    ''' BatchOptions. Any exception is logged, and the Finally always marks the navigator dirty and
    ''' calls MyBase.Save.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            columnChecks.Clear()
            columnChecks.AddRange(New String(7) {ResourceStrings.bst(), ResourceStrings.bsu(), ResourceStrings.bsv(), ResourceStrings.bsw(), ResourceStrings.bsx(), ResourceStrings.bsy(), ResourceStrings.bsz(), ResourceStrings.bta()})
            _taskSettings.Lookup.MetadataFile = txtFileName.Text
            _taskSettings.BatchOptions.BatchFileName = txtFileName.Text

            ' The sheet is kept only when TextChanged enabled the panel for a supported extension;
            ' otherwise both sheet fields are cleared.
            If SheetNamePanel.Enabled = True Then
                _taskSettings.Lookup.MetadataSheet = cboSheetName.Text
                _taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text
            Else
                _taskSettings.Lookup.MetadataSheet = ""
                _taskSettings.BatchOptions.BatchSheetName = ""
            End If


            ' Index 0 is the placeholder, so it stores the option as off with an empty column.
            If ReferenceComboBox.SelectedIndex = 0 Then
                _taskSettings.Metadata.ReferenceOption = False
                _taskSettings.Metadata.ReferenceColumn = ""
            Else
                _taskSettings.Metadata.ReferenceOption = True
                _taskSettings.Metadata.ReferenceColumn = ReferenceComboBox.Text
            End If
            If AttachmentComboBox.SelectedIndex = 0 Then
                _taskSettings.Metadata.AttachmentOption = False
                _taskSettings.Metadata.AttachmentColumn = ""
            Else
                _taskSettings.Metadata.AttachmentOption = True
                _taskSettings.Metadata.AttachmentColumn = AttachmentComboBox.Text
            End If

            If Me.cboDateFormat.SelectedIndex = 0 Then
                _taskSettings.Lookup.DateFormat = ""
            Else
                _taskSettings.Lookup.DateFormat = cboDateFormat.Text
            End If

            If Me.cboTimeFormat.SelectedIndex = 0 Then
                _taskSettings.Lookup.TimeFormat = ""
            Else
                _taskSettings.Lookup.TimeFormat = cboTimeFormat.Text
            End If

            SaveColumnOptions()
            Dim ischanged = Me.IsDirty

            ' The action mode follows the panels Load showed for the task type. CreateItem shows
            ' the action panel and takes per-row actions from ActionComboBox. UpsertList shows the
            ' columns panel and uses the standard action. UpdateItem hides both the columns and
            ' attachment panels and uses the standard action with ItemAction NoData. Any other
            ' combination is only logged. Visible reads False while a parent is hidden, so this
            ' assumes the page is shown when Save runs.
            If Me.ActionPanel.Visible = True Then
                _taskSettings.Metadata.StandardActionOption = False
                _taskSettings.Metadata.MixedActionOption = True
                _taskSettings.Metadata.ItemAction = ItemActionOptions.RowData
                _taskSettings.Metadata.ActionColumn = ActionComboBox.Text

            ElseIf Me.ColumnsPanel.Visible = True Then

                _taskSettings.Metadata.StandardActionOption = True
                _taskSettings.Metadata.MixedActionOption = False
                _taskSettings.Metadata.ActionColumn = ""

            ElseIf Me.AttachmentPanel.Visible = False Then

                _taskSettings.Metadata.StandardActionOption = True
                _taskSettings.Metadata.MixedActionOption = False
                _taskSettings.Metadata.ItemAction = ItemActionOptions.NoData
                _taskSettings.Metadata.ActionColumn = ""
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.blp(), ResourceStrings.blq(), ResourceStrings.bot())

            End If

            ' Compares against the same item Load selects for CountAsError, so the two stay in
            ' step.
            If Me.ErrorOptionComboBox.SelectedItem = ResourceStrings.btb() Then
                _taskSettings.Metadata.CountAsError = True
            Else
                _taskSettings.Metadata.CountAsError = False
            End If

            If SkipTheItemCheckbox.Checked Then
                _taskSettings.Metadata.DoesContinueWithWarnings = False
            Else
                _taskSettings.Metadata.DoesContinueWithWarnings = True
            End If

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.blp(), ResourceStrings.blq(), Ex.Message)
        Finally
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try

    End Sub
    ''' <summary>
    ''' Stores the column mode by radio priority: do-not-import, then import-all, then
    ''' import-selected, else ignore-selected. Only the last two keep a list of the checked items,
    ''' used as an include or exclude list. Example: columns A, B, C with B checked and
    ''' ignore-selected chosen stores IgnoreSelected with Columns = {B}. The navigator is marked
    ''' dirty even if this fails.
    ''' </summary>
    Public Sub SaveColumnOptions()
        Try

            Dim column As String
            If Me.optDonotImport.Checked Then

                _taskSettings.Lookup.MetadataOption = MetadataOptions.DoNotImport
                _taskSettings.Lookup.Columns.Clear()

            ElseIf Me.optImportAll.Checked Then

                _taskSettings.Lookup.MetadataOption = MetadataOptions.ImportAll
                _taskSettings.Lookup.Columns.Clear()

            Else
                If Me.optImportSelected.Checked Then
                    _taskSettings.Lookup.MetadataOption = MetadataOptions.ImportSelected
                Else
                    _taskSettings.Lookup.MetadataOption = MetadataOptions.IgnoreSelected
                End If

                _taskSettings.Lookup.Columns.Clear()
                For Each column In Me.lbColumns.CheckedItems
                    _taskSettings.Lookup.Columns.Add(column)
                Next column
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bsr(), ResourceStrings.bss(), ex.Message)
        Finally
            Me.Navigator.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the sheet list from SheetReader for the current file name; a failure is logged and
    ''' leaves the list empty.
    ''' </summary>
    Private Sub BindSheetName()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(SheetReader.GetSheetNames(txtFileName.Text).ToArray)

        Catch exp As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bor(), ResourceStrings.bos(), exp.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Loads the current file and sheet and updates the page from the outcome. StartProcess raises
    ''' ProcessStart, whose handler reads the file and leaves Is_SheetExist, TotalRowCounts and
    ''' LoadMetadataError; this method reads them once StartProcess returns. A load error is shown
    ''' as information, and the body and preview button follow success. On success the combo boxes
    ''' are refilled from the table's columns; LoadColumnSelections runs either way.
    ''' </summary>
    Private Sub LoadMetadata()

        Try
            Dim IsMetadataLoaded As Boolean = False

            Me.Cursor = Cursors.WaitCursor
            ' Window updates are released so the progress display can paint, locked again while
            ' the controls are refilled, and released at the end.
            ControlInvoker.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()

            processStatusUpdater.StartProcess(Me, "", Nothing)

            If Not String.IsNullOrEmpty(LoadMetadataError) Then
                SetErrorMessage(txtFileName, LoadMetadataError, Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            IsMetadataLoaded = Is_SheetExist

            Me.Refresh()
            ControlInvoker.LockWindowUpdate(Me.Handle)

            Me.cmdViewExtractedMetadata.Enabled = IsMetadataLoaded

            Me.cmdClear.Enabled = True
            Me.pnlBody.Enabled = IsMetadataLoaded

            If IsMetadataLoaded Then
                ' Example: a load reporting 250 rows shows "250" followed by
                ' ResourceStrings.boo().
                Me.StatusLabel.Text = CStr(TotalRowCounts) & ResourceStrings.boo()

            Else
                Me.StatusLabel.Text = ""
            End If

            Dim _content As DataTable = Nothing

            If IsMetadataLoaded Then
                _content = _taskSettings.Lookup.ContentTable

                If Not _content Is Nothing Then
                    AddItemsToComboBoxColumn()
                    ' A failure for one column is logged and the loop moves on to the next column.
                    For Each column As DataColumn In _content.Columns
                        Try
                            AddItemsToComboBox(column.ColumnName)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.blp(), ResourceStrings.bop(), ResourceStrings.boq(), ex.Message)

                        End Try
                    Next column
                    ' Each combo box is reset to the placeholder; Load then reselects saved
                    ' columns with SetComboBoxItems.
                    SetDefaultItemsInComboBox()
                End If
            End If

            LoadColumnSelections()
            Me.Cursor = Cursors.Default
            ControlInvoker.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()
            Me.IsDirty = True

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.blp(), ResourceStrings.bop(), ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Fills the file name from settings without the browse dialog, with textchangeEventFired set
    ''' so a committed sheet selection does not reload meanwhile. When there is no batch file name
    ''' and the batch type equals ResourceStrings.bom(), the lookup's own file wins and
    ''' BatchOptions.BatchFileName is the fallback. In every other case the lookup's file is used,
    ''' even if empty.
    ''' </summary>
    Private Sub LoadMetadataWithoutBrowseFunction()

        Try
            textchangeEventFired = True

            If String.IsNullOrEmpty(_taskSettings.BatchFileName) AndAlso _taskSettings.BatchTypeName = ResourceStrings.bom() Then

                If String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile) Then
                    txtFileName.Text = _taskSettings.BatchOptions.BatchFileName

                Else
                    txtFileName.Text = _taskSettings.Lookup.MetadataFile

                End If

            Else
                txtFileName.Text = _taskSettings.Lookup.MetadataFile

            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.blp(), ResourceStrings.bon(), ex.Message)

        Finally

            textchangeEventFired = False

        End Try

    End Sub

    ''' <summary>
    ''' Returns the page to its empty state. Clearing the file name raises TextChanged, which
    ''' disables the sheet panel; checking do-not-import disables the column list through
    ''' ImportOption_CheckedChanged.
    ''' </summary>
    Private Sub ClearControls()
        Me.txtFileName.Text = ""
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdClear.Enabled = False
        Me.cboSheetName.Items.Clear()
        Me.lbColumns.Items.Clear()
        Me.optDonotImport.Checked = True
        Me.chkSelectAll.Checked = False
        Me.pnlBody.Enabled = False
        Me.StatusLabel.Text = ""
        Me.IsDirty = True
        ButtonsColumnCheck()
    End Sub

    ''' <summary>
    ''' ProcessStart handler that performs the actual load. Both result fields are reset before the
    ''' attempt. An exception sets Is_SheetExist to False and keeps its message for LoadMetadata to
    ''' show, and the marquee is turned off in every case. The file name is lowercased as it is for
    ''' the preview dialog, and TotalRowCounts is passed as the third argument.
    ''' </summary>
    Private Sub processStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Is_SheetExist = False
        LoadMetadataError = String.Empty
        Try
            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.bol())
            processStatusUpdater.MarqueeStyle = True
            Is_SheetExist = _taskSettings.Lookup.LoadFromFile(txtFileName.Text.ToLower, Me.cboSheetName.Text.ToString, TotalRowCounts)

        Catch ex As System.Exception
            Is_SheetExist = False
            LoadMetadataError = ex.Message
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try

    End Sub


#End Region

    Private Sub cmdViewSampleMetadataExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Drops the sample format menu just below the button's bottom-left corner.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Copies an embedded text resource to the sample folder, overwriting any earlier copy through
    ''' FileMode.Create, and opens it with the shell. If the resource is not found, nothing is
    ''' written or opened.
    ''' </summary>
    Private Sub CSV_SampleMetadata(ByVal sender As Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim _resource As Stream = Nothing
        Dim _fileStream As FileStream = Nothing
        Dim _streamReader As StreamReader = Nothing
        Dim _streamWriter As StreamWriter
        Dim strContent As String = Nothing

        Try
            _resource = System.Reflection.Assembly _
                   .GetExecutingAssembly() _
                   .GetManifestResourceStream(ResourceStrings.boi())
            If Not _resource Is Nothing Then
                If Not Directory.Exists(AppPaths.SampleFilesPath) Then
                    Directory.CreateDirectory(AppPaths.SampleFilesPath)
                End If
                _fileStream = New FileStream(AppPaths.SampleFilesPath & ResourceStrings.bsq(), FileMode.Create, FileAccess.ReadWrite)
                _streamReader = New StreamReader(_resource)
                strContent = _streamReader.ReadToEnd
                _streamWriter = New StreamWriter(_fileStream)
                _streamWriter.Write(strContent)
                If Not _streamWriter Is Nothing Then
                    ' Flushed before Process.Start so the opened file already holds the content.
                    _streamWriter.Flush()
                End If
                System.Diagnostics.Process.Start(AppPaths.SampleFilesPath & ResourceStrings.bsq())

            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bog(), ResourceStrings.boh(), exp)
        Finally
            If Not _resource Is Nothing Then
                _resource.Close()
                _resource.Dispose()
                _resource = Nothing
            End If
            ' Closing the writer also closes the file stream it wraps.
            If Not _streamWriter Is Nothing Then
                _streamWriter.Flush()
                _streamWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Binary counterpart of CSV_SampleMetadata: the resource is copied chunk by chunk, then opened
    ''' with the shell.
    ''' </summary>
    Private Sub Excel_SampleMetadata(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click

        Dim _resource As Stream = Nothing
        Dim _fileStream As FileStream = Nothing
        Dim _fileReader As BinaryReader = Nothing
        Dim _fileWriter As BinaryWriter
        Dim strContent As String = Nothing
        Try
            _resource = System.Reflection.Assembly _
                   .GetExecutingAssembly() _
                   .GetManifestResourceStream(ResourceStrings.boe())
            If Not _resource Is Nothing Then
                If Not Directory.Exists(AppPaths.SampleFilesPath) Then
                    Directory.CreateDirectory(AppPaths.SampleFilesPath)
                End If
                _fileStream = New FileStream(AppPaths.SampleFilesPath & ResourceStrings.bsp(), FileMode.Create, FileAccess.ReadWrite)

                _fileWriter = New BinaryWriter(_fileStream)
                If Not _fileWriter Is Nothing Then
                    Dim _buffer As Byte()

                    ' ReDim takes the upper bound, so the buffer holds 4097 bytes.
                    ReDim _buffer(4096)

                    Dim _readCount As Integer = _resource.Read(_buffer, 0, _buffer.Length)
                    ' Only the bytes actually read are written, so short reads are handled.
                    ' Example: when each read fills the buffer, a 10000-byte resource is copied as
                    ' 4097, 4097 and 1806 bytes, and the next Read returns 0.
                    While _readCount > 0
                        _fileWriter.Write(_buffer, 0, _readCount)
                        Array.Clear(_buffer, 0, _buffer.Length)
                        _readCount = _resource.Read(_buffer, 0, _buffer.Length)
                    End While

                End If
                If Not _fileWriter Is Nothing Then
                    _fileWriter.Flush()
                End If
                System.Diagnostics.Process.Start(AppPaths.SampleFilesPath & ResourceStrings.bsp())

            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bog(), ResourceStrings.boh(), exp)
        Finally
            If Not _resource Is Nothing Then
                _resource.Close()
                _resource.Dispose()
                _resource = Nothing
            End If
            If Not _fileWriter Is Nothing Then
                _fileWriter.Flush()
                _fileWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user type a sheet name that is not in the list. InputBox returns an empty string on
    ''' cancel, so nothing happens then, and a name already listed (exact, case-sensitive match) is
    ''' ignored too. A new name is added, selected and loaded at once.
    ''' </summary>
    Private Sub AddNewSheetToList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim NewSheetToAdd As String = String.Empty
        Dim NewSheetIndex As Integer
        NewSheetToAdd = InputBox(ResourceStrings.boc(), ResourceStrings.bod())
        If Not String.IsNullOrEmpty(NewSheetToAdd) And Not cboSheetName.Items.Contains(NewSheetToAdd) Then
            NewSheetIndex = cboSheetName.Items.Add(NewSheetToAdd)
            cboSheetName.SelectedIndex = NewSheetIndex
            LoadMetadata()
        End If

    End Sub
    Private Sub DateTimeFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.IsDirty = True
        ButtonsColumnCheck()
    End Sub
    Private Sub ActionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionComboBox.SelectedIndexChanged
        Me.IsDirty = True
        ButtonsColumnCheck()
    End Sub
    Private Sub ReferenceComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceComboBox.SelectedIndexChanged
        Me.IsDirty = True
        ButtonsColumnCheck()
    End Sub
    ''' <summary>
    ''' Checks or unchecks every column. Unchecking all moves the option to import-selected unless
    ''' ignore-selected is chosen, and Validate then rejects the empty selection.
    ''' </summary>
    Private Sub ColumnSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Me.IsDirty = True

        CheckUncheckAllItem(chkSelectAll.Checked)

        If chkSelectAll.Checked = False Then
            If Me.optIgnoreSelected.Checked = False Then
                optImportSelected.Checked = True
            End If
        End If
        ButtonsColumnCheck()
    End Sub
    Private Sub btnAllowFillInSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllowFillInSettingsButton.Click

        ' The dialog starts from the current settings, which are replaced only when it closes with
        ' OK; Using disposes it either way.
        Using FillSettings As New AllowFillInSettingsDialog(_taskSettings.Metadata.AllowFillInSettings)

            If FillSettings.ShowDialog() = DialogResult.OK _
            Then
                _taskSettings.Metadata.AllowFillInSettings = FillSettings.AllowFillInSettings
                Me.IsDirty = True
                ButtonsColumnCheck()
            End If
        End Using
    End Sub

    Private Delegate Sub ErrorMessageShower(ByVal textBoxObject As Control, ByVal errorMessage As String)

End Class
End Namespace
