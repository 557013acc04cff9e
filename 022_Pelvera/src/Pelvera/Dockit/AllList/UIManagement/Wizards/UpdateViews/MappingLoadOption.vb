' Wizard page where the user picks a lookup data file and, for Excel files, a sheet. It reads the
' file through a ProcessStatusUpdater, then fills a checked list of columns and the Reference,
' Action and Attachment column choosers, and writes those choices back into the shared
' TaskSettings on Save. ExtractMetadataFile starts the "CreatingDataTableFromExcelFile" process,
' and the ProcessStart handler leaves its results in _extractionCompleted, _errorMessage and
' _totalRecordCount for ExtractMetadataFile to read once StartProcess returns. The selectAllByCode
' and _isDuringBrowseButtonClickEvent flags stop event handlers from re-running work while code
' changes controls. Load restores saved settings, Validate gates navigation, and Save writes the
' result.
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports System.IO

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
Public Class MappingLoadOption
    Inherits FormView
    Implements IWizardViewTransition

#Region " Variables "

    ''' <summary>
    ''' Set from the wizard's IsNewTask in CheckSelectedItems; when an existing task is being
    ''' edited, the select-all box is cleared before the saved columns are checked again.
    ''' </summary>
    Private _isnew As Boolean = False
    ''' <summary>
    ''' Guard flag. While it is True, chkSelectAll_CheckedChanged returns at once, so code can bring
    ''' the select-all box in line with the list without SetAllSelected checking or unchecking every
    ''' column. Every place that sets it True sets it back to False afterwards.
    ''' </summary>
    Private selectAllByCode As Boolean = False
    Private _taskSettings As TaskSettings
    Private _metadata As Model.MetadataSettings
    Private _folderOptions As Model.FolderOptions
    Private _externalTable As System.Data.DataTable
    Private _taskType As String
    Private _lookup As Model.LookupDataFile
    Private _tempList As New List(Of String)
    Private _MetadataList As New List(Of String)
    Private _allowFillInSettings As Pelvera.SharePoint.Remoting.FillInFieldAppendType

    Private m_ItemCheckedByCode As Boolean = False

    Private SystemFieldsList As New List(Of String)
    ''' <summary>
    ''' While True, cboSheetName_SelectedIndexChanged skips extraction. Setting txtFileName.Text
    ''' selects sheet 0 through TextChanged, which would otherwise start an extraction in the middle
    ''' of a browse. The flag is cleared in the Finally blocks of LoadBatchPanel and
    ''' cmdBrowse_Click.
    ''' </summary>
    Private _isDuringBrowseButtonClickEvent As Boolean = False
    ''' <summary>
    ''' Holds the exception message from the last failed read in the ProcessStart handler. It is
    ''' emptied at the start of each extraction and shown by ExtractMetadataFile when it is not
    ''' empty.
    ''' </summary>
    Private _errorMessage As String = String.Empty
    ''' <summary>
    ''' Declared WithEvents so processStatusUpdater_ProcessStart is wired to it; the process name
    ''' passed to StartProcess decides what that handler does.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Outputs of the last extraction. _extractionCompleted takes the result of
    ''' IsValidMetadataTable, and _totalRecordCount, passed as its third argument, is shown in
    ''' StatusLabel and handed to the data viewer as its row count.
    ''' </summary>
    Private _extractionCompleted As Boolean = False
    Private _totalRecordCount As Long = 0

#End Region

#Region " Delegates "

    Private Delegate Sub ShowErrorMessageCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)
    Private Delegate Sub SetErrorCallBack(ByVal textBoxObject As Control, ByVal errorMessage As String)


