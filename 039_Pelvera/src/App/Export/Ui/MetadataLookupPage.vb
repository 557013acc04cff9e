Imports System.IO
Imports Pelvera.Office.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model

Namespace App.Export.Ui
Public Class MetadataLookupPage
    Implements WizardFramework.IWizardPage

#Region " local variables "

    Private suppressCheckEvents As Boolean = False
    Private isBusy As Boolean = False
    Private WithEvents worker As WizardViews.BackgroundTask = New WizardViews.BackgroundTask(False)
    Private lookupValid As Boolean = False
    Private rowCount As Long = 0
    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    Private _pageName As String

#End Region

#Region " Constructor "

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="viewName"></param>
    ''' <param name="taskSettings"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal viewName As String, ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        ' The settings passed here serve until Load replaces them with the navigator's
        ' TaskSettings.
        MyBase.New(viewName)

        'initialize lookup setting
        Me.taskSettings = taskSettings

        'this call is required by the designer
        InitializeComponent()
    End Sub

#End Region

#Region " properties "

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator has no next view.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardPage.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardPage.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Property PageName() As String
        Get
            Return Me._pageName
        End Get
        Set(ByVal value As String)
            Me._pageName = value
        End Set
    End Property

#End Region

#Region " Events "

#Region " textboxLookupFile "

    ''' <summary>
    ''' event after text updation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub textboxLookupFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilePathTextBox.TextChanged
        Me.SheetPanel.Enabled = False
        Me.ValidateControls()
        Me.IsDirty = True

        ' A blank or whitespace-only path stops here with the sheet panel disabled.
        If Trim(Me.FilePathTextBox.Text) = "" Then Return

        ' The lower-cased path must end with one of the Excel extensions. Any other file keeps the
        ' sheet panel disabled and its sheet list empty.
        If Not Me.FilePathTextBox.Text.ToLower.EndsWith(ResourceStrings.ExcelExtension()) AndAlso Not Me.FilePathTextBox.Text.ToLower.EndsWith(ResourceStrings.ExcelOpenXmlExtension()) Then
            'clear combo
            Me.SheetComboBox.Items.Clear()
            Return
        End If

        Me.SheetPanel.Enabled = True
        Cursor.Current = Cursors.WaitCursor
        ' FillMetadataSheetNames shows its own error message and leaves the list empty, which
        ' disables the combo below.
        Me.FillMetadataSheetNames()
        Cursor.Current = Cursors.Default

        Me.SheetComboBox.Enabled = (Me.SheetComboBox.Items.Count <> 0)
        Me.IsDirty = True

        If Me.SheetComboBox.Enabled Then
            ' This does not raise SelectionChangeCommitted, so no columns are loaded here; callers
            ' load the table themselves.
            Me.SheetComboBox.SelectedIndex = 0
            Me.ValidateControls()
        End If
    End Sub

#End Region

#Region " SheetCombobox "

    ''' <summary>
    ''' event after change of value of sheet combo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub comboboxLookupSheets_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SheetComboBox.SelectionChangeCommitted
        Me.IsDirty = True
        Me.ValidateControls()
        ' SelectionChangeCommitted comes only from a user choice. isBusy skips the load while the
        ' browse handler is running.
        If Not isBusy Then
            Try
                ClearButton.Enabled = True
                Me.StatusLabel.Text = ""
                Me.LoadTable()
            Catch ex As Exception
                ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.LookupEventsLogSource(), ResourceStrings.SheetChangedLogContext(), ex.Message)
            End Try
        End If
    End Sub

#End Region

#Region " DateFormatCombobox "

    ''' <summary>
    ''' event after change of date or time combo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub comboboxDateFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateFormatComboBox.SelectionChangeCommitted, TimeFormatComboBox.SelectionChangeCommitted
        Me.IsDirty = True
    End Sub

#End Region

#Region " textboxLookupFile "

    ''' <summary>
    ''' event after browsing for the metadata file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub buttonLookupOpenfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            Me.isBusy = True
            If Me.FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                'open dialog box captures the current folder path as default folder path
                'to avoid this making working directory to the application directory path
                Environment.CurrentDirectory = ControlHost.CredentialParser.GetStartupDirectory()
                Return
            End If

            'open dialog box captures the current folder path as default folder path
            'to avoid this making working directory to the application directory path
            Environment.CurrentDirectory = ControlHost.CredentialParser.GetStartupDirectory()

            'set the status of dirty as true
            Me.IsDirty = True

            'Refereshing UI
            Me.ValidateControls()
            Me.Refresh()

            ' Setting Text raises FilePathTextBox.TextChanged, which fills the sheet list and
            ' selects the first sheet. A programmatic SelectedIndex change does not raise
            ' SelectionChangeCommitted, so the table is loaded explicitly below.
            Me.FilePathTextBox.Text = Me.FileDialog.FileName

            ClearButton.Enabled = True
            Me.StatusLabel.Text = ""

            'check for a file error
            If Me.GetControlError(Me.FilePathTextBox) = "" Then
                'load file
                Me.LoadTable()
            End If

            Me.ChangeBatchCheckBoxEnable()
        Catch ex As Exception
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.LookupEventsLogSource(), ResourceStrings.BrowseLogContext(), ex.Message)
            Me.ShowMessage(Me.FilePathTextBox, ex.Message, ResourceStrings.ErrorCaption(), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)

            'clear all the values
            Me.ClearUI()

        Finally
            Me.isBusy = False
        End Try
    End Sub

#End Region

#Region " Preview button Event "

    ''' <summary>
    ''' Preview button event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub buttonShowspreadsheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewButton.Click

        Dim frmPreview As New App.Levels.ConfigureDialog
        ' Preview writes the lower-cased path and the sheet name into the settings before Save
        ' runs. This is the same lower-cased form that DoSpreadSheetAction validates.
        Me.taskSettings.Lookup.FileName = Me.FilePathTextBox.Text.ToLower()
        Me.taskSettings.Lookup.SheetName = Me.SheetComboBox.Text.ToString()
        ' The row count comes from the last LoadTable.
        frmPreview.TotalNumberofRows = Me.rowCount
        frmPreview.TaskSettings = Me.taskSettings.Lookup
        frmPreview.ShowDialog()
        frmPreview.Dispose()
        frmPreview = Nothing
        Me.FindForm.Refresh()
    End Sub

#End Region

#Region " remove lookup button event "

    ''' <summary>
    ''' event action after click on remove button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub buttonRemovelookup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        ClearUI()

    End Sub

#End Region

#Region " LookupColumnList "

    ''' <summary>
    ''' Event action after checklist of any items
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub checklistLookupColumns_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ColumnsList.ItemCheck
        ' CheckListLookupColumns sets this flag while it changes every item. Bulk checks and
        ' clears therefore neither mark the page dirty per item nor switch the option to
        ' SelectedColumnsOption.
        If Me.suppressCheckEvents Then
            Return
        End If

        'set the Navigator dirty flag to indicate changes
        Me.IsDirty = True

        ' ItemCheck is raised before the new check state is applied. ValidateControls therefore
        ' sees CheckedItems in its old state, and e.NewValue holds the pending one.
        Me.ValidateControls()

        If (e.NewValue = CheckState.Checked) Then
            Return
        End If

        ' Unchecking any column while ExcludedColumnsOption is off switches the page to
        ' SelectedColumnsOption.
        If Me.ExcludedColumnsOption.Checked = False Then
            Me.SelectedColumnsOption.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' set change in list check message
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub checklistLookupColumns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnsList.SelectedIndexChanged
        Me.IsDirty = True
        Me.ValidateControls()
    End Sub

#End Region

#Region " DisplayAllColumn button Event "

    ''' <summary>
    ''' Action after checking the select all check box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub checkboxDisplayAllColumns_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.CheckedChanged
        Me.IsDirty = True

        'check all if the check box is checked.
        Me.CheckListLookupColumns(Me.SelectAllCheckBox.Checked())

        If Me.SelectAllCheckBox.Checked = False Then
            If Me.ExcludedColumnsOption.Checked = False Then
                Me.SelectedColumnsOption.Checked = True
            End If
        End If

        Me.ValidateControls()
    End Sub

    ''' <summary>
    ''' Action after change of the all columns option
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub radiobuttonToolbarOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllColumnsOption.CheckedChanged
        Me.IsDirty = True
        If Me.AllColumnsOption.Checked Then
            Me.CheckListLookupColumns(True)
        End If
        Me.ValidateControls()
    End Sub

    ''' <summary>
    ''' Action after change of the column options
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub radiobuttonLookupColumnOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneOption.CheckedChanged, ExcludedColumnsOption.CheckedChanged, SelectedColumnsOption.CheckedChanged
        Me.IsDirty = True
        Me.ValidateControls()
    End Sub

#End Region

#Region " Batch file check box "

    ''' <summary>
    ''' Action after checking the use batch file check box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub checkboxUseBatchFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseBatchFileCheckBox.CheckedChanged
        ' Checkbox changes have an effect only for WSS workflow tasks; for any other task this
        ' handler does nothing.
        If CType(Me.taskSettings, TaskBase).GetWorkflowName() = ResourceStrings.WssWorkflowName() Then
            If Me.UseBatchFileCheckBox.Checked Then
                Me.FilePathTextBox.Text = Me.taskSettings.BatchOptions.BatchFileName
                ' isBusy is set while LoadBatchFileName and the browse handler run, so a check
                ' made by them does not load the table here.
                If Not Me.isBusy And Me.IsActivePage() Then
                    Try
                        ClearButton.Enabled = True
                        Me.StatusLabel.Text = ""
                        Me.LoadTable()
                    Catch ex As Exception
                        ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.LookupEventsLogSource(), ResourceStrings.UseBatchFileLogContext(), ex.Message)
                    Finally
                        Me.IsDirty = True
                    End Try
                End If
            ElseIf Not Me.isBusy Then
                ' Unchecking the box outside those calls clears the path, the sheets and the
                ' columns.
                Me.ClearUI()
            End If
            Me.IsDirty = True
            Me.UpdateBatchFileDisplay()
        End If
    End Sub

#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Method to load
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()

        Try

            ControlHost.WindowUpdateLock.LockWindowUpdate(Me.Handle)

            'Assign the task settings object by taking the Navigator's task settings object
            Me.taskSettings = CType(Me.Navigator, ReferenceSelection.ExportWizardContext).TaskSettings

            'load the batch file name 
            Me.LoadBatchFileName()

            'set text of metadata sheets
            If Me.taskSettings.Lookup.MetadataSheet <> "" AndAlso Me.SheetComboBox.Items.Count > 0 Then
                ' FindStringExact matches the whole name, ignores case, and returns -1 when
                ' nothing matches, which takes the Else branch and selects the first item.
                If Me.SheetComboBox.FindStringExact(Me.taskSettings.Lookup.MetadataSheet) >= 0 Then
                    Me.SheetComboBox.Text = Me.taskSettings.Lookup.MetadataSheet
                Else
                    Me.SheetComboBox.SelectedIndex = 0
                End If
            End If

            'set-up the date format
            If Me.taskSettings.Lookup.DateFormat = String.Empty Then
                Me.DateFormatComboBox.SelectedIndex = 0
            Else
                Me.DateFormatComboBox.Text = Me.taskSettings.Lookup.DateFormat
            End If

            'set-up the time format
            If Me.taskSettings.Lookup.TimeFormat = String.Empty Then
                Me.TimeFormatComboBox.SelectedIndex = 0
            Else
                Me.TimeFormatComboBox.Text = Me.taskSettings.Lookup.TimeFormat
            End If

            If Me.FilePathTextBox.Text.Trim() <> String.Empty Then
                Me.LoadTable()
            End If

            ' This runs after LoadTable because LoadTable rebuilds the column list with every
            ' column checked and may switch None to All. The saved option and column checks are
            ' then applied on top of that.
            Select Case Me.taskSettings.Lookup.MetadataOption
                Case MetadataOptions.None
                    Me.NoneOption.Checked = True
                    Exit Select
                Case MetadataOptions.All
                    Me.AllColumnsOption.Checked = True
                    Exit Select
                Case Else
                    ' Case Else covers Custom and CustomNotIncluding; any other value leaves both
                    ' buttons unchecked. All checks are cleared first. Only saved columns still
                    ' present in the sheet are checked again, and names that IndexOf cannot find
                    ' (-1) are skipped.
                    Me.SelectedColumnsOption.Checked = (Me.taskSettings.Lookup.MetadataOption = MetadataOptions.Custom)
                    Me.ExcludedColumnsOption.Checked = (Me.taskSettings.Lookup.MetadataOption = MetadataOptions.CustomNotIncluding)
                    Me.CheckListLookupColumns(False)

                    'loading the list
                    For Each column As String In Me.taskSettings.Lookup.Columns
                        Dim iIndex As Integer = Me.ColumnsList.Items.IndexOf(column)
                        If iIndex <> -1 Then
                            Me.ColumnsList.SetItemChecked(iIndex, True)
                        End If
                    Next
                    Exit Select
            End Select
            ' The enum values map to buttons with different names. Overwrite checks
            ' NoAppendOption, Append checks AppendOption, and Adjoin checks OverwriteOption. Save
            ' uses the same mapping in reverse. Any other value leaves the buttons as they are.
            Select Case Me.taskSettings.Metadata.FillInFieldAppendType
                Case FillInFieldAppendType.Overwrite
                    Me.NoAppendOption.Checked = True
                    Me.AppendOption.Checked = False
                    Me.OverwriteOption.Checked = False
                    Exit Select
                Case FillInFieldAppendType.Append
                    Me.NoAppendOption.Checked = False
                    Me.AppendOption.Checked = True
                    Me.OverwriteOption.Checked = False
                    Exit Select
                Case FillInFieldAppendType.Adjoin
                    Me.NoAppendOption.Checked = False
                    Me.AppendOption.Checked = False
                    Me.OverwriteOption.Checked = True
                    Exit Select
            End Select
        Catch ex As Exception
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.LookupSettingsLogSource(), ResourceStrings.LoadLogContext(), ex.Message)
        Finally
            ControlHost.WindowUpdateLock.LockWindowUpdate(IntPtr.Zero)
            ' LoadBatchFileNameWssSystem runs after MyBase.Load and after the option Select. A WSS
            ' task with an empty GetBatchName therefore ends with AllColumnsOption checked,
            ' whatever option was saved. All of this runs even when loading the settings failed.
            MyBase.Load()

            'load the batch file name for WSS tasks
            Me.LoadBatchFileNameWssSystem()
        End Try
    End Sub

    ''' <summary>
    ''' Method to Validate
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        'Checks whether at least one checkbox check
        'If the selected columns option is checked and the column list does not contain any checked items

        If (Me.SelectedColumnsOption.Checked = True) And (Me.ColumnsList.CheckedItems.Count = 0) Then
            ' Selected mode needs at least one checked column, and Excluded mode below needs at
            ' least one unchecked one. With an empty list in Excluded mode, 0 checked equals 0
            ' items, so that check fails too.
            Me.ShowMessage(Me.ColumnsList, ResourceStrings.ColumnSelectionMessage(), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Return False
        ElseIf Me.ExcludedColumnsOption.Checked = True And (Me.ColumnsList.CheckedItems.Count = Me.ColumnsList.Items.Count) Then
            'If the excluded columns option is checked and all the items in the column list are checked then give error
            Me.ShowMessage(Me.ColumnsList, ResourceStrings.ColumnSelectionMessage(), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Method to save
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()
        Try

            'Save the important values in them

            'Don't change the sequence of saving

            Me.taskSettings.Lookup.MetadataFile = Me.FilePathTextBox.Text

            ' SheetPanel is enabled only when the path ends with one of the Excel extensions, so
            ' any other file is saved with no sheet name.
            If Me.SheetPanel.Enabled = True Then
                Me.taskSettings.Lookup.MetadataSheet = Me.SheetComboBox.Text
            Else
                Me.taskSettings.Lookup.MetadataSheet = ""
            End If

            ' Index 0 is stored as an empty string, and Load turns an empty string back into index
            ' 0. The time format below follows the same rule.
            If Me.DateFormatComboBox.SelectedIndex = 0 Then
                Me.taskSettings.Lookup.DateFormat = ""
            Else
                Me.taskSettings.Lookup.DateFormat = DateFormatComboBox.Text
            End If

            If Me.TimeFormatComboBox.SelectedIndex = 0 Then
                Me.taskSettings.Lookup.TimeFormat = ""
            Else
                Me.taskSettings.Lookup.TimeFormat = TimeFormatComboBox.Text
            End If

            Me.taskSettings.Lookup.MetadataUserIDQueryType = Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName

            Dim column As String

            If Me.NoneOption.Checked = True Then
                Me.taskSettings.Lookup.MetadataOption = MetadataOptions.None
                Me.taskSettings.Lookup.Columns.Clear()  'do not save any columns.
            ElseIf Me.AllColumnsOption.Checked = True Then
                Me.taskSettings.Lookup.MetadataOption = MetadataOptions.All
                Me.taskSettings.Lookup.Columns.Clear()  'do not save any columns.
            Else
                If Me.SelectedColumnsOption.Checked = True Then
                    Me.taskSettings.Lookup.MetadataOption = MetadataOptions.Custom
                Else
                    Me.taskSettings.Lookup.MetadataOption = MetadataOptions.CustomNotIncluding
                End If

                ' For both Custom and CustomNotIncluding, only the checked names are stored.
                Me.taskSettings.Lookup.Columns.Clear()
                For Each column In Me.ColumnsList.CheckedItems
                    Me.taskSettings.Lookup.Columns.Add(column)
                Next
            End If

            ' If none of the three buttons is checked, the final Else stores Adjoin.
            If Me.NoAppendOption.Checked = True Then
                Me.taskSettings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.Overwrite
            Else
                If Me.AppendOption.Checked = True Then
                    Me.taskSettings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.Append
                Else
                    Me.taskSettings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.Adjoin
                End If
            End If

        Catch ex As Exception
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.LookupSettingsLogSource(), ResourceStrings.SaveLogContext(), ex.Message)

        Finally

            'mark the Navigator as changed
            Me.Navigator.IsDirty = True

            MyBase.Save()

        End Try

    End Sub

    ''' <summary>
    ''' Method to fill the sheet names
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillMetadataSheetNames()

        'clear everything.
        Me.SheetComboBox.Items.Clear()

        Try
            Me.SheetComboBox.Items.AddRange(ControlHost.SheetListLoader.GetSheetNames(Me.FilePathTextBox.Text).ToArray())
        Catch ex As Exception
            ' If an error occurs, 'ex.Message' will give the reason
            Me.ShowMessage(Me.FilePathTextBox, ex.Message, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Method to check the checklist
    ''' </summary>
    ''' <param name="bCheck"></param>
    ''' <remarks></remarks>
    Private Sub CheckListLookupColumns(ByVal bCheck As Boolean)
        ' Checks or clears every item with ItemCheck handling suppressed; an empty list changes
        ' nothing.
        Me.suppressCheckEvents = True

        Dim iCount As Integer
        For iCount = 0 To Me.ColumnsList.Items.Count - 1
            Me.ColumnsList.SetItemChecked(iCount, bCheck)
        Next

        Me.suppressCheckEvents = False
    End Sub

    ''' <summary>
    ''' Method to load the columns of the selected sheet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTable()

        Dim isValidSpreadsheetSelected As Boolean = False

        Me.Cursor = Cursors.WaitCursor
        ' The window lock is released before the worker runs. It is taken again on Me.Handle while
        ' the column list and controls are rebuilt, and released at the end.
        ControlHost.WindowUpdateLock.LockWindowUpdate(IntPtr.Zero)

        Me.Refresh()

        'validate the sheet in the background
        Me.worker.Start(Me, "", Nothing)
        ' Start must have finished DoSpreadSheetAction before it returns, because lookupValid and
        ' rowCount are read straight after it.
        isValidSpreadsheetSelected = Me.lookupValid
        Me.Refresh()
        ControlHost.WindowUpdateLock.LockWindowUpdate(Me.Handle)

        Me.PreviewButton.Enabled = isValidSpreadsheetSelected
        Me.ClearButton.Enabled = True

        'clear the items
        Me.ColumnsList.Items.Clear()

        'enable the contols only if the spreadsheet is opened
        Me.ColumnsPanel.Enabled = isValidSpreadsheetSelected
        Me.FormatLabel.Enabled = isValidSpreadsheetSelected
        Me.DateFormatComboBox.Enabled = isValidSpreadsheetSelected
        Me.TimeFormatComboBox.Enabled = isValidSpreadsheetSelected
        Dim column As System.Data.DataColumn
        If isValidSpreadsheetSelected Then

            ' rowCount is passed as the third argument of IsValidMetadataTable and is assigned
            ' nowhere else in this class. With 250 rows the label reads "250" followed by
            ' RowsSuffix.
            Me.StatusLabel.Text = Me.rowCount & ResourceStrings.RowsSuffix()
            'clear the items
            Me.ColumnsList.Items.Clear()

            For Each column In Me.taskSettings.Lookup.ContentTable.Columns
                ' Every column is added checked, which matches AllColumnsOption. A fresh sheet
                ' gets that option when None was selected.
                Me.ColumnsList.Items.Add(column.ColumnName, True)
            Next

            If Me.NoneOption.Checked Then
                ' Setting AllColumnsOption raises its CheckedChanged handler, which checks every
                ' column again with ItemCheck handling suppressed.
                Me.AllColumnsOption.Checked = True
            End If
        Else
            Me.StatusLabel.Text = ""
        End If

        'change mouse pointer
        Me.Cursor = Cursors.Default
        ControlHost.WindowUpdateLock.LockWindowUpdate(IntPtr.Zero)

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the batch option for WSS tasks and greys the file path when the batch file is used
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateBatchFileDisplay()
        ' The batch option is shown only for WSS tasks, and the path is greyed while the batch
        ' file is in use.
        Me.BatchPanel.Visible = (CType(Me.taskSettings, TaskBase).GetWorkflowName() = ResourceStrings.WssWorkflowName())
        Me.FilePathTextBox.ForeColor = CType(IIf(Me.UseBatchFileCheckBox.Checked, Color.FromKnownColor(KnownColor.GrayText), Color.FromKnownColor(KnownColor.WindowText)), Color)
    End Sub

    ''' <summary>
    ''' Method to load filename
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadBatchFileName()
        Try
            ' isBusy stays set while the path and the checkbox change, so the batch checkbox
            ' handler neither loads nor clears the page.
            isBusy = True
            'load the batch file name
            If String.IsNullOrEmpty(CType(Me.taskSettings, TaskBase).GetBatchName()) AndAlso CType(Me.taskSettings, TaskBase).GetWorkflowName() = ResourceStrings.WssWorkflowName() Then
                If String.IsNullOrEmpty(Me.taskSettings.Lookup.MetadataFile) Then
                    Me.FilePathTextBox.Text = Me.taskSettings.BatchOptions.BatchFileName
                Else
                    Me.FilePathTextBox.Text = Me.taskSettings.Lookup.MetadataFile
                End If
            Else
                Me.FilePathTextBox.Text = Me.taskSettings.Lookup.MetadataFile
            End If
            Me.ChangeBatchCheckBoxEnable()

            Me.UpdateBatchFileDisplay()
        Catch ex As Exception
            ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.MetadataLookupPageName(), ResourceStrings.LoadBatchFileLogContext(), ex.Message)

        Finally
            isBusy = False
        End Try

    End Sub

    ''' <summary>
    ''' Method to select all columns for a new WSS task
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadBatchFileNameWssSystem()
        'select all columns for the batch file
        If String.IsNullOrEmpty(CType(Me.taskSettings, TaskBase).GetBatchName()) AndAlso CType(Me.taskSettings, TaskBase).GetWorkflowName() = ResourceStrings.WssWorkflowName() Then
            ' This uses the same condition as LoadBatchFileName and forces AllColumnsOption.
            Me.IsDirty = True
            Me.AllColumnsOption.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Method to check the batch check box when the batch file is chosen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeBatchCheckBoxEnable()
        ' The comparison ignores case, so "C:\Data\Batch.XLSX" and "c:\data\batch.xlsx" both count
        ' as the batch file. Changing Checked raises checkboxUseBatchFile_CheckedChanged.
        ' LoadBatchFileName and the browse handler set isBusy around this call, so that handler
        ' neither reloads the table nor clears the page.
        Me.UseBatchFileCheckBox.Checked = String.Equals(Me.taskSettings.BatchOptions.BatchFileName, Me.FilePathTextBox.Text, StringComparison.InvariantCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' Method to clear all values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearUI()

        'changing the file configuration
        Me.FilePathTextBox.Text = ""
        PreviewButton.Enabled = False

        Me.ClearButton.Enabled = False
        'clear the combo, listbox
        Me.SheetComboBox.Items.Clear()
        Me.ColumnsList.Items.Clear()
        Me.SelectAllCheckBox.Checked = False
        'select the none option
        Me.NoneOption.Checked = True

        'Disable following relevant controls
        Me.ColumnsPanel.Enabled = False
        Me.FormatLabel.Enabled = False
        Me.DateFormatComboBox.Enabled = False
        Me.TimeFormatComboBox.Enabled = False

        Me.StatusLabel.Text = ""

        ' If the box was checked on a WSS task, this raises checkboxUseBatchFile_CheckedChanged.
        ' That handler calls ClearUI once more unless isBusy is set, and the nested call finds the
        ' box already clear.
        Me.UseBatchFileCheckBox.Checked = False
        Me.IsDirty = True
        Me.ValidateControls()
    End Sub

    ''' <summary>
    ''' Validates the selected sheet in the background
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoSpreadSheetAction(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles worker.DoWork
        'default setting
        Me.lookupValid = False

        ' lookupValid is cleared before the read, so any failure leaves the page treating the
        ' sheet as invalid. The error is shown over the worker's window.
        Try
            Me.worker.SetMessage(ResourceStrings.LoadingSheetMessage())
            Me.worker.ShowProgressBar(True)
            '' get total number of rows
            Me.lookupValid = Me.taskSettings.Lookup.IsValidMetadataTable(Me.FilePathTextBox.Text.ToLower(), Me.SheetComboBox.Text.ToString(), Me.rowCount)
        Catch ex As Exception
            Me.lookupValid = False
            System.Windows.Forms.MessageBox.Show(CType(Me.worker.GetOwnerWindow(), IWin32Window), ex.Message, Me.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.worker.ShowProgressBar(False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the sample metadata file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ViewCSVFormatMetadata(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportSampleMenuItem.Click
        Dim stream As Stream = Nothing
        Try
            ' GetManifestResourceStream returns Nothing when no resource has that name; the
            ' Finally then has nothing to close.
            stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceStrings.SampleResourceName())
            FileExporter.SaveAndOpen(ResourceStrings.SampleFileName(), stream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If stream IsNot Nothing Then
                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the metadata template file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DocArrangementLookupView(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportTemplateMenuItem.Click
        Dim stream As Stream = Nothing
        Try
            stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ResourceStrings.TemplateResourceName())
            FileExporter.SaveAndOpen(ResourceStrings.TemplateFileName(), stream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If stream IsNot Nothing Then
                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows the sample menu below the sample button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ActionOnLongPrepareCancel(ByVal sender As Object, ByVal e As System.EventArgs) Handles SampleButton.Click
        ' The point is in the button's coordinates, so the menu opens at its lower-left corner. A
        ' 24-pixel-high button puts it at (0, 24).
        Me.SampleMenu.Show(Me.SampleButton, New System.Drawing.Point(0, Me.SampleButton.Height))
    End Sub

    ''' <summary>
    ''' Adds a sheet name entered by the user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HandlerExplorerExplorerSave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSheetButton.Click
        Dim explorerName As String = String.Empty
        explorerName = InputBox(ResourceStrings.AddSheetPrompt(), ResourceStrings.AddSheetTitle(), "")
        ' InputBox returns an empty string on Cancel, so cancelling or entering nothing does
        ' nothing. A name already in the list is ignored rather than selected.
        If (Not String.IsNullOrEmpty(explorerName)) Then
            Try
                If Not (SheetComboBox.Items.Contains(explorerName)) Then
                    Dim index As Integer = SheetComboBox.Items.Add(explorerName)
                    ' Setting SelectedIndex here does not raise SelectionChangeCommitted, so
                    ' LoadTable is called directly. The entered name is not checked against the
                    ' file before that.
                    SheetComboBox.SelectedIndex = index
                    LoadTable()
                End If
            Catch ex As Exception
                ApplicationServices.AppHost.GetLogger().WriteToLog(ResourceStrings.MetadataLookupPageName(), ResourceStrings.AddSheetLogContext(), ex.Message)
            End Try
        End If
    End Sub

#End Region

End Class
End Namespace
