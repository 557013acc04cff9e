' A wizard page that picks a lookup spreadsheet file and sheet, loads its content through the
' task's lookup settings, and lets the user choose which columns to import and which date and time
' formats to use. Load copies the task settings held by the navigator into the controls, Save
' writes them back, and each control event marks the page dirty and refreshes the wizard buttons.
' Typing or browsing to a path with a metadata extension fills the sheet list. Browsing,
' committing a sheet, adding a sheet or ticking the batch-file box runs RefreshContent, which
' loads the content and rebuilds the column checklist from the loaded table. The isUpdating,
' suppressItemCheck and suppressSelectAll flags stop changes made in code from re-entering these
' handlers.
Imports System.IO
Imports System.Reflection

Namespace ExportTemplateWizard
Partial Public Class LookupSettingsPage
    Implements WizardViews.IWizardView
#Region " Windows Form Designer generated code "

    Public Sub New(ByVal viewName As String, ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)

        ' Load replaces this reference with the navigator's TaskSettings, so the value passed here
        ' only serves until Load runs.
        Me.currentTaskSettings = taskSettings

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Declaration"
    ''' <summary>
    ''' Set while BrowseButton_Click or LoadFilePath change the path text, so the sheet and
    ''' batch-file handlers those changes trigger skip their own content reload or reset.
    ''' </summary>
    Private isUpdating As Boolean = False
#End Region