#End Region


    ''' <summary>
    ''' The settings passed here are replaced in Load by the navigator's ITaskContext.TaskSettings,
    ''' so after loading the view edits the wizard's shared settings object.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Model.TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        InitializeComponent()
    End Sub

#Region " IWizardViewTransition Members "

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Dim isCancelSupported As Boolean


            'Issue#ES_DA-25
            'To convert this as a common code for all the Load
            '& Update task.
            'Begin
            isCancelSupported = True
            'End

            Return isCancelSupported
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered on the last view, when there is no next view name, or at any point while
    ''' editing a task that is not new. Or evaluates both operands, so GetWizardObjectIsNewValue is
    ''' always called.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return Me.Navigator.NextViewName = String.Empty Or Not _
                    TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Going Back does not run Validate, so a page with no file or no reference column chosen does
    ''' not block backward navigation.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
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

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Re-applies the saved Metadata.Columns to LBColumns after extraction has filled the list.
    ''' Saved names not in the list (IndexOf gives -1) are skipped. Example: list A, B, C with saved
    ''' A and C gives two checked items, the select-all box stays unchecked, and lblCounts shows 2.
    ''' Each column has its own Try so one failure does not stop the rest.
    ''' </summary>
    Private Sub CheckSelectedItems()
        Try
            ' If ParentForm is not a LibraryTaskWizard the cast throws, the outer Catch logs it,
            ' and no saved column gets checked.
            _isnew = CType(Me.ParentForm, LibraryTaskWizard).WizardBaseObject.IsNewTask

            If _taskSettings.Metadata.Columns.Count >= 0 And Not _isnew Then
                chkSelectAll.Checked = False
            End If

            For Each s As String In _taskSettings.Metadata.Columns
                Try
                    Dim i As Integer = LBColumns.Items.IndexOf(s)
                    If Not i.Equals(-1) Then
                        LBColumns.SetItemChecked(i, True)
                    End If

                    ' Once every item is checked, the select-all box is ticked under the guard
                    ' flag, so the handler does not run SetAllSelected again.
                    If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                        selectAllByCode = True
                        chkSelectAll.Checked = True
                        selectAllByCode = False
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "CheckSelectedItems", ex.Message)

                End Try

            Next

            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "CheckSelectedItems", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Selects the item that matches find exactly; ComboBox.FindStringExact ignores case. A missing
    ''' or empty name falls back to index 0, the "None" entry, so a saved column absent from the new
    ''' file shows as "None". An empty combo is left alone, because setting SelectedIndex there
    ''' would throw.
    ''' </summary>
    Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim index As Integer = sender.FindStringExact(find)
            If index < 0 Then
                index = 0
            End If
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = index
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "FindAndSelectMetadataField", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each chooser is reset with "None" at index 0. Validate and Save read SelectedIndex 0 as "no
    ''' column chosen", so "None" must stay the first item.
    ''' </summary>
    Private Sub ClearMetadataFileComboBox()
        AttachmentComboBox.Items.Clear()
        AttachmentComboBox.Items.Add("None")
        ActionComboBox.Items.Clear()
        ActionComboBox.Items.Add("None")
        ReferenceComboBox.Items.Clear()
        ReferenceComboBox.Items.Add("None")
    End Sub

    ''' <summary>
    ''' A column named guid, in any case, is left out of the Attachment and Action choosers but is
    ''' still offered as a Reference column.
    ''' </summary>
    Private Sub AddMetadataField(ByVal fieldName As String)
        If fieldName.ToLower <> "guid" Then
            AttachmentComboBox.Items.Add(fieldName)
            ActionComboBox.Items.Add(fieldName)
        End If

        ReferenceComboBox.Items.Add(fieldName)
    End Sub

    ''' <summary>
    ''' Each combo must already hold at least one item or setting index 0 throws;
    ''' ClearMetadataFileComboBox guarantees the "None" entry before this runs.
    ''' </summary>
    Private Sub SelectMetadataFieldByDefault()
        AttachmentComboBox.SelectedIndex = 0
        ActionComboBox.SelectedIndex = 0
        ReferenceComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The saved list is cleared first so that unchecked columns drop out; it is then refilled with
    ''' the checked items in list order.
    ''' </summary>
    Private Sub SaveSelectedColumns()
        Try
            _taskSettings.Metadata.Columns.Clear()
            For Each s As String In LBColumns.CheckedItems
                _taskSettings.Metadata.Columns.Add(s)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "SaveSelectedColumns", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only changes check states; callers update lblCounts and the select-all box themselves.
    ''' </summary>
    Private Sub SetAllSelected(ByVal Selected As Boolean)
        Dim I As Integer
        Try
            For I = 0 To LBColumns.Items.Count - 1 Step 1
                LBColumns.SetItemChecked(I, Selected)
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "SetAllSelected", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' If FileInfoFetcher throws, the error is only logged and the combo stays empty, which
    ''' TextChanged then uses to disable the sheet combo.
    ''' </summary>
    Private Sub LoadSheets()
        cboSheetName.Items.Clear()
        Try
            cboSheetName.Items.AddRange(FileInfoFetcher.GetSheetNames(txtFileName.Text).ToArray)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType().Name, "LoadSheets", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the read as "CreatingDataTableFromExcelFile" and reads the result flags the
    ''' ProcessStart handler set. It enables the view button, the column panels and the column list
    ''' only on success. On success it rebuilds the three choosers and LBColumns from
    ''' Lookup.ContentTable, with every column checked. On failure it disables the list and unchecks
    ''' select-all, which unchecks any items still listed.
    ''' </summary>
    Private Sub ExtractMetadataFile()
        Try
            Dim bResult As Boolean = False
            Me.Cursor = Cursors.WaitCursor
            GridView.LockWindowUpdate(IntPtr.Zero)

            Me.Refresh()
            processStatusUpdater.StartProcess(Me, "CreatingDataTableFromExcelFile", Nothing)

            ' Shows the exception text captured by the handler, for example an unreadable file, as
            ' an information message on txtFileName.
            If Not String.IsNullOrEmpty(_errorMessage) Then
                Me.ShowErrorMessage(txtFileName, _errorMessage, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            bResult = _extractionCompleted
            Me.Refresh()
            ' Validate treats cmdViewExtractedMetadata.Enabled as "the last extraction succeeded",
            ' so it must follow bResult.
            GridView.LockWindowUpdate(Me.Handle)

            cmdViewExtractedMetadata.Enabled = bResult
            cmdClear.Enabled = True
            ReferencePanel.Enabled = bResult
            ActionPanel.Enabled = bResult
            AttachmentPanel.Enabled = bResult
            DateTimePanel.Enabled = bResult

            If bResult Then
                StatusLabel.Text = _totalRecordCount & " records retrieved"
            Else
                StatusLabel.Text = ""
            End If

            ' If the extraction succeeded but ContentTable is Nothing, the choosers and list keep
            ' their previous contents.
            Dim visibleTable As System.Data.DataTable = Nothing

            If bResult Then
                visibleTable = _taskSettings.Lookup.ContentTable
                If Not visibleTable Is Nothing Then

                    Me.ClearMetadataFileComboBox()
                    LBColumns.Items.Clear()

                    MetadataColumns.Enabled = True

                    For Each column As DataColumn In visibleTable.Columns
                        Try
                            Me.AddMetadataField(column.ColumnName)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "ExtractMetadataFile", New Object() {"add column", ex.Message})
                        End Try
                        Try
                            ' The unique document id and GUID columns are kept out of the checked
                            ' list but are still offered to the choosers, subject to
                            ' AddMetadataField's guid rule.
                            If Not String.Equals(DocumentTableFields.UniqueDocumentId, _
                                column.ColumnName.ToLower, _
                                StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(DocumentTableFields.GUID, column.ColumnName.ToLower, StringComparison.InvariantCultureIgnoreCase) Then
                                LBColumns.Items.Add(column.ColumnName, True)
                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "ExtractMetadataFile", New Object() {"add checkbox", ex.Message})
                        End Try
                    Next

                    ' With the guard off, ticking the box runs SetAllSelected(True); if the box
                    ' was already ticked no event fires, and the items are checked anyway because
                    ' they were added checked.
                    selectAllByCode = False
                    chkSelectAll.Checked = True
                    lblCounts.Text = LBColumns.CheckedItems.Count.ToString()

                    ' Every chooser starts on "None"; Load afterwards restores the saved choices
                    ' with FindAndSelectMetadataField.
                    Me.SelectMetadataFieldByDefault()
                End If
            Else
                MetadataColumns.Enabled = False
                chkSelectAll.Checked = False
            End If


            Me.Cursor = Cursors.Default
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.Refresh()
            ' Marked dirty whether or not extraction succeeded.
            IsDirty = True


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "ExtractMetadataFile", ex.Message)

        End Try
    End Sub

    Private Sub LoadBatchPanel()
        Try
            _isDuringBrowseButtonClickEvent = True
            ' Batch tasks started from the UI with no task name show the batch file, unless a
            ' lookup metadata file is already set; in all other cases the lookup metadata file is
            ' shown.
            If String.IsNullOrEmpty(_taskSettings.TaskName) AndAlso _taskSettings.TaskType = "Batch" Then
                'If task type is Batch and executed from UI then show the LoadBatchFileName.
                'In Filename for Create-Update task we will show the lookup file
                'If task name is not empty(i.e from settings file) return settings.Lookup.MetadataFile
                If String.IsNullOrEmpty(_taskSettings.Lookup.MetadataFile) Then 'if the Metadata fiile is not used in the task
                    txtFileName.Text = _taskSettings.BatchOptions.BatchFileName
                Else
                    txtFileName.Text = _taskSettings.Lookup.MetadataFile
                End If
            Else
                txtFileName.Text = _taskSettings.Lookup.MetadataFile
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "LoadBatchPanel", ex.Message)
        Finally
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page to "no file". Emptying txtFileName raises TextChanged, which disables
    ''' SheetNamePanel. The choosers are emptied without the "None" entry, which ExtractMetadataFile
    ''' or Load adds back. Disabling cmdViewExtractedMetadata makes Validate reject the page until a
    ''' new extraction succeeds.
    ''' </summary>
    Private Sub ClearLookupFileView()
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
        lblCounts.Text = "0"
        ReferenceComboBox.Items.Clear()
        ActionComboBox.Items.Clear()
        AttachmentComboBox.Items.Clear()
        StatusLabel.Text = ""
        IsDirty = True
        Me.ClearError()
    End Sub

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Order matters here. The choosers are reset, the shared settings are taken from the
    ''' navigator, and the file name is set, which through TextChanged loads sheets and selects the
    ''' first one. Next the saved sheet is picked and extraction runs. Saved columns are re-checked
    ''' only after the list exists. Then panels are shown by action type and saved choices and
    ''' formats are restored. MyBase.Load runs in Finally, so it runs even after an error.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            GridView.LockWindowUpdate(Me.Handle)

            Me.ClearMetadataFileComboBox()

            _taskSettings = CType(Me.Navigator, ITaskContext).TaskSettings
            txtFileName.Text = _taskSettings.Lookup.MetadataFile

            ' The saved sheet can only be restored when TextChanged has already filled the sheet
            ' combo.
            If _taskSettings.Lookup.MetadataSheet <> "" AndAlso cboSheetName.Items.Count > 0 Then
                If cboSheetName.FindStringExact(_taskSettings.Lookup.MetadataSheet) > 0 Then
                    cboSheetName.Text = _taskSettings.Lookup.MetadataSheet
                Else
                    cboSheetName.SelectedIndex = 0
                End If

                HiddenSheetButton.Enabled = True 'enable the sheetbutton
            Else
                HiddenSheetButton.Enabled = True 'enable the sheetbutton
                Me.ClearError()
            End If

            'populate columns
            If txtFileName.Text.Trim() <> String.Empty Then
                If String.IsNullOrEmpty(Me.GetError(txtFileName)) Then
                    ExtractMetadataFile()
                End If
            End If

            'select item in checklistbox
            CheckSelectedItems()

            ' Update shows the date/time, attachment and reference panels; CheckIn shows only the
            ' action panel; Mixed shows all four and restores the saved Action column. Other
            ' action types leave the panels as they are. Save later relies on these visibilities
            ' to pick the action mode.
            If _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Update Then
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = False
            ElseIf _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.CheckIn Then
                DateTimePanel.Visible = False
                AttachmentPanel.Visible = False
                ReferencePanel.Visible = False
                ActionPanel.Visible = True
            ElseIf _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Mixed Then
                DateTimePanel.Visible = True
                AttachmentPanel.Visible = True
                ReferencePanel.Visible = True
                ActionPanel.Visible = True
                FindAndSelectMetadataField(ActionComboBox, _taskSettings.Metadata.ActionColumn)
            End If

            ' The ProcessStart handler in this class acts only on
            ' "CreatingDataTableFromExcelFile".
            If DateTimePanel.Visible Then 'loading the dates and time format, when we select the task anyother than CheckIn task type.
                processStatusUpdater.StartProcess(Me, "GettingDateAndTimeFormats", Nothing)
            End If

            If _taskSettings.Metadata.AttachmentOption Then
                FindAndSelectMetadataField(AttachmentComboBox, _taskSettings.Metadata.AttachmentColumn)
            End If

            If _taskSettings.Metadata.ReferenceOption Then
                FindAndSelectMetadataField(ReferenceComboBox, _taskSettings.Metadata.ReferenceColumn)
            End If

            ' An empty saved format selects the first entry, and Save maps index 0 back to an
            ' empty string, so the two round-trip.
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

            ' AllowFillInSettings is set to At both here and in Save, so it always holds At after
            ' this page.
            _taskSettings.Metadata.AllowFillInSettings = Updating.FillInFieldOptions.At
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "Load", ex.Message)
        Finally
            GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, which is shown against its control: a
    ''' file name, then a successful extraction, then the required columns. A Reference column is
    ''' required for every action type except Update. An Action column is required for Mixed, and is
    ''' only checked when the reference test passed, because of ElseIf. Example: Mixed with a
    ''' reference chosen but Action on "None" fails the second branch.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Trim(txtFileName.Text) = "" Then
            Me.ShowErrorMessage(txtFileName, "Enter the filename.")
            Return False
        End If

        If Not cmdViewExtractedMetadata.Enabled Then
            Me.ShowErrorMessage(txtFileName, "Please select the valid metadata file.")
            Return False
        End If


        If Not (_taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Update) And _
           ReferenceComboBox.SelectedIndex = 0 Then

            Me.ShowErrorMessage(ReferenceComboBox, "This is used to identify your item in Dockit ALLList.")
            Return False

        ElseIf _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Mixed And _
                ActionComboBox.SelectedIndex = 0 Then

            Me.ShowErrorMessage(ActionComboBox, "You must ensure that you have defined a valid Action column from your lookup data file to use this task type.", "")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The file name goes to both Lookup and BatchOptions. The sheet name is stored only when
    ''' SheetNamePanel is enabled, which TextChanged allows only for .xls and .xlsx files; otherwise
    ''' both are blanked. A chooser on index 0 ("None") turns its option off and clears its column.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _taskSettings.Lookup.MetadataFile = txtFileName.Text
            _taskSettings.BatchOptions.BatchFileName = txtFileName.Text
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

            SaveSelectedColumns()

            ' ActionPanel is visible for CheckIn and Mixed, which selects mixed actions driven by
            ' ActionColumn. With both panels hidden, standard CheckInAll is used. Otherwise
            ' (Update) standard actions are used and ItemAction is left unchanged.
            If ActionPanel.Visible Then
                _taskSettings.Metadata.StandardActionOption = False
                _taskSettings.Metadata.MixedActionOption = True
                _taskSettings.Metadata.ItemAction = Model.ItemActionOptions.None
                _taskSettings.Metadata.ActionColumn = ActionComboBox.Text
            Else
                If Not AttachmentPanel.Visible Then
                    _taskSettings.Metadata.StandardActionOption = True
                    _taskSettings.Metadata.MixedActionOption = False
                    _taskSettings.Metadata.ItemAction = Updating.Model.ItemActionOptions.CheckInAll
                    _taskSettings.Metadata.ActionColumn = ""
                Else
                    _taskSettings.Metadata.StandardActionOption = True
                    _taskSettings.Metadata.MixedActionOption = False
                    _taskSettings.Metadata.ActionColumn = ""
                End If

            End If

            _taskSettings.Metadata.AllowFillInSettings = Updating.FillInFieldOptions.At
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "Save", ex.Message)
        Finally
            ' The navigator is marked dirty and MyBase.Save runs in Finally, so both happen even
            ' when writing a setting threw.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

