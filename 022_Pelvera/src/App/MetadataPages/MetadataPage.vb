' Runs one wizard page that picks a metadata spreadsheet and sheet, checks its content on a
' background runner, and moves settings between the page controls and the task's Lookup and
' Metadata objects. Load takes the TaskSettings from the Navigator, restores the file, sheet and
' option choices, calls VerifyContent, and then shows panels according to CurrentAction. Save and
' SaveMetadataOptions write the controls back. VerifyContent starts ProgressRunner, whose DoWork
' handler fills VerifyStatus, ErrorMessage and TotalProcessCount; it then rebuilds the column
' combo boxes and the column list from Lookup.ContentTable. Most control handlers set IsDirty and
' call RefreshOptions, and two flags hold back handlers while the code itself changes controls.
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model

Namespace App.MetadataPages
Partial Public Class MetadataPage
    Implements WizardViews.IFormView

#Region "Properties"
    Dim m_MetadataColumns As List(Of String) = New List(Of String)
    Dim m_LookupColumns As List(Of String) = New List(Of String)
    ''' <summary>
    ''' While True, ColumnsCheckedListBox_ItemCheck returns at once. CheckAllColumns sets it around
    ''' bulk checking, so checking or unchecking every item does not switch the radio buttons or
    ''' refresh once per item.
    ''' </summary>
    Private m_isColumnlistBoxEventEnable As Boolean = False
    Dim UpdateOptions As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Set by BrowseButton_Click and SetDefaultWorkbook while they set the file path. While it is
    ''' True, SheetComboBox_SelectionChangeCommitted skips its own VerifyContent call, so the
    ''' calling code controls when verification runs.
    ''' </summary>
    Private IsClickedByUser As Boolean = False
    ''' <summary>
    ''' ErrorMessage, VerifyStatus and TotalProcessCount are written by ProgressRunner_DoWork and
    ''' read by VerifyContent after ShowProgress returns. They carry the verification result from
    ''' the runner back to the page.
    ''' </summary>
    Private ErrorMessage As String = String.Empty
    ''' <summary>
    ''' Declared WithEvents so that ProgressRunner_DoWork can attach to its DoWork event through a
    ''' Handles clause.
    ''' </summary>
    Private WithEvents ProgressRunner As WizardViews.BackgroundTaskRunner = New WizardViews.BackgroundTaskRunner(False)
    Private VerifyStatus As Boolean = False
    Private TotalProcessCount As Long = 0
    ''' <summary>
    ''' Set first by the constructor. Load replaces it with the TaskSettings held by the Navigator,
    ''' and every later read and write goes to that object.
    ''' </summary>
    Private m_Task As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
    Private m_Lookup As Pelvera.DocKIT.AllList.Updating.Model.Lookup
    Private m_Metadata As Pelvera.DocKIT.AllList.Updating.Model.Metadata
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores the task before InitializeComponent, so m_Task is already set when the designer-wired
    ''' events fire during initialization.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal task As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        MyBase.New(text)
        m_Task = task
        Me.InitializeComponent()
    End Sub
#End Region

#Region "ClientArea"

#Region "IWizardForm Implementation"
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IFormView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IFormView.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the Navigator reports no next view
            ' name; Next is the reverse test.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IFormView.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IFormView.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' False lets the user go back without running Validate.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IFormView.ValidateOnBack
        Get
            Return False
        End Get
    End Property
#End Region

    Public Property StatusText() As String

#Region "ControlEvents"

