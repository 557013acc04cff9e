' Wizard page that picks a metadata source file (and a sheet, for spreadsheet extensions),
' extracts its contents, and maps the reference, attachment and action columns, the date/time
' formats and the fill-in behaviour onto TaskSettings. Load copies the saved TaskSettings into the
' controls, Validate decides whether the page may be left, and Save writes the controls back.
' Extraction runs through processStatusUpdater: LoadMetadata starts the extract process, the
' ProcessStart handler calls Lookup.ExtractMetadata and records the outcome in _dataLoaded,
' _rowCount and _exceptionMessage, and LoadMetadata then enables the panels and fills the column
' combo boxes from Lookup.ContentTable. The _exception flag stops sheet-selection events from
' reloading while a browse handler is running, so that handler starts a single extraction itself.
' Two menu items unpack embedded sample files into the sample folder and open them.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports System.IO
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace AllListUpdatingWizard
Public Class MetadataLookupView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Stores the settings before InitializeComponent runs. Load later replaces _taskSettings with
    ''' the navigator's TaskSettings, so the instance passed here only matters until the page is
    ''' first loaded.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal taskSettings As TaskSettings)
        MyBase.New(text)
        _taskSettings = taskSettings
        InitializeComponent()
    End Sub

#Region "Variables Declaration"

    ''' <summary>
    ''' Shared by Load, Save, Validate, LoadMetadata and the ProcessStart handler. Lookup holds the
    ''' extracted ContentTable, and Metadata and BatchOptions receive the choices made on this page.
    ''' </summary>
    Private _taskSettings As TaskSettings

    Private _metadataSettings As MetadataSettings

    Private _folderOptions As FolderOptions

    Private lookupTabletmp As DataTable

    Private _taskType As String

    Private metadataFile As LookupDataFile

    Dim columnList As New List(Of String)