#End Region

#Region " Sender Property Delegate Methods "

    ''' <summary>
    ''' Handles only "CreatingDataTableFromExcelFile". It resets both outputs before the read, so a
    ''' failure never leaves an earlier success behind. It then asks Lookup.IsValidMetadataTable to
    ''' read the lowercased path and the chosen sheet. Any exception becomes _errorMessage with
    ''' completion False. The marquee runs only during the read and is switched off in Finally.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, _
       ByVal e As ProcessStartEventArgs) _
       Handles processStatusUpdater.ProcessStart

        Dim processName As String = e.ProcessName

        If processName = "CreatingDataTableFromExcelFile" Then

            _extractionCompleted = False
            _errorMessage = String.Empty
            Try

                processStatusUpdater.OnProcessStatusUpdate("ReadingDataFile")
                processStatusUpdater.MarqueeStyle = True
                _extractionCompleted = _
                _taskSettings.Lookup.IsValidMetadataTable(txtFileName.Text.ToLower(), _
                                                          cboSheetName.Text.ToString(), _
                                                          _totalRecordCount)
            Catch ex As Exception
                _extractionCompleted = False
                _errorMessage = ex.Message
            Finally
                processStatusUpdater.MarqueeStyle = False
            End Try
        End If

    End Sub
#End Region


#Region " Sender Event Methods "

    ''' <summary>
    ''' Runs on every edit. The sheet panel is disabled and errors are cleared first. Names not
    ''' ending in .xls or .xlsx, ignoring case, for example "data.CSV", end with an empty sheet
    ''' list. Excel names reload the sheets. The sheet combo is enabled only if any were found, and
    ''' the first sheet is selected, which raises cboSheetName_SelectedIndexChanged and extracts
    ''' unless the browse flag is set.
    ''' </summary>
    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        SheetNamePanel.Enabled = False
        Me.ClearError()
        IsDirty = True
        If Trim(txtFileName.Text) <> "" Then
            If Not txtFileName.Text.ToLower.EndsWith(".xls") AndAlso Not txtFileName.Text.ToLower.EndsWith(".xlsx") Then
                cboSheetName.Items.Clear()
                Return
            End If

            SheetNamePanel.Enabled = True
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            LoadSheets()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            cboSheetName.Enabled = cboSheetName.Items.Count > 0
            If cboSheetName.Items.Count > 0 Then
                cboSheetName.SelectedIndex = 0
            End If

            IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Cancel leaves the page unchanged. Both branches reset Environment.CurrentDirectory to
    ''' CommonUserDataPath. The browse flag stops the sheet selection that setting txtFileName
    ''' causes from extracting, so extraction happens once below, and only if txtFileName has no
    ''' error. Any exception is logged, shown as "Invalid Metadata file." and followed by a full
    ''' reset of the page.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            _isDuringBrowseButtonClickEvent = True
            If LookupFileSelectorDialog.ShowDialog() = DialogResult.Cancel Then
                Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                Exit Sub
            Else
                Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
            End If
            IsDirty = True

            Me.ClearError()
            Me.Refresh()
            txtFileName.Text = LookupFileSelectorDialog.FileName
            cmdClear.Enabled = True
            StatusLabel.Text = ""
            If (Me.GetError(txtFileName) = "") Then
                Me.ExtractMetadataFile()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "cmdBrowse_Click", ex.Message)
            Me.ShowErrorMessage(txtFileName, ex.Message, _
                           "Invalid Metadata file.", _
                           MessageBoxButtons.OK, _
                           MessageBoxIcon.Warning)

            ClearLookupFileView()
        Finally
            _isDuringBrowseButtonClickEvent = False
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current path, lowercased as in extraction, and the sheet into Lookup, then passes
    ''' Lookup itself to the viewer as its page reader, with the row count from the last extraction.
    ''' </summary>
    Private Sub cmdViewExtractedMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewExtractedMetadata.Click
        Dim LookupDataFileViewer As New DataFileViewerDialog
        _taskSettings.Lookup.FileName = txtFileName.Text.ToLower()
        _taskSettings.Lookup.SheetName = cboSheetName.Text.ToString()
        LookupDataFileViewer.RowCount = _totalRecordCount
        LookupDataFileViewer.DataFilePageReader = _taskSettings.Lookup
        LookupDataFileViewer.ShowDialog()
        Me.FindForm().Refresh()
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.ClearLookupFileView()
    End Sub

    Private Sub ViewSampleMetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewSampleMetadataButton.Click
        ' Opens the sample menu directly below the button.
        ContextMenuStrip1.Show(ViewSampleMetadataButton, New Point(0, ViewSampleMetadataButton.Height))
    End Sub

    ''' <summary>
    ''' Writes an embedded sample CSV to TempFolderPath &amp; "Sample.csv" and opens it with the
    ''' shell's default handler. The path is joined directly, so TempFolderPath must end in a
    ''' separator. Update uses the update sample; Mixed and every other action type use the mixed
    ''' sample. A missing resource gives Nothing and the method does nothing. FileMode.Create
    ''' overwrites any earlier sample.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVToolStripMenuItem.Click
        Dim ManifestStream As Stream = Nothing
        Dim FileStreamFromManifest As FileStream = Nothing
        Dim TaskWriter As StreamWriter = Nothing
        Dim ManifestContent As String = Nothing
        Try

            If _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Update Then
                ManifestStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.AllList.UpdateTaskSample.csv")
            ElseIf _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Mixed Then
                ManifestStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.AllList.MixedTaskSample.csv")
            Else
                ManifestStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.AllList.MixedTaskSample.csv")
            End If

            If Not ManifestStream Is Nothing Then
                If Not Directory.Exists(TaskManagerBase.TempFolderPath) Then
                    Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                End If
                FileStreamFromManifest = New FileStream(TaskManagerBase.TempFolderPath & "Sample.csv", FileMode.Create, FileAccess.ReadWrite)
                ManifestContent = New StreamReader(ManifestStream).ReadToEnd

                TaskWriter = New StreamWriter(FileStreamFromManifest)
                TaskWriter.Write(ManifestContent)
                ' Flushing before Process.Start puts the content on disk before another program
                ' opens the file.
                If Not TaskWriter Is Nothing Then TaskWriter.Flush()

                Process.Start(TaskManagerBase.TempFolderPath & "Sample.csv")
            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "ExportCSV", ex)

        Finally
            If Not ManifestStream Is Nothing Then
                ManifestStream.Close()
                ManifestStream.Dispose()
                ManifestStream = Nothing
            End If
            ' Closing the StreamWriter also closes the FileStream under it.
            If Not TaskWriter Is Nothing Then
                TaskWriter.Flush()
                TaskWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the embedded .xls byte for byte, since it is binary, to TempFolderPath &amp;
    ''' "Sample.xls" and opens it. Resource selection follows the CSV handler.
    ''' </summary>
    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim manifestStream As Stream = Nothing
        Dim fileStreamFromManifest As FileStream = Nothing
        Dim taskWriter As BinaryWriter = Nothing
        Try

            If _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Update Then
                manifestStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.AllList.UpdateTaskSample.xls")
            ElseIf _taskSettings.ActionType = Global.Pelvera.DocKIT.AllList.BaseActionType.Mixed Then
                manifestStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.AllList.MixedTaskSample.xls")
            Else
                manifestStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Pelvera.Dockit.AllList.MixedTaskSample.xls")
            End If

            If Not manifestStream Is Nothing Then
                If Not Directory.Exists(TaskManagerBase.TempFolderPath) Then
                    Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                End If
                fileStreamFromManifest = New FileStream(TaskManagerBase.TempFolderPath & "Sample.xls", FileMode.Create, FileAccess.ReadWrite)

                taskWriter = New BinaryWriter(fileStreamFromManifest)

                If Not taskWriter Is Nothing Then
                    ' In VB the bound 4096 gives a 4097-byte buffer. The loop writes exactly the
                    ' count each Read returns and stops when Read returns 0 at the end of the
                    ' resource.
                    Dim bytes As Byte() = New Byte(4096) {}
                    Dim read As Integer = manifestStream.Read(bytes, 0, bytes.Length)
                    While read > 0
                        taskWriter.Write(bytes, 0, read)
                        Array.Clear(bytes, 0, bytes.Length)
                        read = manifestStream.Read(bytes, 0, bytes.Length)
                    End While
                End If

                If Not taskWriter Is Nothing Then taskWriter.Flush()
                Process.Start(TaskManagerBase.TempFolderPath & "Sample.xls")
            End If
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.Name, "ExportExcel", ex)

        Finally
            If Not manifestStream Is Nothing Then
                manifestStream.Close()
                manifestStream.Dispose()
                manifestStream = Nothing
            End If
            If Not taskWriter Is Nothing Then
                taskWriter.Flush()
                taskWriter.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user type a sheet name that LoadSheets did not list. InputBox returns an empty
    ''' string on Cancel, which does nothing, and a name already in the combo is ignored. A new name
    ''' is added, selected and extracted.
    ''' </summary>
    Private Sub HiddenSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HiddenSheetButton.Click
        Dim index As Integer
        Dim sheetname As String = String.Empty
        sheetname = InputBox("Enter the sheetname to Extract", "Enter Sheet Name", "")

        If Not String.IsNullOrEmpty(sheetname) And Not cboSheetName.Items.Contains(sheetname) Then
            index = cboSheetName.Items.Add(sheetname)
            cboSheetName.SelectedIndex = index
            ExtractMetadataFile()
        End If
    End Sub

    ''' <summary>
    ''' Skipped during a browse so that cmdBrowse_Click runs the only extraction; otherwise every
    ''' sheet change re-reads the file.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        If Not _isDuringBrowseButtonClickEvent Then
            Me.ClearError()
            If String.IsNullOrEmpty(Me.GetError(txtFileName)) Then
                ExtractMetadataFile()
            End If
            IsDirty = True
        End If
    End Sub

    Private Sub ReferenceComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceComboBox.SelectedIndexChanged
        IsDirty = True
        Me.ClearError()
    End Sub

    Private Sub ActionComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionComboBox.SelectedIndexChanged
        IsDirty = True
        Me.ClearError()
    End Sub

    Private Sub cboDateFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDateFormat.SelectedIndexChanged
        IsDirty = True
    End Sub

    Private Sub cboTimeFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeFormat.SelectedIndexChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' User clicks on the box check or uncheck every column and refresh the count; changes made by
    ''' code under selectAllByCode are ignored.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            'ES-5828
            'Indicates SelectAllList with selectAllByCode bool property
            'In SelectAllList event,  selectAllByCode is set to true
            'Begin
            If selectAllByCode Then
                Exit Sub
            End If
            'End
            IsDirty = True
            Me.SetAllSelected(chkSelectAll.Checked)
            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "chkSelectAll_CheckedChanged", ex.Message)

        End Try
    End Sub

    Private Sub ChkBAllowFillInSettings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' S toggles the selected item's check state. After any key, the select-all box and count are
    ''' brought in line under the guard flag. With no selected item, SelectedIndex is -1 and
    ''' GetItemChecked throws, which is logged; the page is still marked dirty in Finally.
    ''' </summary>
    Private Sub LBColumns_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LBColumns.KeyDown
        Try
            If e.KeyCode = Keys.S Then
                If LBColumns.GetItemChecked(LBColumns.SelectedIndex) Then
                    LBColumns.SetItemChecked(LBColumns.SelectedIndex, False)
                Else
                    LBColumns.SetItemChecked(LBColumns.SelectedIndex, True)
                End If
            End If

            IsDirty = True
            selectAllByCode = True
            If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If

            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
            selectAllByCode = False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "LBColumns_KeyDownCheckStateChanged", ex.Message)

        Finally
            IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the select-all box in line with the list. Example: with 3 of 3 checked the box is
    ''' ticked; with 2 of 3 it is cleared and lblCounts shows 2. The guard flag stops the box change
    ''' from re-checking every item.
    ''' </summary>
    Private Sub LBColumns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.SelectedIndexChanged
        Try
            IsDirty = True
            selectAllByCode = True
            If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If

            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
            selectAllByCode = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "LBColumns_SelectedIndexChanged", ex.Message)

        End Try
    End Sub

    Private Sub AttachmentComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachmentComboBox.SelectedIndexChanged
        IsDirty = True
        Me.ClearError()
    End Sub

    ''' <summary>
    ''' Same sync as SelectedIndexChanged, run when the list loses or gains mouse capture, as
    ''' happens around a click on an item.
    ''' </summary>
    Private Sub LBColumns_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseCaptureChanged
        Try
            IsDirty = True
            selectAllByCode = True
            If LBColumns.CheckedItems.Count = LBColumns.Items.Count Then
                chkSelectAll.Checked = True
            Else
                chkSelectAll.Checked = False
            End If

            lblCounts.Text = LBColumns.CheckedItems.Count.ToString()
            selectAllByCode = False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "LBColumns_MouseCaptureChanged", ex.Message)

        End Try
    End Sub

    Private Sub LBColumns_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBColumns.MouseHover
        ' Gives the list focus on hover so its KeyDown handler receives the S key.
        LBColumns.Select()
    End Sub

    ''' <summary>
    ''' Widens the date-format drop-down to fit its widest item, starting from 124 pixels. Scroll
    ''' bar width is added only when the items exceed MaxDropDownItems. Example: 20 items with
    ''' MaxDropDownItems 8, a widest item of 150 px and a 17 px scroll bar give 167. Each item is
    ''' read as a String, so other item types throw and are logged.
    ''' </summary>
    Private Sub cboDateFormat_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDateFormat.DropDown
        Try
            Dim s As ComboBox = CType(sender, ComboBox)
            s.DropDownWidth = 124
            Dim width As Integer = s.DropDownWidth
            Dim g As Graphics = s.CreateGraphics()
            Dim font As Font = s.Font

            Dim vertScrBarWidth As Integer = _
                IIf(s.Items.Count > s.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0)

            Dim newWidth As Integer
            For Each s2 As String In s.Items
                newWidth = _
                    CType(g.MeasureString(s2, font).Width, Integer) _
                    + vertScrBarWidth
                If width < newWidth Then width = newWidth
            Next
            g.Dispose()
            s.DropDownWidth = width
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "cboDateFormat_DropDown", ex.Message)

        End Try
    End Sub

#End Region

End Class

End Namespace