#Region "Public Method"

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardView.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator reports no following
            ' view name.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardView.SupportsBack
        Get
            Return Not (Me.Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardView.SupportsNext
        Get
            Return Not (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Private pageTitleValue As String

    Public Property PageTitle() As String
        Get
            Return pageTitleValue
        End Get
        Set(ByVal value As String)
            pageTitleValue = value
        End Set
    End Property
    ''' <summary>
    ''' Each text change first disables sheet selection. It is enabled again only for a non-blank
    ''' path ending in one of the two metadata extensions, which then reloads the sheet names and
    ''' selects the first one. A path with any other ending clears the sheet list and leaves the
    ''' panel disabled, so Save stores an empty sheet name.
    ''' </summary>
    Private Sub FilePathTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilePathTextBox.TextChanged
        Me.SheetSelectionPanel.Enabled = False
        Me.UpdateNavigationState()
        IsDirty = True
        If Trim(FilePathTextBox.Text) = "" Then
            Exit Sub
        End If

        If Not FilePathTextBox.Text.ToLower.EndsWith(ReportStrings.MetadataFileExtension) AndAlso Not FilePathTextBox.Text.ToLower.EndsWith(ReportStrings.MetadataFileAlternateExtension) Then
            SheetComboBox.Items.Clear()
            Exit Sub
        End If
        Me.SheetSelectionPanel.Enabled = True
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.LoadSheetNames()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        SheetComboBox.Enabled = (SheetComboBox.Items.Count > 0)
        IsDirty = True
        ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so no content is
        ' loaded here; callers that need content run RefreshContent themselves.
        If SheetComboBox.Enabled Then
            SheetComboBox.SelectedIndex = 0
            Me.UpdateNavigationState()
        End If
    End Sub

    Private Sub SheetComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SheetComboBox.SelectionChangeCommitted
        IsDirty = True
        Me.UpdateNavigationState()
        ' The dirty flag and navigation update above still apply during a browse, but reloading
        ' content is left to BrowseButton_Click.
        If isUpdating Then Return
        Try
            ResetButton.Enabled = True
            StatusLabel.Text = ""
            RefreshContent()
        Catch ex As Exception
            Logging.LogService.Instance().WriteToLog(ReportStrings.PageLogSource, ReportStrings.SheetChangedLogMessage, ex.Message)
        End Try
    End Sub

    Private Sub FormatComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateFormatComboBox.SelectionChangeCommitted, TimeFormatComboBox.SelectionChangeCommitted
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Runs with isUpdating set so the text and checkbox changes it causes do not reload or reset a
    ''' second time. The Finally block clears the flag on every path, including Cancel.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            isUpdating = True
            If SourceFileDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                ' Both branches restore the process working directory to the startup directory,
                ' since the file dialog can change it.
                System.Environment.CurrentDirectory = Contracts.CredentialHelper.GetStartupDirectory()
                Exit Sub
            Else
                System.Environment.CurrentDirectory = Contracts.CredentialHelper.GetStartupDirectory()
                IsDirty = True
                Me.UpdateNavigationState()
                Me.Refresh()
                ' Setting the text runs FilePathTextBox_TextChanged, which fills the sheet list
                ' and selects the first sheet before RefreshContent loads it.
                FilePathTextBox.Text = SourceFileDialog.FileName
                ResetButton.Enabled = True
                StatusLabel.Text = ""
                If FilePathTextBox.Text <> "" Then
                    RefreshContent()
                End If
            End If
            ' Ticks the batch-file box only when the chosen path matches the batch file name; with
            ' isUpdating still set, its handler neither reloads nor resets.
            Me.UpdateUseBatchFileCheck()
        Catch ex As Exception
            Logging.LogService.Instance().WriteToLog(ReportStrings.PageLogSource, ReportStrings.BrowseLogMessage, ex.Message)
            MessageBox.Show(FilePathTextBox, ex.Message, ReportStrings.WarningCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ResetControls()
        Finally
            isUpdating = False
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the on-screen path (lowercased) and sheet into the lookup settings before Save runs,
    ''' and hands the dialog the record count from the last content load.
    ''' </summary>
    Private Sub ViewLookupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLookupButton.Click
        Dim form As New CollectRequests.LookupDialog
        Me.currentTaskSettings.Lookup.FileName = FilePathTextBox.Text.ToLower
        Me.currentTaskSettings.Lookup.SheetName = SheetComboBox.Text.ToString()
        form.RecordCount = recordCount
        form.LookupSettings = currentTaskSettings.Lookup
        form.ShowDialog()
        form.Dispose()
        form = Nothing
        Me.FindForm().Refresh()
    End Sub

    Private Sub ResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        ResetControls()
    End Sub

#End Region

#Region "Column Checklist Box"

    ''' <summary>
    ''' True while CheckAllColumns sets every item, so ItemCheck does not mark dirty and update
    ''' navigation once per item.
    ''' </summary>
    Private suppressItemCheck As Boolean = False
    Private Sub ColumnsCheckedList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ColumnsCheckedList.ItemCheck
        If suppressItemCheck Then Return
        IsDirty = True
        Me.UpdateNavigationState()
    End Sub

    ''' <summary>
    ''' True while SelectedIndexChanged syncs the Select All box, so that box's CheckedChanged
    ''' handler does not then check or uncheck every column.
    ''' </summary>
    Private suppressSelectAll As Boolean = False
    Private Sub ColumnsCheckedList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnsCheckedList.SelectedIndexChanged
        IsDirty = True
        Me.UpdateNavigationState()
        Me.suppressSelectAll = True
        ' Example: with 3 of 4 items checked, Select All is cleared without touching the three
        ' checked items; with 4 of 4 it is set.
        If Me.ColumnsCheckedList.CheckedItems.Count = Me.ColumnsCheckedList.Items.Count Then
            Me.SelectAllCheckBox.Checked = True
        Else
            Me.SelectAllCheckBox.Checked = False
        End If
        Me.suppressSelectAll = False
    End Sub

    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.CheckedChanged
        If suppressSelectAll Then Return
        IsDirty = True
        Me.CheckAllColumns(Me.SelectAllCheckBox.Checked)
        Me.UpdateNavigationState()
    End Sub
#End Region

#Region "Batch File"

    Private Sub UseBatchFileCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseBatchFileCheckBox.CheckedChanged
        ' The batch-file option applies only to migration tasks, the same test
        ' UpdateBatchFileDisplay uses to show the batch panel.
        If Not Me.currentTaskSettings.TaskType = ReportStrings.MigrationTaskType Then
            Return
        End If
        If Me.UseBatchFileCheckBox.Checked Then
            ' Copying the batch file name into the path runs the text-change handler. Content is
            ' loaded here only when the change is not part of an update in progress and this page
            ' is the active view.
            FilePathTextBox.Text = currentTaskSettings.BatchOptions.BatchFileName
            If Not isUpdating And Me.IsActiveView() Then
                Try
                    ResetButton.Enabled = True
                    StatusLabel.Text = ""
                    RefreshContent()
                Catch ex As Exception
                    Logging.LogService.Instance().WriteToLog(ReportStrings.PageLogSource, ReportStrings.BatchFileLogMessage, ex.Message)
                Finally
                    IsDirty = True
                End Try
            End If
        Else
            ' Unchecking clears the path and all loaded state, except when the change comes from
            ' LoadFilePath or BrowseButton_Click, where the box just reflects a different path.
            If (Not isUpdating) Then
                Me.ResetControls()
            End If
        End If
        IsDirty = True
        UpdateBatchFileDisplay()
    End Sub

#End Region

#Region "Each Control"

    ''' <summary>
    ''' Shared handler: any change marks the page dirty and recomputes which wizard buttons are
    ''' enabled.
    ''' </summary>
    Private Sub OnControlChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        UpdateNavigationState()
    End Sub

    Private Sub OnOptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsDirty = True
        UpdateNavigationState()
    End Sub
#End Region

#Region "Load"
    ''' <summary>
    ''' The path is restored first so the sheet list exists before the stored sheet is chosen.
    ''' Formats are set before RefreshContent, and stored column choices are applied only after
    ''' RefreshContent has rebuilt the checklist with every column checked.
    ''' </summary>
    Public Overrides Sub Load()

        Try
            Me.MetadataPanel.Visible = True

            ' The page handle is set as owner window while loading and cleared again in the
            ' Finally block.
            Contracts.ComInterop.SetOwnerWindow(Me.Handle)
            ' CType throws if the navigator is not a CopyNavigator; the Catch below logs that and
            ' the rest of loading is skipped.
            currentTaskSettings = CType(Me.Navigator, ActivityLogReports.CopyNavigator).TaskSettings

            LoadFilePath()
            ' No whole-name match (-1) falls into the Else branch, which selects the first item.
            If currentTaskSettings.Lookup.MetadataSheet <> "" AndAlso SheetComboBox.Items.Count > 0 Then
                If (SheetComboBox.FindStringExact(currentTaskSettings.Lookup.MetadataSheet) >= 0) Then
                    SheetComboBox.Text = currentTaskSettings.Lookup.MetadataSheet
                Else
                    SheetComboBox.SelectedIndex = 0
                End If
            End If

            ' An empty stored format maps to index 0, matching Save, which stores an empty string
            ' when index 0 is selected.
            If currentTaskSettings.Lookup.DateFormat = "" Then
                DateFormatComboBox.SelectedIndex = 0
            Else
                DateFormatComboBox.Text = currentTaskSettings.Lookup.DateFormat
            End If
            If currentTaskSettings.Lookup.TimeFormat = "" Then
                TimeFormatComboBox.SelectedIndex = 0
            Else
                TimeFormatComboBox.Text = currentTaskSettings.Lookup.TimeFormat
            End If
            If FilePathTextBox.Text.Trim <> String.Empty Then
                Me.RefreshContent()
            End If
            ' ImportAll keeps the all-checked state from RefreshContent. Any other option unchecks
            ' everything, then rechecks the stored names still present. Example: stored columns A
            ' and C against a table with columns A and B checks only A.
            Select Case currentTaskSettings.Lookup.MetadataOption
                Case Pelvera.XPlica.Exporting.Model.MetadataOptions.ImportAll
                Case Else
                    Me.CheckAllColumns(False)
                    Dim columnName As String
                    For Each columnName In currentTaskSettings.Lookup.Columns
                        Dim index As Integer = Me.ColumnsCheckedList.Items.IndexOf(columnName)
                        If (index <> -1) Then
                            Me.ColumnsCheckedList.SetItemChecked(index, True)
                        End If
                    Next columnName
            End Select
            If currentTaskSettings.Lookup.MetadataFile = String.Empty Then
                Me.DefaultMetadataRadioButton.Checked = True
            Else
                Me.MetadataPanel.Visible = True
            End If
            If currentTaskSettings.Metadata.OverrideSharePointColumns Then
                Me.OverrideRadioButton.Checked = True
            Else
                Me.DefaultMetadataRadioButton.Checked = True
            End If
        Catch ex As Exception
            Logging.LogService.Instance().WriteToLog(ReportStrings.ViewLogSource, ReportStrings.LoadLogMessage, ex.Message)
        Finally
            Contracts.ComInterop.SetOwnerWindow(IntPtr.Zero)
            ' MyBase.Load and MarkNewTaskDirty run even when loading throws.
            MyBase.Load()
            MarkNewTaskDirty()
        End Try
    End Sub

#End Region

#Region "Validate"


    ''' <summary>
    ''' Always accepts, so nothing on this page blocks navigation.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Return True
    End Function

#End Region

#Region "Save"
    ''' <summary>
    ''' Mirrors Load: the sheet name is kept only while the sheet panel is enabled, and index 0 of
    ''' each format box is stored as an empty string.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            currentTaskSettings.Lookup.MetadataFile = FilePathTextBox.Text
            If (Me.SheetSelectionPanel.Enabled) Then
                currentTaskSettings.Lookup.MetadataSheet = SheetComboBox.Text
            Else
                currentTaskSettings.Lookup.MetadataSheet = ""
            End If
            If DateFormatComboBox.SelectedIndex = 0 Then
                currentTaskSettings.Lookup.DateFormat = ""
            Else
                currentTaskSettings.Lookup.DateFormat = DateFormatComboBox.Text
            End If
            If TimeFormatComboBox.SelectedIndex = 0 Then
                currentTaskSettings.Lookup.TimeFormat = ""
            Else
                currentTaskSettings.Lookup.TimeFormat = TimeFormatComboBox.Text
            End If
            Me.currentTaskSettings.Lookup.MetadataUserIDQueryType = Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.SameAsMapping
            ' All items checked, or Select All ticked, stores ImportAll with an empty column list;
            ' otherwise the checked names are listed under ImportSelected. An empty checklist has
            ' 0 of 0 items checked and so also counts as ImportAll.
            If (Me.ColumnsCheckedList.Items.Count = Me.ColumnsCheckedList.CheckedItems.Count) OrElse _
               (Me.SelectAllCheckBox.Checked) Then
                Me.currentTaskSettings.Lookup.Columns.Clear()
                Me.currentTaskSettings.Lookup.MetadataOption = Pelvera.XPlica.Exporting.Model.MetadataOptions.ImportAll
            Else
                Me.currentTaskSettings.Lookup.Columns.Clear()
                Me.currentTaskSettings.Lookup.MetadataOption = Pelvera.XPlica.Exporting.Model.MetadataOptions.ImportSelected

                Dim columnName As String
                For Each columnName In Me.ColumnsCheckedList.CheckedItems
                    Me.currentTaskSettings.Lookup.Columns.Add(columnName)
                Next
            End If
            If (Me.OverrideRadioButton.Checked) Then
                Me.currentTaskSettings.Metadata.OverrideSharePointColumns = True
            Else
                Me.currentTaskSettings.Metadata.OverrideSharePointColumns = False
            End If

        Catch ex As Exception
            Logging.LogService.Instance().WriteToLog(ReportStrings.ViewLogSource, ReportStrings.SaveLogMessage, ex.Message)
        Finally
            ' The navigator is marked dirty even when saving throws, and the base Save always runs
            ' last.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

#End Region

#Region "Sub routine"
    ''' <summary>
    ''' The list is cleared first, so a failed read leaves it empty and the caller then disables the
    ''' sheet combo. The error is shown to the user but not logged.
    ''' </summary>
    Private Sub LoadSheetNames()
        SheetComboBox.Items.Clear()
        Try
            SheetComboBox.Items.AddRange(Pelvera.XPlica.FileInfoFetcher.GetSheetNames(FilePathTextBox.Text).ToArray)
        Catch ex As Exception
            MessageBox.Show(FilePathTextBox, ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every item to the same state with suppressItemCheck raised, then lowers the flag again.
    ''' </summary>
    Private Sub CheckAllColumns(ByVal checked As Boolean)
        suppressItemCheck = True
        Dim i As Integer
        For i = 0 To ColumnsCheckedList.Items.Count - 1
            ColumnsCheckedList.SetItemChecked(i, checked)
        Next
        suppressItemCheck = False
    End Sub

    ''' <summary>
    ''' Loads the selected file and sheet through processStatusUpdater, whose Execute handler writes
    ''' contentLoaded and recordCount; both are read right after Run returns. On success the
    ''' checklist is rebuilt from ContentTable's columns, all checked, and the column, format and
    ''' metadata controls are enabled. On failure they are disabled and the list stays empty.
    ''' </summary>
    Private Sub RefreshContent()
        Dim canView As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        'let the other messages process
        Contracts.ComInterop.SetOwnerWindow(IntPtr.Zero)
        Me.Refresh()
        processStatusUpdater.Run(Me, "", Nothing)
        canView = contentLoaded
        Me.Refresh()
        Contracts.ComInterop.SetOwnerWindow(Me.Handle)
        ViewLookupButton.Enabled = canView
        ResetButton.Enabled = True
        'Reset the checklistbox
        ColumnsCheckedList.Items.Clear()
        ColumnsPanel.Enabled = canView
        MetadataHintLabel.Enabled = canView
        DateFormatComboBox.Enabled = canView
        TimeFormatComboBox.Enabled = canView

        If canView Then
            ' Example: a recordCount of 250 shows "250" followed by the suffix.
            StatusLabel.Text = CStr(recordCount) & ReportStrings.RecordsFoundSuffix
            ColumnsCheckedList.Items.Clear()
            Dim dataColumn As DataColumn
            For Each dataColumn In currentTaskSettings.Lookup.ContentTable.Columns
                ColumnsCheckedList.Items.Add(dataColumn.ColumnName, True)
            Next dataColumn
            MetadataPanel.Enabled = True
            MetadataPanel.Visible = True
        Else
            StatusLabel.Text = ""
            MetadataPanel.Enabled = False
        End If
        Me.Cursor = Cursors.Default
        Contracts.ComInterop.SetOwnerWindow(IntPtr.Zero)
        Me.Refresh()
    End Sub

    Private Sub UpdateBatchFileDisplay()
        BatchPanel.Visible = Me.currentTaskSettings.TaskType = ReportStrings.MigrationTaskType
        ' Gray text marks a path taken from the batch file. IIf evaluates both colors and returns
        ' Object, hence the DirectCast.
        Me.FilePathTextBox.ForeColor = DirectCast(IIf(Me.UseBatchFileCheckBox.Checked, Color.FromKnownColor(KnownColor.GrayText),
             Color.FromKnownColor(KnownColor.WindowText)), Color)
    End Sub

    ''' <summary>
    ''' For a new migration task (no task id) with no saved metadata file, the path defaults to the
    ''' batch file name; otherwise the saved file is shown. isUpdating stops the resulting text and
    ''' checkbox events from reloading or resetting, and Load runs RefreshContent itself afterwards.
    ''' </summary>
    Private Sub LoadFilePath()
        Try
            isUpdating = True
            If String.IsNullOrEmpty(Me.currentTaskSettings.GetTaskId()) AndAlso Me.currentTaskSettings.TaskType = ReportStrings.MigrationTaskType Then
                If String.IsNullOrEmpty(currentTaskSettings.Lookup.MetadataFile) Then
                    FilePathTextBox.Text = currentTaskSettings.BatchOptions.BatchFileName
                Else
                    FilePathTextBox.Text = currentTaskSettings.Lookup.MetadataFile
                End If
            Else
                FilePathTextBox.Text = currentTaskSettings.Lookup.MetadataFile
            End If
            Me.UpdateUseBatchFileCheck()
            UpdateBatchFileDisplay()
        Catch ex As Exception
            Logging.LogService.Instance().WriteToLog(ReportStrings.PageName, ReportStrings.FilePathLogMessage, ex.Message)
        Finally
            isUpdating = False
        End Try
    End Sub


    ''' <summary>
    ''' Marks the page dirty for a new migration task, the same case in which LoadFilePath may
    ''' default the path to the batch file name.
    ''' </summary>
    Private Sub MarkNewTaskDirty()
        If String.IsNullOrEmpty(Me.currentTaskSettings.GetTaskId()) AndAlso Me.currentTaskSettings.TaskType = ReportStrings.MigrationTaskType Then
            IsDirty = True
        End If
    End Sub
    Private Sub UpdateUseBatchFileCheck()
        ' Case-insensitive, so "C:\Batch.CSV" and "c:\batch.csv" count as the same file.
        UseBatchFileCheckBox.Checked = String.Equals(currentTaskSettings.BatchOptions.BatchFileName, FilePathTextBox.Text, StringComparison.InvariantCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' Returns the page to its empty state. Clearing the path text also runs the text-change
    ''' handler, which disables sheet selection.
    ''' </summary>
    Private Sub ResetControls()
        FilePathTextBox.Text = ""
        ViewLookupButton.Enabled = False
        ResetButton.Enabled = False
        SheetComboBox.Items.Clear()
        ColumnsCheckedList.Items.Clear()
        SelectAllCheckBox.Checked = False
        ColumnsPanel.Enabled = False
        MetadataHintLabel.Enabled = False
        DateFormatComboBox.Enabled = False
        TimeFormatComboBox.Enabled = False
        StatusLabel.Text = ""
        UseBatchFileCheckBox.Checked = False
        IsDirty = True
        Me.UpdateNavigationState()
        MetadataPanel.Enabled = False
    End Sub


    Private WithEvents processStatusUpdater As New WizardViews.IStatusUpdater(False)
    ''' <summary>
    ''' Written by the Execute handler and read by RefreshContent; recordCount is also passed to the
    ''' lookup dialog.
    ''' </summary>
    Private contentLoaded As Boolean = False
    Private recordCount As Long = 0

    ''' <summary>
    ''' Passes the lowercased path and current sheet to LoadContent, together with recordCount,
    ''' which RefreshContent later displays. The updater is locked during the call and unlocked in
    ''' Finally even if LoadContent throws, and contentLoaded stays False on any exception.
    ''' </summary>
    Private Sub processStatusUpdater_Execute(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.Execute
        contentLoaded = False
        Try
            processStatusUpdater.ChangeStatusMessage(ReportStrings.LoadingContentStatus)
            processStatusUpdater.Lock(True)
            contentLoaded = currentTaskSettings.Lookup.LoadContent(FilePathTextBox.Text.ToLower, SheetComboBox.Text.ToString, recordCount)
        Catch ex As Exception
            contentLoaded = False
            MessageBox.Show(processStatusUpdater.GetTargetControl(), ex.Message, GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            processStatusUpdater.Lock(False)
        End Try
    End Sub

    Private currentTaskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
#End Region

#Region "Samples"


    ''' <summary>
    ''' Copies an embedded sample resource out through f.FileSaver. The stream is closed in Finally
    ''' whether or not saving succeeds.
    ''' </summary>
    Private Sub SaveSampleMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSampleMenuItem.Click
        Dim sampleStream As Stream = Nothing
        Try
            sampleStream = [Assembly].GetExecutingAssembly().GetManifestResourceStream(ReportStrings.SampleResourceName)
            f.FileSaver.SaveStream(ReportStrings.SampleFileName, sampleStream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If sampleStream IsNot Nothing Then
                sampleStream.Close()
                sampleStream.Dispose()
                sampleStream = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same as the first sample, using the second resource and file name.
    ''' </summary>
    Private Sub SaveSecondSampleMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSecondSampleMenuItem.Click
        Dim sampleStream As Stream = Nothing
        Try

            sampleStream = [Assembly].GetExecutingAssembly().GetManifestResourceStream(ReportStrings.SecondSampleResourceName)
            f.FileSaver.SaveStream(ReportStrings.SecondSampleFileName, sampleStream)
        Catch ex As Exception
            MessageBox.Show(ex.Message, GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            If sampleStream IsNot Nothing Then
                sampleStream.Close()
                sampleStream.Dispose()
                sampleStream = Nothing
            End If
        End Try
    End Sub

    Private Sub MenuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuButton.Click
        ' The point (0, Height) is in the button's own coordinates, so the menu opens just below
        ' its left edge.
        SampleContextMenu.Show(MenuButton, New Point(0, MenuButton.Height))
    End Sub
#End Region

#Region "Metadata Sheet"

    ''' <summary>
    ''' Cancel or empty input returns an empty string, so nothing happens. A name is added, selected
    ''' and loaded only if the list does not already hold an equal string, and the comparison is
    ''' case-sensitive.
    ''' </summary>
    Private Sub AddSheetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSheetButton.Click
        Dim sheetName As String = String.Empty
        sheetName = InputBox(ReportStrings.AddSheetPrompt, ReportStrings.AddSheetTitle)
        If Not String.IsNullOrEmpty(sheetName) Then
            Try
                If Not SheetComboBox.Items.Contains(sheetName) Then
                    Dim addedSheet As Integer = SheetComboBox.Items.Add(sheetName)
                    SheetComboBox.SelectedIndex = addedSheet
                    RefreshContent()
                End If
            Catch ex As Exception
                Logging.LogService.Instance().WriteToLog(ReportStrings.PageName, ReportStrings.AddSheetLogMessage, ex.Message)
            End Try
        End If
    End Sub
    Private Sub MetadataOption_CheckedChanged(sender As Object, e As EventArgs) Handles OverrideRadioButton.CheckedChanged, DefaultMetadataRadioButton.CheckedChanged

    End Sub
#End Region

End Class
End Namespace