#Region "Begin v8.3 - Variables Declarations - Metadata "

    Private metadataCheck As New List(Of String)

    Private appendType As FillInFieldAppendType

    Private valueCouldnotEditable As Boolean = False

    Dim parsingErrorMessge As New List(Of String)

    ''' <summary>
    ''' Kept True while a browse handler or LoadFileName runs. Setting txtFileName.Text resets the
    ''' sheet combo to index 0, and the sheet-change handlers check this flag so they skip their own
    ''' LoadMetadata call during that time.
    ''' </summary>
    Dim _exception As Boolean = False

    ''' <summary>
    ''' Filled by the ProcessStart handler when ExtractMetadata throws. LoadMetadata shows it as a
    ''' field error on txtFileName instead of letting the exception propagate.
    ''' </summary>
    Private _exceptionMessage As String = String.Empty

#End Region

#End Region

    ''' <summary>
    ''' Raises ProcessStart when StartProcess is called. Only the extract process name does any work
    ''' in the handler below.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Outcome of the last extraction, written by the ProcessStart handler. LoadMetadata reads it
    ''' right after StartProcess returns, so it depends on the handler having finished by then.
    ''' </summary>
    Private _dataLoaded As Boolean = False

    ''' <summary>
    ''' Passed to ExtractMetadata. Afterwards it is shown in the status label and given to the
    ''' preview dialog as the row count.
    ''' </summary>
    Private _rowCount As Long = 0

    Private Delegate Sub ErrorMessageHandler(ByVal textBoxObject As Control, ByVal errorMessage As String)

    Private Delegate Sub ErrorMessageCallback(ByVal textBoxObject As Control, ByVal errorMessage As String)

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only on the last page of the wizard, where the navigator reports
            ' no next view name.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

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

    ''' <summary>
    ''' Reacts to a new file name. Blank text stops after clearing errors. A name without either
    ''' spreadsheet extension clears the sheet list and leaves the sheet panel disabled, and Save
    ''' then stores an empty sheet name.
    ''' </summary>
    Private Sub FileNameChanged(ByVal sender As Object, ByVal e As EventArgs)
        SheetNamePanel.Enabled = False
        ClearFieldErrors()
        IsDirty = True
        If Trim(txtFileName.Text) = "" Then
            Return
        End If
        If Not txtFileName.Text.ToLower().EndsWith(ResourceStrings.SheetFileExtension) AndAlso Not txtFileName.Text.ToLower().EndsWith(ResourceStrings.SheetFileExtension2) Then
            cboSheetName.Items.Clear()
            Return
        End If
        SheetNamePanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        Cursor.Current = Cursors.Default
        ' The sheet combo and the hidden-sheet button are enabled only when GetSheetNames returned
        ' at least one name. Selecting index 0 raises the sheet-change event, which loads metadata
        ' unless _exception is set.
        cboSheetName.Enabled = cboSheetName.Items.Count > 0
        IsDirty = True
        If cboSheetName.Enabled Then
            HiddenSheetButton.Enabled = True
            cboSheetName.SelectedIndex = 0
            ClearFieldErrors()
        End If
    End Sub

    ''' <summary>
    ''' Reloads metadata for the newly selected sheet unless a browse is in progress. Failures are
    ''' only logged, so the page keeps its previous state.
    ''' </summary>
    Private Sub SheetNameChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        ClearFieldErrors()
        If Not _exception Then
            Try
                cmdClear.Enabled = True
                StatusLabel.Text = ""
                LoadMetadata()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogBrowseModule, ResourceStrings.LogSheetChangedMethod, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a file, then runs one extraction. _exception is held True for the whole
    ''' handler and released in Finally, so the sheet selection caused by setting txtFileName.Text
    ''' does not start a second load.
    ''' </summary>
    Private Sub BrowseForFile(ByVal sender As Object, ByVal e As EventArgs)
        Try
            _exception = True
            If LookupFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then
                ' The file dialog can change the process's current directory, so it is reset to
                ' the startup folder on both the cancel path and the accept path.
                Environment.CurrentDirectory = CredentialHelpers.AppPaths.StartupFolder
                Return
            End If
            Environment.CurrentDirectory = CredentialHelpers.AppPaths.StartupFolder
            IsDirty = True
            ClearFieldErrors()
            Me.Refresh()
            txtFileName.Text = LookupFileSelectorDialog.FileName
            cmdClear.Enabled = True
            StatusLabel.Text = ""
            ' LoadMetadata runs only if nothing above left a field error on txtFileName.
            If GetFieldError(txtFileName) = "" Then
                LoadMetadata()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogBrowseModule, ResourceStrings.LogBrowseMethod, ex.Message)
            ShowFieldError(txtFileName, ex.Message, ResourceStrings.BrowseErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' On failure the error is logged and shown, and the source is cleared so the page does
            ' not keep a half-loaded file.
            ClearMetadataSource()
        Finally
            _exception = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens a paged preview of the extracted data. It writes the current file name (lower-cased)
    ''' and sheet into Lookup first, because the dialog reads pages through Lookup itself, and it
    ''' passes _rowCount from the last extraction.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim previewDialog As New CredentialDialogs.LookupPreviewDialog()
        _taskSettings.Lookup.FileName = txtFileName.Text.ToLower()
        _taskSettings.Lookup.SheetName = cboSheetName.Text.ToString()
        previewDialog.RowCount = _rowCount
        previewDialog.DataFilePageReader = _taskSettings.Lookup
        previewDialog.ShowDialog()
        previewDialog.Dispose()
        previewDialog = Nothing
        ' Refreshes the hosting form after the modal dialog closes so that the area it covered is
        ' redrawn.
        Me.FindForm().Refresh()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        ClearMetadataSource()
    End Sub

    Private Sub DateTimeFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTimeFormat.SelectedIndexChanged, cboDateFormat.SelectedIndexChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Restores the page from TaskSettings in a fixed order. The combos are reset to just the None
    ''' item, the file name is set (its TextChanged fills the sheet list), the saved sheet is
    ''' chosen, and metadata is extracted. Only after that does it select the saved columns, formats
    ''' and fill-in option, because LoadMetadata rebuilds the combos and resets them to None. The
    ''' owner handle is cleared and MyBase.Load runs in Finally even if a step fails.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            CredentialHelpers.ControlInvoker.SetOwnerHandle(Me.Handle)
            InitializeColumnComboBoxes()
            _taskSettings = CType(Navigator, BdcRecordLookup.ITaskWizardNavigator).TaskSettings
            txtFileName.Text = _taskSettings.Lookup.MetadataFile
            If _taskSettings.Lookup.MetadataSheet <> "" AndAlso cboSheetName.Items.Count > 0 Then
                ' FindStringExact matches the whole name. A match at index 0 and no match both end
                ' on the first sheet.
                If cboSheetName.FindStringExact(_taskSettings.Lookup.MetadataSheet) > 0 Then
                    cboSheetName.Text = _taskSettings.Lookup.MetadataSheet
                Else
                    cboSheetName.SelectedIndex = 0
                End If
                HiddenSheetButton.Enabled = True
            End If
            ' Extraction runs only for a non-blank file name with no pending field error, so a
            ' page with no saved source opens with its panels left as they are.
            If txtFileName.Text.Trim() <> String.Empty AndAlso String.IsNullOrEmpty(GetFieldError(txtFileName)) Then
                LoadMetadata()
            End If
            ' Panel visibility follows the action type: Add hides the action column, Delete shows
            ' only the reference column, and Mixed shows all. Save reads these Visible flags to choose the action
            ' settings, so changing them changes what is saved.
            If CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Add Then
                AllowFillinPanel.Visible = True
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = False
                ssoPanel.Visible = False
            ElseIf CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Delete Then
                AllowFillinPanel.Visible = False
                DateTimePanel.Visible = False
                AttachmentPanel.Visible = False
                ReferencePanel.Visible = True
                ActionPanel.Visible = False
                ssoPanel.Visible = False
            ElseIf CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Mixed Then
                AllowFillinPanel.Visible = True
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = True
                ssoPanel.Visible = False
                SelectComboItem(ActionComboBox, _taskSettings.Metadata.ActionColumn)
            End If
            If DateTimePanel.Visible Then
                ' The ProcessStart handler acts only on the extract process name, so starting this
                ' date-format process does no extraction here.
                processStatusUpdater.StartProcess(Me, ResourceStrings.DateFormatProcessName, Nothing)
            End If
            ' The saved column is selected only when its option flag is set. Otherwise the combo
            ' stays on None from SelectDefaultColumns, matching how Save writes index 0 as option
            ' False.
            If _taskSettings.Metadata.AttachmentOption Then
                SelectComboItem(AttachmentComboBox, _taskSettings.Metadata.AttachmentColumn)
            End If
            If _taskSettings.Metadata.ReferenceOption Then
                SelectComboItem(ReferenceComboBox, _taskSettings.Metadata.ReferenceColumn)
            End If
            ' An empty saved format maps to index 0, and Save writes index 0 back as an empty
            ' string, so the default entry round-trips as "".
            If _taskSettings.Lookup.DateFormat = "" Then
                cboDateFormat.SelectedIndex = 0
            Else
                cboDateFormat.Text = _taskSettings.Lookup.DateFormat
            End If
            If _taskSettings.Lookup.TimeFormat = "" Then
                cboTimeFormat.SelectedIndex = 0
            Else
                cboTimeFormat.Text = _taskSettings.Lookup.TimeFormat
            End If
            If AllowFillinPanel.Visible Then
                ' Any saved value other than DoNotAppend or AppendAlways selects the third radio
                ' button. Save maps that button to AppendIfFillInEnabled.
                If _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.DoNotAppend Then
                    DoNotAddNewValuesOption.Checked = True
                ElseIf _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.AppendAlways Then
                    AddNewValuesRegardlessOption.Checked = True
                Else
                    AddNewValuesOnlyFillInChoiceEnabled.Checked = True
                End If
            End If
            ' Only the SharePointOnline provider ticks the checkbox. Every other provider value
            ' clears it.
            If _taskSettings.DestinationSite.Provider = StsProvider.SharePointOnline Then
                onLineCheckbox.Checked = True
            Else
                onLineCheckbox.Checked = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LogLoadMethod, ex.Message)
        Finally
            CredentialHelpers.ControlInvoker.SetOwnerHandle(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Selects the exact match for itemText, or falls back to index 0 (None in the column combos)
    ''' when there is no match. For example, a saved column "Owner" that is missing from the new
    ''' file leaves the combo on None. An empty combo is left unchanged.
    ''' </summary>
    Private Sub SelectComboItem(ByVal comboBox As ComboBox, ByVal itemText As String)
        Try
            Dim index As Integer = comboBox.FindStringExact(itemText)
            If index < 0 Then
                index = 0
            End If
            If comboBox.Items.Count > 0 Then
                comboBox.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSelectItemModule, ResourceStrings.LogSelectItemMethod, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the None entry at index 0 of each column combo. Validate and Save treat index 0 as "no
    ''' column chosen", so it must stay first.
    ''' </summary>
    Private Sub InitializeColumnComboBoxes()
        AttachmentComboBox.Items.Clear()
        AttachmentComboBox.Items.Add(ResourceStrings.NoneItem)
        ActionComboBox.Items.Clear()
        ActionComboBox.Items.Add(ResourceStrings.NoneItem)
        ReferenceComboBox.Items.Clear()
        ReferenceComboBox.Items.Add(ResourceStrings.NoneItem)
    End Sub

    ''' <summary>
    ''' The reference combo gets every column name. A column whose lower-cased name equals
    ''' IgnoredColumnName is left out of the attachment and action combos. For example, with columns
    ''' Title and that ignored name, the reference combo lists None, Title and the ignored name, and
    ''' the other two list only None and Title.
    ''' </summary>
    Private Sub AddColumnName(ByVal columnName As String)
        If columnName.ToLower() <> ResourceStrings.IgnoredColumnName Then
            AttachmentComboBox.Items.Add(columnName)
            ActionComboBox.Items.Add(columnName)
        End If
        ReferenceComboBox.Items.Add(columnName)
    End Sub

    ''' <summary>
    ''' Resets all three combos to None after they are rebuilt. This only works because
    ''' InitializeColumnComboBoxes always puts None at index 0.
    ''' </summary>
    Private Sub SelectDefaultColumns()
        AttachmentComboBox.SelectedIndex = 0
        ActionComboBox.SelectedIndex = 0
        ReferenceComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, each showing one field error. The checks
    ''' are: a file name is present; the last extraction succeeded (cmdViewExtractedMetadata is
    ''' enabled only when LoadMetadata reported data); every action type except Add needs a
    ''' reference column; and Mixed also needs an action column.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(txtFileName.Text) = "" Then
            ShowFieldError(txtFileName, ResourceStrings.FileNameRequiredMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Not cmdViewExtractedMetadata.Enabled Then
            ShowFieldError(txtFileName, ResourceStrings.MetadataNotExtractedMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If Not (CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Add) And ReferenceComboBox.SelectedIndex = 0 Then
            ShowFieldError(ReferenceComboBox, ResourceStrings.ReferenceColumnRequiredMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        If CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetActionType() = Pelvera.DocKIT.AllList.BaseActionType.Mixed And ActionComboBox.SelectedIndex = 0 Then
            ShowFieldError(ActionComboBox, ResourceStrings.ActionColumnRequiredMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the controls into TaskSettings. The file and sheet go to both Lookup and
    ''' BatchOptions. Index 0 of each column or format combo is stored as option False or as an
    ''' empty string. Navigator.IsDirty is set and MyBase.Save runs in Finally, even if a step
    ''' throws.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _taskSettings.Lookup.MetadataFile = txtFileName.Text
            _taskSettings.BatchOptions.BatchFileName = txtFileName.Text
            ' The sheet panel is enabled only for spreadsheet extensions. For any other file the
            ' stored sheet name is cleared, so a stale sheet from an earlier spreadsheet is not
            ' kept.
            If SheetNamePanel.Enabled Then
                _taskSettings.Lookup.MetadataSheet = cboSheetName.Text
                _taskSettings.BatchOptions.BatchSheetName = cboSheetName.Text
            Else
                _taskSettings.Lookup.MetadataSheet = ""
                _taskSettings.BatchOptions.BatchSheetName = ""
            End If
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
            ' The action settings come from the panel visibility set in Load. Action panel visible
            ' means Mixed, and the per-row action column is used. Fill-in panel visible means Add,
            ' a standard action. Attachment panel hidden means Delete, a standard action with
            ' ItemAction set to Delete. Any other combination is only logged.
            If ActionPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = False
                _taskSettings.Metadata.MixedActionOption = True
                _taskSettings.Metadata.ItemAction = ItemActionOptions.None
                _taskSettings.Metadata.ActionColumn = ActionComboBox.Text
            ElseIf AllowFillinPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = True
                _taskSettings.Metadata.MixedActionOption = False
                _taskSettings.Metadata.ActionColumn = ""
            ElseIf Not AttachmentPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = True
                _taskSettings.Metadata.MixedActionOption = False
                _taskSettings.Metadata.ItemAction = ItemActionOptions.Delete
                _taskSettings.Metadata.ActionColumn = ""
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LogSaveMethod, ResourceStrings.LogSaveActionMessage)
            End If
            ' The fill-in choice is saved whatever the panel visibility is. If neither of the
            ' first two radio buttons is checked, AppendIfFillInEnabled is stored.
            If DoNotAddNewValuesOption.Checked Then
                _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.DoNotAppend
            ElseIf AddNewValuesRegardlessOption.Checked Then
                _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.AppendAlways
            Else
                _taskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.AppendIfFillInEnabled
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LogSaveMethod, ex.Message)
        Finally
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared before reading. If GetSheetNames throws, the error is logged and the
    ''' list stays empty, so the caller leaves the sheet combo disabled.
    ''' </summary>
    Private Sub LoadSheetNames()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(CredentialHelpers.SheetReader.GetSheetNames(txtFileName.Text).ToArray())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSheetNamesModule, ResourceStrings.LogSheetNamesMethod, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs an extraction for the current file and sheet through processStatusUpdater, then enables
    ''' or disables the dependent panels and the preview button based on the result. On success it
    ''' rebuilds the column combos from Lookup.ContentTable. The owner handle is cleared, set to
    ''' this view, and cleared again, so it ends at IntPtr.Zero on the normal path.
    ''' </summary>
    Private Sub LoadMetadata()
        Dim contentTable As DataTable
        Dim loaded As Boolean
        Try
            loaded = False
            Me.Cursor = Cursors.WaitCursor
            CredentialHelpers.ControlInvoker.SetOwnerHandle(IntPtr.Zero)
            Me.Refresh()
            ' StartProcess raises ProcessStart, and the handler there does the actual extraction.
            ' _dataLoaded and _exceptionMessage are read only after this call.
            processStatusUpdater.StartProcess(Me, ResourceStrings.ExtractProcessName, Nothing)
            If Not String.IsNullOrEmpty(_exceptionMessage) Then
                ShowFieldError(txtFileName, _exceptionMessage, Title, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
            loaded = _dataLoaded
            Me.Refresh()
            CredentialHelpers.ControlInvoker.SetOwnerHandle(Me.Handle)
            ' The enabled state of the preview button doubles as the "data extracted" flag that
            ' Validate checks.
            cmdViewExtractedMetadata.Enabled = loaded
            cmdClear.Enabled = True
            ssoPanel.Enabled = loaded
            ReferencePanel.Enabled = loaded
            ActionPanel.Enabled = loaded
            AttachmentPanel.Enabled = loaded
            DateTimePanel.Enabled = loaded
            FillinPanel.Enabled = loaded
            Fillinheader.Enabled = loaded
            If loaded Then
                ' For example, 120 rows found gives "120" followed by RowsFoundSuffix.
                StatusLabel.Text = CStr(_rowCount) & ResourceStrings.RowsFoundSuffix
            Else
                StatusLabel.Text = ""
            End If
            contentTable = Nothing
            ' The combos are rebuilt only when extraction succeeded and produced a table.
            ' Otherwise they keep their previous items.
            If loaded Then
                contentTable = _taskSettings.Lookup.ContentTable
                If contentTable IsNot Nothing Then
                    InitializeColumnComboBoxes()
                    For Each column As DataColumn In contentTable.Columns
                        ' Each column is added in its own Try, so one bad name is logged and the
                        ' remaining columns are still listed.
                        Try
                            AddColumnName(column.ColumnName)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LogLoadMetadataMethod, ResourceStrings.AddColumnFailedMessage, ex.Message)
                        End Try
                    Next
                    SelectDefaultColumns()
                End If
            End If
            Me.Cursor = Cursors.Default
            CredentialHelpers.ControlInvoker.SetOwnerHandle(IntPtr.Zero)
            Me.Refresh()
            IsDirty = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LogLoadMetadataMethod, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the file name to show. For a batch-type source with no source path, it uses the saved
    ''' metadata file, or the batch file name when no metadata file is saved. For any other source
    ''' it uses the saved metadata file. _exception suppresses sheet-triggered reloads while the
    ''' text changes.
    ''' </summary>
    Private Sub LoadFileName()
        Try
            _exception = True
            If String.IsNullOrEmpty(CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetSourcePath()) AndAlso CType(_taskSettings, Pelvera.DocKIT.AllList.TaskBase).GetSourceType() = ResourceStrings.BatchSourceType Then
                If String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile) Then
                    txtFileName.Text = _taskSettings.BatchOptions.BatchFileName
                Else
                    txtFileName.Text = _taskSettings.Lookup.MetadataFile
                End If
            Else
                txtFileName.Text = _taskSettings.Lookup.MetadataFile
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LogLoadFileNameMethod, ex.Message)
        Finally
            _exception = False
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page to "no source". Blanking txtFileName makes its TextChanged handler return
    ''' early, and the sheet list, status text and the panels disabled here stay empty or off until
    ''' a new file is chosen.
    ''' </summary>
    Private Sub ClearMetadataSource()
        txtFileName.Text = ""
        cmdViewExtractedMetadata.Enabled = False
        cmdClear.Enabled = False
        cboSheetName.Items.Clear()
        ssoPanel.Enabled = False
        ReferencePanel.Enabled = False
        ActionPanel.Enabled = False
        AttachmentPanel.Enabled = False
        DateTimePanel.Enabled = False
        StatusLabel.Text = ""
        IsDirty = True
        ClearFieldErrors()
    End Sub

    ''' <summary>
    ''' Does the extraction when LoadMetadata starts the extract process. The flags are reset first
    ''' so a failed run never leaves an earlier success in place. Any exception is caught and stored
    ''' in _exceptionMessage for LoadMetadata to show. The marquee style is turned off in Finally.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim processName As String = e.ProcessName
        If processName = ResourceStrings.ExtractProcessName Then
            _dataLoaded = False
            _exceptionMessage = String.Empty
            Try
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ExtractStatusMessage)
                processStatusUpdater.MarqueeStyle = True
                ' The file name is lower-cased before it is passed, the same way the preview click
                ' writes it into Lookup.
                _dataLoaded = _taskSettings.Lookup.ExtractMetadata(txtFileName.Text.ToLower(), cboSheetName.Text.ToString(), _rowCount)
            Catch ex As Exception
                _dataLoaded = False
                _exceptionMessage = ex.Message
            Finally
                processStatusUpdater.MarqueeStyle = False
            End Try
        End If
    End Sub

    Private Sub ViewSampleMetadataButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewSampleMetadataButton.Click
        ' Opens the sample menu just below the button by offsetting the point by the button's
        ' height.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Copies the embedded CSV sample text into the sample folder and opens it with the shell's
    ''' default application. FileMode.Create overwrites an earlier copy. Nothing happens if the
    ''' resource stream is not found. Errors are logged, and the Finally block closes the resource
    ''' stream and the writer.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CSVToolStripMenuItem.Click
        Dim content As String
        Dim sampleFileStream As FileStream
        Dim reader As StreamReader
        Dim resourceStream As Stream = Nothing
        sampleFileStream = Nothing
        reader = Nothing
        content = Nothing
        Dim writer As StreamWriter = Nothing
        Try
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.CsvSampleResourceName)
            If resourceStream IsNot Nothing Then
                If Not Directory.Exists(CredentialHelpers.AppPaths.SampleFolder) Then
                    Directory.CreateDirectory(CredentialHelpers.AppPaths.SampleFolder)
                End If
                sampleFileStream = New FileStream(CredentialHelpers.AppPaths.SampleFolder & ResourceStrings.CsvSampleFileName, FileMode.Create, FileAccess.ReadWrite)
                reader = New StreamReader(resourceStream)
                content = reader.ReadToEnd()
                writer = New StreamWriter(sampleFileStream)
                writer.Write(content)
                If writer IsNot Nothing Then
                    writer.Flush()
                End If
                Process.Start(CredentialHelpers.AppPaths.SampleFolder & ResourceStrings.CsvSampleFileName)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSampleModule, ResourceStrings.LogSampleMethod, ex)
        Finally
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
            If writer IsNot Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the embedded Excel sample byte for byte into the sample folder and opens it. It uses
    ''' binary streams rather than text streams so the file content is not re-encoded.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim content As String
        Dim sampleFileStream As FileStream
        Dim reader As BinaryReader
        Dim resourceStream As Stream = Nothing
        sampleFileStream = Nothing
        reader = Nothing
        content = Nothing
        Dim writer As BinaryWriter = Nothing
        Try
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(ResourceStrings.ExcelSampleResourceName)
            If resourceStream IsNot Nothing Then
                If Not Directory.Exists(CredentialHelpers.AppPaths.SampleFolder) Then
                    Directory.CreateDirectory(CredentialHelpers.AppPaths.SampleFolder)
                End If
                sampleFileStream = New FileStream(CredentialHelpers.AppPaths.SampleFolder & ResourceStrings.ExcelSampleFileName, FileMode.Create, FileAccess.ReadWrite)
                writer = New BinaryWriter(sampleFileStream)
                If writer IsNot Nothing Then
                    ' A VB array bound of 4096 gives 4097 elements, so each Read asks for up to
                    ' 4097 bytes. Only bytesRead bytes are written, so a short final read copies
                    ' no leftover data.
                    Dim buffer(4096) As Byte
                    Dim bytesRead As Integer = resourceStream.Read(buffer, 0, buffer.Length)
                    While bytesRead > 0
                        writer.Write(buffer, 0, bytesRead)
                        Array.Clear(buffer, 0, buffer.Length)
                        bytesRead = resourceStream.Read(buffer, 0, buffer.Length)
                    End While
                End If
                If writer IsNot Nothing Then
                    writer.Flush()
                End If
                Process.Start(CredentialHelpers.AppPaths.SampleFolder & ResourceStrings.ExcelSampleFileName)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSampleModule, ResourceStrings.LogSampleMethod, ex)
        Finally
            If resourceStream IsNot Nothing Then
                resourceStream.Close()
                resourceStream.Dispose()
                resourceStream = Nothing
            End If
            If writer IsNot Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user type a sheet name that GetSheetNames did not list. InputBox returns an empty
    ''' string on cancel, so nothing is added then, and a name already in the list is not added
    ''' again.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HiddenSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(ResourceStrings.HiddenSheetPrompt, ResourceStrings.HiddenSheetTitle, "", -1, -1)
        If Not String.IsNullOrEmpty(sheetName) And Not cboSheetName.Items.Contains(sheetName) Then
            ' Selecting the new entry raises the sheet-change event, and LoadMetadata then
            ' extracts from the typed sheet.
            Dim index As Integer = cboSheetName.Items.Add(sheetName)
            cboSheetName.SelectedIndex = index
            LoadMetadata()
        End If
    End Sub

    Private Sub OptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        ClearFieldErrors()
    End Sub

    Private Sub ActionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ActionComboBox.SelectedIndexChanged
        IsDirty = True
        ClearFieldErrors()
    End Sub

    Private Sub ReferenceComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ReferenceComboBox.SelectedIndexChanged
        IsDirty = True
        ClearFieldErrors()
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Try
            _exception = True
            If LookupFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then
                Environment.CurrentDirectory = CredentialHelpers.AppPaths.StartupFolder
                Return
            End If
            Environment.CurrentDirectory = CredentialHelpers.AppPaths.StartupFolder
            IsDirty = True
            ClearFieldErrors()
            Me.Refresh()
            txtFileName.Text = LookupFileSelectorDialog.FileName
            cmdClear.Enabled = True
            StatusLabel.Text = ""
            If GetFieldError(txtFileName) = "" Then
                LoadMetadata()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogBrowseModule, ResourceStrings.LogBrowseMethod, ex.Message)
            ShowFieldError(txtFileName, ex.Message, ResourceStrings.BrowseErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ClearMetadataSource()
        Finally
            _exception = False
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to every change of the file name, including the ones made by Load and by the browse
    ''' handlers. A blank name stops after clearing errors. A name without a spreadsheet extension
    ''' clears the sheet list. A spreadsheet name reloads the sheet list and selects its first
    ''' entry, which raises the sheet-change event.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        ClearFieldErrors()
        IsDirty = True
        If Trim(txtFileName.Text) = "" Then
            Return
        End If
        If Not txtFileName.Text.ToLower().EndsWith(ResourceStrings.SheetFileExtension) AndAlso Not txtFileName.Text.ToLower().EndsWith(ResourceStrings.SheetFileExtension2) Then
            cboSheetName.Items.Clear()
            Return
        End If
        SheetNamePanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        Cursor.Current = Cursors.Default
        cboSheetName.Enabled = cboSheetName.Items.Count > 0
        IsDirty = True
        If cboSheetName.Enabled Then
            HiddenSheetButton.Enabled = True
            cboSheetName.SelectedIndex = 0
            ClearFieldErrors()
        End If
    End Sub

    Private Sub SettingChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Loads metadata for the new sheet unless _exception is set by a running browse handler. It
    ''' also skips the load when txtFileName has a field error, so an invalid file name never
    ''' reaches ExtractMetadata.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSheetName.SelectedIndexChanged
        If Not _exception Then
            ClearFieldErrors()
            If String.IsNullOrEmpty(GetFieldError(txtFileName)) Then
                LoadMetadata()
            End If
            IsDirty = True
        End If
    End Sub

End Class
End Namespace