#Region "Browse,Refresh Sheet,Book"
    ''' <summary>
    ''' Each edit disables the sheet panel and clears the dirty state of the options first. The
    ''' panel is enabled again only for a path ending in a spreadsheet extension.
    ''' </summary>
    Private Sub FilePathTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilePathTextBox.TextChanged
        Me.SheetPanel.Enabled = False
        Me.RefreshOptions()
        Me.IsDirty = True
        ' A blank or whitespace-only path leaves the sheet panel disabled and keeps the earlier
        ' sheet list.
        If (Trim(FilePathTextBox.Text) = "") Then
            Exit Sub
        Else
            ' The path is lowercased before the test, so the extension check ignores case. Sheet
            ' names are read from the file on every keystroke that still ends in a matching
            ' extension.
            If (FilePathTextBox.Text.ToLower.EndsWith(MessageText.XlsExtension)) OrElse (FilePathTextBox.Text.ToLower.EndsWith(MessageText.XlsxExtension)) Then
                Me.SheetPanel.Enabled = True
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Me.LoadSheetNames()
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ' LoadSheetNames leaves the list empty when reading fails, so the sheet combo
                ' stays disabled in that case.
                Me.SheetComboBox.Enabled = (SheetComboBox.Items.Count > 0)
                Me.IsDirty = True
                If Me.SheetComboBox.Enabled Then
                    Me.AddSheetButton.Enabled = True
                    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so
                    ' choosing the first sheet here does not start verification.
                    Me.SheetComboBox.SelectedIndex = 0
                    Me.RefreshOptions()
                End If
            Else
                ' For any other extension the old sheet names are removed. The panel stays
                ' disabled, and Save then stores an empty sheet name.
                Me.SheetComboBox.Items.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This event fires only when the user commits a choice in the combo. Verification runs unless
    ''' a Browse or default-path assignment is in progress.
    ''' </summary>
    Private Sub SheetComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SheetComboBox.SelectionChangeCommitted
        Me.IsDirty = True
        Me.RefreshOptions()
        If (IsClickedByUser = False) Then
            Try
                Me.ResetButton.Enabled = True
                Me.RowCountLabel.Text = ""
                VerifyContent()
            Catch ex As Exception
                ' A failure is only logged; no message is shown and the page controls stay as they
                ' were.
                Logging.LogHost.GetLogger().WriteToLog(MessageText.InfoViewName, MessageText.SheetChangedLogContext, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the open dialog. On success it sets the path, which runs FilePathTextBox_TextChanged
    ''' and loads the sheet list, then verifies once if the text box carries no control error.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            IsClickedByUser = True
            If Me.MetadataFileDialog.ShowDialog() = DialogResult.Cancel Then
                ' The working directory is restored on both paths, because the file dialog can
                ' change it while the user browses.
                Environment.CurrentDirectory = AppHost.CredentialNameHelper.GetCurrentDirectory()
                Exit Sub
            End If
            Environment.CurrentDirectory = AppHost.CredentialNameHelper.GetCurrentDirectory()
            Me.IsDirty = True
            Me.RefreshOptions()
            Me.Refresh()
            FilePathTextBox.Text = MetadataFileDialog.FileName
            Me.ResetButton.Enabled = True
            Me.RowCountLabel.Text = ""
            If (GetControlError(FilePathTextBox) = "") Then
                VerifyContent()
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.InfoViewName, MessageText.OpenFileLogContext, ex.Message)
            ' Any error during browsing is shown to the user and clears the page through
            ' ResetFields.
            ShowMessageToUser(FilePathTextBox, ex.Message, MessageText.MetadataFileCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ResetFields()
        Finally
            ' Reset in Finally so that later user sheet changes verify again, even when browsing
            ' failed.
            IsClickedByUser = False
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current lowercased path and the sheet name into the task's Lookup before opening
    ''' the preview. RequiredRowCount is the count from the last verification.
    ''' </summary>
    Private Sub PreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewButton.Click
        Dim previewDialog As New PageDialogs.LookupDialog
        m_Task.Lookup.FileName = FilePathTextBox.Text.ToLower
        m_Task.Lookup.SheetName = Me.SheetComboBox.Text.ToString
        previewDialog.RequiredRowCount = TotalProcessCount
        previewDialog.LookupSettings = m_Task.Lookup
        previewDialog.ShowDialog()
        previewDialog.Dispose()
        previewDialog = Nothing
        Me.FindForm().Refresh()
    End Sub

    Private Sub ResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        ResetFields()
    End Sub

    ''' <summary>
    ''' Replacing all values uses no per-column choice, so the column list and Select All are
    ''' disabled while this radio is checked. ResetFields depends on this when it checks the radio.
    ''' </summary>
    Private Sub NoMetadataRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoMetadataRadio.CheckedChanged
        If NoMetadataRadio.Checked Then
            Me.ColumnsCheckedListBox.Enabled = False
            Me.SelectAllCheckBox.Enabled = False
        Else
            Me.ColumnsCheckedListBox.Enabled = True
            Me.SelectAllCheckBox.Enabled = True
        End If
    End Sub

#End Region

#Region "Option Fill"
    ''' <summary>
    ''' Choosing all columns checks every list item through CheckAllColumns, which keeps ItemCheck
    ''' from switching the radio back to SomeColumnsRadio.
    ''' </summary>
    Private Sub AllColumnsRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllColumnsRadio.CheckedChanged
        IsDirty = True
        If (Me.AllColumnsRadio.Checked) Then
            CheckAllColumns(True)
        End If
        RefreshOptions()
    End Sub

    Private Sub SomeColumnsRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SomeColumnsRadio.CheckedChanged
        IsDirty = True
        RefreshOptions()
    End Sub

    ''' <summary>
    ''' When the user unchecks an item in All mode, the page switches to SomeColumnsRadio. For
    ''' example, unchecking one column while AllColumnsRadio is set leaves the other columns checked
    ''' under SomeColumnsRadio. In Except mode, unchecking keeps the mode.
    ''' </summary>
    Private Sub ColumnsCheckedListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ColumnsCheckedListBox.ItemCheck
        If (m_isColumnlistBoxEventEnable) Then Exit Sub
        IsDirty = True
        RefreshOptions()
        ' Checking an item never changes the mode; only unchecking does.
        If e.NewValue = CheckState.Checked Then Exit Sub

        If Not ExceptColumnsRadio.Checked Then
            SomeColumnsRadio.Checked = True
        End If
    End Sub

#End Region

#Region "Options Column Selection"

    Private Sub ColumnsCheckedListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnsCheckedListBox.SelectedIndexChanged
        IsDirty = True
        RefreshOptions()
    End Sub

    Private Sub OptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
    End Sub
#End Region

#End Region

#End Region

#Region "Methods"
    ''' <summary>
    ''' Restores the page from the task. The order matters: InitializeControls first resets the
    ''' combos to their None item, and setting the path loads the sheet list. Sheet selection and
    ''' VerifyContent then fill the column combos, and only after that can the saved column names be
    ''' selected.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' Redraw is locked to this window while the controls are filled and released with
            ' IntPtr.Zero in Finally. VerifyContent also releases the lock when it finishes.
            AppHost.WindowRedrawLock.Lock(Me.Handle)
            InitializeControls()
            Me.m_Task = CType(Me.Navigator, ExportTaskViews.TaskWizardState).TaskSettings
            ' Setting the text raises FilePathTextBox_TextChanged, which fills SheetComboBox and
            ' selects the first sheet before the saved sheet is looked up.
            Me.FilePathTextBox.Text = m_Task.Lookup.MetadataFile
            If (m_Task.Lookup.MetadataSheet <> "") AndAlso (Me.SheetComboBox.Items.Count > 0) Then
                ' FindStringExact matches the whole name and ignores case. No match (-1) goes to
                ' the Else branch, which selects the first item.
                If Me.SheetComboBox.FindStringExact(m_Task.Lookup.MetadataSheet) >= 0 Then
                    Me.SheetComboBox.Text = m_Task.Lookup.MetadataSheet
                Else
                    Me.SheetComboBox.SelectedIndex = 0
                End If
                Me.AddSheetButton.Enabled = True
            End If
            If (Me.FilePathTextBox.Text.Trim <> String.Empty) Then
                ' Verification runs only when a path was saved. With no path, SettingsPanel and
                ' PreviewButton keep their current state.
                Me.VerifyContent()
            End If
            Me.CountErrorsComboBox.SelectedIndex = 0
            Me.ContinueWithWarningsCheckBox.Visible = True
            ' CurrentAction sets which panels show. StandardActions hides only ActionPanel.
            ' NoActions hides the selection, date/time, attachment and action panels and the
            ' continue-with-warnings box. MixedActions shows all panels and restores the action
            ' column. Save later reads this visibility to decide the action mode.
            If (CType(m_Task, TaskBase).CurrentAction = BaseActionType.StandardActions) Then
                Me.SelectionPanel.Visible = True
                Me.DateTimeFormatPanel.Visible = True
                Me.AttachmentPanel.Visible = True
                Me.ActionPanel.Visible = False
                Me.ReferencePanel.Visible = True
                Me.ErrorPolicyPanel.Visible = True
            ElseIf (CType(m_Task, TaskBase).CurrentAction = BaseActionType.NoActions) Then
                Me.SelectionPanel.Visible = False
                Me.DateTimeFormatPanel.Visible = False
                Me.AttachmentPanel.Visible = False
                Me.ActionPanel.Visible = False
                Me.ErrorPolicyPanel.Visible = True
                Me.ReferencePanel.Visible = True
                Me.ContinueWithWarningsCheckBox.Visible = False
            ElseIf (CType(m_Task, TaskBase).CurrentAction = BaseActionType.MixedActions) Then
                Me.SelectionPanel.Visible = True
                Me.DateTimeFormatPanel.Visible = True
                Me.AttachmentPanel.Visible = True
                Me.ActionPanel.Visible = True
                Me.ReferencePanel.Visible = True
                Me.ErrorPolicyPanel.Visible = True
                SetComboValue(ActionColumnComboBox, m_Task.Metadata.ActionColumn)
            End If
            ' Attachment and reference columns are restored only when their option flag is set;
            ' otherwise the combos keep index 0, the None item.
            If (m_Task.Metadata.AttachmentOption) Then
                SetComboValue(AttachmentComboBox, m_Task.Metadata.AttachmentColumn)
            End If
            If (m_Task.Metadata.ReferenceOption) Then
                SetComboValue(ReferenceColumnComboBox, m_Task.Metadata.ReferenceColumn)
            End If
            ' The Yes and No items are picked by value, so they must match the items of
            ' CountErrorsComboBox.
            If (m_Task.Metadata.CountAsError) Then
                Me.CountErrorsComboBox.SelectedItem = MessageText.YesText
            Else
                Me.CountErrorsComboBox.SelectedItem = MessageText.NoText
            End If
            ' The checkbox stores the opposite of the setting: DoesContinueWithWarnings True
            ' leaves it unchecked. Save applies the same inversion, so the value survives a load
            ' and save.
            If (m_Task.Metadata.DoesContinueWithWarnings) Then
                Me.ContinueWithWarningsCheckBox.Checked = False
            Else
                Me.ContinueWithWarningsCheckBox.Checked = True
            End If
            ''DateTime Format
            If (m_Task.Lookup.DateFormat = "") Then
                ' An empty saved format maps to the first item, and Save maps index 0 back to an
                ' empty string. Time format below follows the same rule.
                Me.DateFormatComboBox.SelectedIndex = 0
            Else
                Me.DateFormatComboBox.Text = m_Task.Lookup.DateFormat
            End If

            ''Time Format
            If (m_Task.Lookup.TimeFormat = "") Then
                Me.TimeFormatComboBox.SelectedIndex = 0
            Else
                Me.TimeFormatComboBox.Text = m_Task.Lookup.TimeFormat
            End If

        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.PageName, MessageText.LoadLogContext, ex.Message)
        Finally
            ' Always runs, so redraw is released and the base Load runs even when restoring failed
            ' partway.
            AppHost.WindowRedrawLock.Lock(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Maps the saved MetadataOption onto the radio buttons and the column checklist. It is called
    ''' at the end of every VerifyContent, so the list reflects the current ContentTable.
    ''' </summary>
    Public Sub LoadMetadataSettings()
        Try
            Me.m_Lookup = Me.m_Task.Lookup
            Me.m_Metadata = Me.m_Task.Metadata
            Try
                Dim contentTable As DataTable = Me.m_Task.Lookup.ContentTable
                ' InitLookupColumns adds every column checked and may switch NoMetadataRadio to
                ' AllColumnsRadio. The Select Case below then sets the saved mode, which overrides
                ' that switch.
                InitLookupColumns()
                Select Case (m_Task.Lookup.MetadataOption)
                    Case MetadataOptions.OverwriteAllValues
                        Me.NoMetadataRadio.Checked = True
                    Case MetadataOptions.PreserveAndFillPrevious
                        Me.AllColumnsRadio.Checked = True
                    Case Else
                        ' Any option other than the two above is treated as per-column. Only
                        ' OverwriteOnly or PreserveOnly checks a radio here; either radio then
                        ' uses the saved column list.
                        Me.SomeColumnsRadio.Checked = (Me.m_Task.Lookup.MetadataOption = MetadataOptions.OverwriteOnly)
                        Me.ExceptColumnsRadio.Checked = (Me.m_Task.Lookup.MetadataOption = MetadataOptions.PreserveOnly)
                        ' Unchecks everything first, so that only saved names end up checked. A
                        ' saved name that is no longer a ContentTable column gives IndexOf -1 and
                        ' is skipped.
                        CheckAllColumns(False)
                        For Each lookupColumn As String In Me.m_Task.Lookup.Columns
                            Dim index As Integer = Me.ColumnsCheckedListBox.Items.IndexOf(lookupColumn)
                            If (index <> -1) Then Me.ColumnsCheckedListBox.SetItemChecked(index, True)
                        Next
                End Select
            Catch ex As Exception
                Logging.LogHost.GetLogger().WriteToLog(MessageText.WorkbookSheetLogSource, MessageText.LoadLogContext, ex.Message)
            End Try
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.WorkbookSheetLogSource, MessageText.LoadLogContext, ex.Message)
        Finally
            ' Always sets IsDirty, so Save runs even if restoring failed.
            MyBase.Load()
            Me.IsDirty = True
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the checklist from the ContentTable columns, all checked. An empty table leaves the
    ''' list empty and the radio buttons unchanged.
    ''' </summary>
    Private Sub InitLookupColumns()
        Try
            Me.ColumnsCheckedListBox.Items.Clear()

            If Me.m_Task.Lookup.ContentTable.Columns.Count > 0 Then
                For Each item As DataColumn In Me.m_Task.Lookup.ContentTable.Columns
                    Me.ColumnsCheckedListBox.Items.Add(item.ColumnName, True)
                Next
                ' With columns present, "no metadata" is moved to "all columns".
                ' AllColumnsRadio_CheckedChanged then checks every item again.
                If (Me.NoMetadataRadio.Checked) Then
                    Me.AllColumnsRadio.Checked = True
                End If
            End If
            Me.Refresh()
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.WorkbookSheetLogSource, MessageText.InitColumnsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the same check state on every list item with ItemCheck held back. If SetItemChecked
    ''' throws, the flag stays True and later user checks no longer refresh or switch modes.
    ''' </summary>
    Private Sub CheckAllColumns(ByVal isChecked As Boolean)
        Try
            m_isColumnlistBoxEventEnable = True
            For i As Integer = 0 To ColumnsCheckedListBox.Items.Count - 1
                ColumnsCheckedListBox.SetItemChecked(i, isChecked)
            Next
            m_isColumnlistBoxEventEnable = False
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.WorkbookSheetLogSource, MessageText.CheckItemsLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the exact match, ignoring case, or item 0 when there is none. For example, a saved
    ''' reference column missing from the new sheet gives -1, which becomes 0, the None item; Save
    ''' then stores ReferenceOption False. An empty combo is left alone.
    ''' </summary>
    Private Sub SetComboValue(ByVal pcmbcolumn As System.Windows.Forms.ComboBox, ByVal pstrColumn As String)
        Try
            Dim intIndex As Integer = pcmbcolumn.FindStringExact(pstrColumn)
            If (intIndex < 0) Then intIndex = 0
            If pcmbcolumn.Items.Count > 0 Then
                pcmbcolumn.SelectedIndex = intIndex
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.SetComboLogSource, MessageText.SetComboLogContext, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Leaves each column combo with only the None item at index 0. Save, Validate and
    ''' SetComboValue all treat index 0 as "no column chosen".
    ''' </summary>
    Private Sub InitializeControls()
        Me.AttachmentComboBox.Items.Clear()
        Me.AttachmentComboBox.Items.Add(MessageText.NoneItem)
        Me.ActionColumnComboBox.Items.Clear()
        Me.ActionColumnComboBox.Items.Add(MessageText.NoneItem)
        Me.ReferenceColumnComboBox.Items.Clear()
        Me.ReferenceColumnComboBox.Items.Add(MessageText.NoneItem)
    End Sub

    ''' <summary>
    ''' A column whose lowercase name equals TypeColumnName is offered only as a reference column,
    ''' not as an attachment or action column.
    ''' </summary>
    Private Sub AddColumns(ByVal strMetaDataColumn As String)
        If (strMetaDataColumn.ToLower <> MessageText.TypeColumnName) Then
            Me.AttachmentComboBox.Items.Add(strMetaDataColumn)
            Me.ActionColumnComboBox.Items.Add(strMetaDataColumn)
        End If
        Me.ReferenceColumnComboBox.Items.Add(strMetaDataColumn)
    End Sub

    ''' <summary>
    ''' Starts all three column combos at None after a rebuild; Load then selects saved values where
    ''' they exist.
    ''' </summary>
    Private Sub SetControlValue()
        Me.AttachmentComboBox.SelectedIndex = 0
        Me.ActionColumnComboBox.SelectedIndex = 0
        Me.ReferenceColumnComboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Checks run in order and the first failure shows its message and returns False. PreviewButton
    ''' is enabled only by a successful VerifyContent, so it serves as the "content verified" flag.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If (Trim(Me.FilePathTextBox.Text) = "") Then
            ShowMessageToUser(Me.FilePathTextBox, MessageText.BrowseMetadataMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (Not Me.PreviewButton.Enabled) Then
            ShowMessageToUser(Me.FilePathTextBox, MessageText.MetadataNotValidMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (Not (CType(m_Task, TaskBase).CurrentAction = BaseActionType.StandardActions)) And (Me.ReferenceColumnComboBox.SelectedIndex = 0) Then
            ShowMessageToUser(Me.ReferenceColumnComboBox, MessageText.ReferenceColumnMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (CType(m_Task, TaskBase).CurrentAction = BaseActionType.MixedActions) And (Me.ActionColumnComboBox.SelectedIndex = 0) Then
            ShowMessageToUser(Me.ActionColumnComboBox, MessageText.ActionColumnMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (Me.SomeColumnsRadio.Checked) And (Me.ColumnsCheckedListBox.CheckedItems.Count = 0) Then
            ShowMessageToUser(Me.ColumnsCheckedListBox, MessageText.ColumnSelectionMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf (Me.ExceptColumnsRadio.Checked) And (Me.ColumnsCheckedListBox.CheckedItems.Count = Me.ColumnsCheckedListBox.Items.Count) Then
            ShowMessageToUser(Me.ColumnsCheckedListBox, MessageText.ColumnSelectionMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the page back into the task: path, sheet, reference and attachment columns, date/time
    ''' formats, column options, action mode and error handling. Errors are logged, and the Finally
    ''' block still marks the Navigator dirty and calls the base Save.
    ''' </summary>
    Public Overrides Sub [Save]()
        Dim wasDirty As Boolean
        Try
            ' Cleared before refilling, so repeated saves keep exactly eight entries instead of
            ' adding duplicates.
            Me.UpdateOptions.Clear()
            Me.UpdateOptions.AddRange(New String() {MessageText.UpdateOption1, MessageText.UpdateOption2, MessageText.UpdateOption3, MessageText.UpdateOption4,
            MessageText.UpdateOption5, MessageText.UpdateOption6, MessageText.UpdateOption7, MessageText.UpdateOption8})
            m_Task.Lookup.MetadataFile = Me.FilePathTextBox.Text
            Me.m_Task.BatchOptions.BatchFileName = Me.FilePathTextBox.Text
            ' The sheet is kept only while the sheet panel is enabled, that is, for a path with a
            ' spreadsheet extension. Otherwise an empty name is stored.
            If (Me.SheetPanel.Enabled) Then
                m_Task.Lookup.MetadataSheet = Me.SheetComboBox.Text
                Me.m_Task.BatchOptions.BatchSheetName = Me.SheetComboBox.Text
            Else
                m_Task.Lookup.MetadataSheet = ""
                Me.m_Task.BatchOptions.BatchSheetName = ""
            End If
            ' Index 0 is the None item from InitializeControls, so it is stored as the option
            ' turned off with an empty column name.
            If Me.ReferenceColumnComboBox.SelectedIndex = 0 Then
                m_Task.Metadata.ReferenceOption = False
                m_Task.Metadata.ReferenceColumn = ""
            Else
                m_Task.Metadata.ReferenceOption = True
                m_Task.Metadata.ReferenceColumn = ReferenceColumnComboBox.Text
            End If
            If AttachmentComboBox.SelectedIndex = 0 Then
                m_Task.Metadata.AttachmentOption = False
                m_Task.Metadata.AttachmentColumn = ""
            Else
                m_Task.Metadata.AttachmentOption = True
                m_Task.Metadata.AttachmentColumn = AttachmentComboBox.Text
            End If
            If Me.DateFormatComboBox.SelectedIndex = 0 Then
                m_Task.Lookup.DateFormat = ""
            Else
                m_Task.Lookup.DateFormat = Me.DateFormatComboBox.Text
            End If

            If Me.TimeFormatComboBox.SelectedIndex = 0 Then
                m_Task.Lookup.TimeFormat = ""
            Else
                m_Task.Lookup.TimeFormat = Me.TimeFormatComboBox.Text
            End If

            SaveMetadataOptions()
            wasDirty = Me.IsDirty
            ' The action mode comes from the panel visibility set in Load. MixedActions shows
            ' ActionPanel, StandardActions shows SelectionPanel without it, and NoActions hides
            ' both and AttachmentPanel.
            If (Me.ActionPanel.Visible) Then
                m_Task.Metadata.StandardActionOption = False
                m_Task.Metadata.MixedActionOption = True
                m_Task.Metadata.ItemAction = ItemActionOptions.EditItem
                m_Task.Metadata.ActionColumn = Me.ActionColumnComboBox.Text
            ElseIf (Me.SelectionPanel.Visible) Then
                m_Task.Metadata.StandardActionOption = True
                m_Task.Metadata.MixedActionOption = False
                m_Task.Metadata.ActionColumn = ""
            ElseIf (Not Me.AttachmentPanel.Visible) Then
                m_Task.Metadata.StandardActionOption = True
                m_Task.Metadata.MixedActionOption = False
                m_Task.Metadata.ItemAction = ItemActionOptions.NoAction
                m_Task.Metadata.ActionColumn = ""
            Else
                ' Reached only when the panel visibility matches none of the cases from Load; the
                ' action settings are then left unchanged.
                Logging.LogHost.GetLogger().WriteToLog(MessageText.PageName, MessageText.SaveLogContext, MessageText.NoFillOptionMessage)
            End If
            If Me.CountErrorsComboBox.SelectedItem = MessageText.YesText Then
                m_Task.Metadata.CountAsError = True
            Else
                m_Task.Metadata.CountAsError = False
            End If
            ' The inverse of the Load mapping: a checked box stores DoesContinueWithWarnings
            ' False.
            If Me.ContinueWithWarningsCheckBox.Checked Then
                m_Task.Metadata.DoesContinueWithWarnings = False
            Else
                m_Task.Metadata.DoesContinueWithWarnings = True
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.PageName, MessageText.SaveLogContext, ex.Message)
        Finally
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Maps the radio buttons to MetadataOption. Lookup.Columns is cleared in every case, and only
    ''' OverwriteOnly and PreserveOnly refill it from the checked items, in list order.
    ''' </summary>
    Public Sub SaveMetadataOptions()
        Try
            If (Me.NoMetadataRadio.Checked) Then
                m_Task.Lookup.MetadataOption = MetadataOptions.OverwriteAllValues
                m_Task.Lookup.Columns.Clear()
            ElseIf (Me.AllColumnsRadio.Checked) Then
                m_Task.Lookup.MetadataOption = MetadataOptions.PreserveAndFillPrevious
                m_Task.Lookup.Columns.Clear()
            Else
                ' When neither of the first two radios is checked, the unchecked state of
                ' SomeColumnsRadio selects PreserveOnly, so ExceptColumnsRadio is not tested
                ' itself.
                If (Me.SomeColumnsRadio.Checked) Then
                    m_Task.Lookup.MetadataOption = MetadataOptions.OverwriteOnly
                Else
                    m_Task.Lookup.MetadataOption = MetadataOptions.PreserveOnly
                End If
                m_Task.Lookup.Columns.Clear()
                For Each lookupColumn As String In Me.ColumnsCheckedListBox.CheckedItems
                    m_Task.Lookup.Columns.Add(lookupColumn)
                Next
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.WorkbookSheetLogSource, MessageText.SaveOptionsLogContext, ex.Message)
        Finally
            ' Marks the Navigator dirty even when saving the options threw.
            Me.Navigator.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' The combo is cleared before the read, so a file that cannot be read leaves an empty list
    ''' rather than the previous file's sheets.
    ''' </summary>
    Private Sub LoadSheetNames()
        Me.SheetComboBox.Items.Clear()
        Try
            Me.SheetComboBox.Items.AddRange(AppHost.SheetReader.GetSheetNames(Me.FilePathTextBox.Text).ToArray())
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.SheetNamesLogSource, MessageText.SheetNamesLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the content check through ProgressRunner, then enables the settings, preview and row
    ''' count according to the result. It rebuilds the column combos from ContentTable and reapplies
    ''' the saved metadata options. Errors are logged and leave the controls as they were.
    ''' </summary>
    Private Sub VerifyContent()
        Dim dtable As DataTable
        Dim contentVerified As Boolean
        Try
            contentVerified = False
            Me.Cursor = Cursors.WaitCursor
            ' Redraw is released before the progress display so the page can paint while the
            ' runner works. It is locked again while the controls are filled and released at the
            ' end.
            AppHost.WindowRedrawLock.Lock(IntPtr.Zero)
            Me.Refresh()
            ' The next lines read VerifyStatus and ErrorMessage right after ShowProgress, so they
            ' rely on ProgressRunner_DoWork having finished by the time it returns.
            ProgressRunner.ShowProgress(Me, "", Nothing)
            If (Not String.IsNullOrEmpty(ErrorMessage)) Then ShowMessageToUser(Me.FilePathTextBox, ErrorMessage, Me.Title, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            contentVerified = VerifyStatus
            Me.Refresh()
            AppHost.WindowRedrawLock.Lock(Me.Handle)
            ' A failed check disables Preview and the settings panel, and Validate then rejects
            ' the page.
            Me.PreviewButton.Enabled = contentVerified
            Me.ResetButton.Enabled = True
            Me.SettingsPanel.Enabled = contentVerified
            If contentVerified Then
                ' For example, with TotalProcessCount 120 the label reads "120" followed by
                ' RecordsSuffix.
                Me.RowCountLabel.Text = String.Concat(CStr(TotalProcessCount), MessageText.RecordsSuffix)
            Else
                Me.RowCountLabel.Text = ""
            End If
            dtable = Nothing
            If (contentVerified) Then
                dtable = Me.m_Task.Lookup.ContentTable
                If Not dtable Is Nothing Then
                    InitializeControls()
                    For Each dataColumn As DataColumn In dtable.Columns
                        Try
                            ' A column that fails to add is logged and skipped, and the rest are
                            ' still added.
                            AddColumns(dataColumn.ColumnName)
                        Catch ex As Exception
                            Logging.LogHost.GetLogger().WriteToLog(MessageText.PageName, MessageText.RefreshLogContext, New Object() {MessageText.AddColumnLogPrefix, ex.Message})
                        End Try
                    Next
                    SetControlValue()
                End If
            End If
            ' Runs even when verification failed, so the radio buttons and checklist are rebuilt
            ' from whatever ContentTable the Lookup holds.
            LoadMetadataSettings()
            Me.Cursor = Cursors.Default
            AppHost.WindowRedrawLock.Lock(IntPtr.Zero)
            Me.Refresh()
            IsDirty = True
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.PageName, MessageText.RefreshLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the path from the task, with IsClickedByUser set so that the sheet commit handler does
    ''' not verify during the assignment.
    ''' </summary>
    Private Sub SetDefaultWorkbook()
        Try
            IsClickedByUser = True
            ' Falls back to the batch file name only when the task has no workbook path, the
            ' action is the import action, and no metadata file is saved.
            If (String.IsNullOrEmpty(CType(m_Task, TaskBase).GetWorkbookPath())) AndAlso (CType(m_Task, TaskBase).ActionName() = MessageText.ImportActionName) Then
                If (String.IsNullOrEmpty(m_Task.Lookup.MetadataFile)) Then
                    Me.FilePathTextBox.Text = m_Task.BatchOptions.BatchFileName
                Else
                    Me.FilePathTextBox.Text = m_Task.Lookup.MetadataFile
                End If
            Else
                Me.FilePathTextBox.Text = m_Task.Lookup.MetadataFile
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.PageName, MessageText.DefaultWorkbookLogContext, ex.Message)
        Finally
            IsClickedByUser = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the page to its empty state. Clearing the path runs TextChanged, and checking
    ''' NoMetadataRadio disables the column list and Select All.
    ''' </summary>
    Private Sub ResetFields()
        Me.FilePathTextBox.Text = ""
        Me.PreviewButton.Enabled = False
        Me.ResetButton.Enabled = False
        Me.SheetComboBox.Items.Clear()
        Me.ColumnsCheckedListBox.Items.Clear()
        Me.SelectAllCheckBox.Checked = False
        Me.NoMetadataRadio.Checked = True
        Me.SettingsPanel.Enabled = False
        Me.RowCountLabel.Text = ""
        IsDirty = True
        RefreshOptions()
    End Sub

    ''' <summary>
    ''' Runs as the ProgressRunner's work. It clears the result fields first, so a failed or thrown
    ''' run never leaves an earlier True result in place.
    ''' </summary>
    Private Sub ProgressRunner_DoWork(ByVal sender As Object, ByVal e As WizardViews.TaskEventArgs) Handles ProgressRunner.DoWork
        VerifyStatus = False
        ErrorMessage = String.Empty
        Try
            ProgressRunner.SetMarqueeText(MessageText.InitializingText)
            ProgressRunner.ShowMarquee(True)
            ' Verifies with the lowercased path and the current sheet name. VerifyContent shows
            ' TotalProcessCount as the record count once this returns True.
            VerifyStatus = m_Task.Lookup.VerifyContent(FilePathTextBox.Text.ToLower, SheetComboBox.Text.ToString, TotalProcessCount)
        Catch ex As Exception
            VerifyStatus = False
            ' The exception text is kept, and VerifyContent shows it to the user after the
            ' progress display closes.
            ErrorMessage = ex.Message
        Finally
            ' The marquee is hidden whether the check passed, failed or threw.
            ProgressRunner.ShowMarquee(False)
        End Try
    End Sub

#End Region

#Region "EventHandlers"

    ''' <summary>
    ''' Opens the options menu directly below the button: x 0, y equal to the button's height.
    ''' </summary>
    Private Sub MoreOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreOptionsButton.Click
        Me.OptionsMenu.Show(Me.MoreOptionsButton, New System.Drawing.Point(0, Me.MoreOptionsButton.Height))
    End Sub

    ''' <summary>
    ''' Copies an embedded text resource into the template directory, creating the directory if
    ''' needed, then opens the file with its associated program. If the resource is absent nothing
    ''' happens, and any error is only logged.
    ''' </summary>
    Private Sub ExportTextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportTextMenuItem.Click
        Dim content As String
        Dim fileStream As System.IO.FileStream
        Dim reader As System.IO.StreamReader
        Dim resourceStream As System.IO.Stream = Nothing
        fileStream = Nothing
        reader = Nothing
        content = Nothing
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(MessageText.TextTemplateResource)
            If resourceStream IsNot Nothing Then
                If Not System.IO.Directory.Exists(AppHost.CredentialNameHelper.GetTemplateDirectory()) Then
                    System.IO.Directory.CreateDirectory(AppHost.CredentialNameHelper.GetTemplateDirectory())
                End If
                ' FileMode.Create replaces an existing template file of the same name.
                fileStream = New System.IO.FileStream(String.Concat(AppHost.CredentialNameHelper.GetTemplateDirectory(), MessageText.TextTemplateFileName), System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
                reader = New System.IO.StreamReader(resourceStream)
                content = reader.ReadToEnd()
                writer = New System.IO.StreamWriter(fileStream)
                writer.Write(content)
                If writer IsNot Nothing Then
                    writer.Flush()
                End If
                ' The file is flushed before Process.Start, so the program that opens it sees the
                ' full content.
                Process.Start(String.Concat(AppHost.CredentialNameHelper.GetTemplateDirectory(), MessageText.TextTemplateFileName))
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.ExportLogSource, MessageText.ExportLogContext, ex)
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
    ''' Copies an embedded binary resource into the template directory in chunks, then opens it with
    ''' its associated program. If the resource is absent nothing happens, and errors are only
    ''' logged.
    ''' </summary>
    Private Sub ExportBinaryMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBinaryMenuItem.Click
        Dim fileStream As System.IO.FileStream
        Dim resourceStream As System.IO.Stream = Nothing
        fileStream = Nothing
        Dim writer As System.IO.BinaryWriter = Nothing
        Try
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(MessageText.BinaryTemplateResource)
            If resourceStream IsNot Nothing Then
                If Not System.IO.Directory.Exists(AppHost.CredentialNameHelper.GetTemplateDirectory()) Then
                    System.IO.Directory.CreateDirectory(AppHost.CredentialNameHelper.GetTemplateDirectory())
                End If
                fileStream = New System.IO.FileStream(String.Concat(AppHost.CredentialNameHelper.GetTemplateDirectory(), MessageText.BinaryTemplateFileName), System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
                writer = New System.IO.BinaryWriter(fileStream)
                If writer IsNot Nothing Then
                    ' In VB the array bound is the upper index, so this buffer holds 4097 bytes.
                    Dim buffer As Byte() = New Byte(4096) {}
                    Dim bytesRead As Integer = resourceStream.Read(buffer, 0, buffer.Length)
                    While bytesRead > 0
                        ' Only bytesRead bytes are written, so a short last chunk is copied
                        ' exactly. For example, a 10000-byte resource read in full chunks gives
                        ' 4097, 4097 and then 1806 bytes.
                        writer.Write(buffer, 0, bytesRead)
                        Array.Clear(buffer, 0, buffer.Length)
                        bytesRead = resourceStream.Read(buffer, 0, buffer.Length)
                    End While
                End If
                If writer IsNot Nothing Then
                    writer.Flush()
                End If
                Process.Start(String.Concat(AppHost.CredentialNameHelper.GetTemplateDirectory(), MessageText.BinaryTemplateFileName))
            End If
        Catch ex As Exception
            Logging.LogHost.GetLogger().WriteToLog(MessageText.ExportLogSource, MessageText.ExportLogContext, ex)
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
    ''' Adds a typed sheet name to the combo only, not to the file, selects it, and verifies.
    ''' </summary>
    Private Sub AddSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(MessageText.NewSheetPrompt, MessageText.NewSheetTitle, "", -1, -1)
        ' An empty entry, as from a cancelled InputBox, or a name already listed adds nothing and
        ' skips verification.
        If Not String.IsNullOrEmpty(sheetName) And Not Me.SheetComboBox.Items.Contains(sheetName) Then
            Dim index As Integer = Me.SheetComboBox.Items.Add(sheetName)
            Me.SheetComboBox.SelectedIndex = index
            VerifyContent()
        End If
    End Sub

    Private Sub SettingChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        IsDirty = True
        RefreshOptions()
    End Sub

    Private Sub ActionColumnComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionColumnComboBox.SelectedIndexChanged
        IsDirty = True
        RefreshOptions()
    End Sub

    Private Sub ReferenceColumnComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceColumnComboBox.SelectedIndexChanged
        IsDirty = True
        RefreshOptions()
    End Sub

    ''' <summary>
    ''' Checks or unchecks every column with ItemCheck held back. Clearing Select All moves the mode
    ''' to SomeColumnsRadio unless Except mode is active.
    ''' </summary>
    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.CheckedChanged
        IsDirty = True
        CheckAllColumns(Me.SelectAllCheckBox.Checked)
        If Not Me.SelectAllCheckBox.Checked AndAlso Not Me.ExceptColumnsRadio.Checked Then
            Me.SomeColumnsRadio.Checked = True
        End If
        RefreshOptions()
    End Sub

    ''' <summary>
    ''' The dialog starts from the current AllowFillInSettings and is disposed by Using. The
    ''' settings change only on OK.
    ''' </summary>
    Private Sub FillInSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FillInSettingsButton.Click
        Using settingsDialog As New PageDialogs.FillInSettingsDialog(m_Task.Metadata.AllowFillInSettings)
            If settingsDialog.ShowDialog() = DialogResult.OK Then
                m_Task.Metadata.AllowFillInSettings = settingsDialog.SelectedSettings
                IsDirty = True
                RefreshOptions()
            End If
        End Using
    End Sub

#End Region

End Class
End Namespace
