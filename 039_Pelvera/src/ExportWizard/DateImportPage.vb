' Loads, checks and saves how an export task fills five system dates (folder created, folder
' modified, file created, file modified and discussion board last updated) as one wizard page.
' Load copies the host's TaskLookup into the controls and fills every column combo with the
' columns of the lookup's content table. Save writes the controls back into that lookup, and
' Validate stops the page from being left while a column-sourced date has no column chosen. Each
' date row has a checkbox, an option combo (index 0 is the current-date text, index 1 the
' column-value text) and a column combo. The event handlers keep the enabled states of these
' controls linked and mark the page dirty.
Namespace ExportWizard
Friend Class DateImportPage
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' Lookup that the controls are loaded from and saved into. It stays Nothing until Load runs,
    ''' so a Save before Load throws inside its Try and the error is only logged.
    ''' </summary>
    Private lookupSettings As TaskLookup

    ''' <summary>
    ''' Set from the same read of currentSettings.Lookup as lookupSettings. Load reads MetadataFile
    ''' from it to decide whether the column combos get any items.
    ''' </summary>
    Private currentLookup As TaskLookup

    ''' <summary>
    ''' Settings passed to the constructor, which InitializeControls reads. Load replaces them with
    ''' the TaskSettings exposed by the navigator host.
    ''' </summary>
    Private currentSettings As Pelvera.XPlica.Exporting.Model.TaskSettings

    ''' <summary>
    ''' Load sets this to True only when the task type is the primary type. The rest of the page
    ''' tests the panels' Enabled state, not this field.
    ''' </summary>
    Private groupsEnabled As Boolean = False

    ''' <summary>
    ''' The settings must be stored before InitializeControls runs, because that method calls
    ''' GetTaskType on them. A Nothing settings argument makes that call throw out of the
    ''' constructor.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)

        MyBase.New(viewName)

        currentSettings = settings

        'This call is required by the Component Designer
        InitializeComponent()
        ' Runs after InitializeComponent because it fills the option combos that the designer
        ' creates.
        InitializeControls()

    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when the navigator has no next view name, that is, on the
            ' last page.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            ' Back is offered whenever the navigator reports a non-empty previous view name.
            Return Not Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            ' Returns False, so the navigator is told that this page needs no validation when
            ' going back.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds every control from the host's lookup. Checkboxes and option indexes are set first;
    ''' then the column combos are cleared, refilled and given default selections; only then do the
    ''' stored per-date options override those defaults. Any exception is logged, and the Finally
    ''' makes sure MyBase.Load still runs.
    ''' </summary>
    Public Overrides Sub Load() Implements WizardViews.IWizardPage.Load

        Try

            ' The navigator must implement IExportTaskHost. If it does not, the cast throws, the
            ' outer catch logs the error and the controls keep whatever values they had.
            currentSettings = CType(Navigator, ActivityLogExport.IExportTaskHost).TaskSettings

            currentLookup = currentSettings.Lookup
            lookupSettings = currentLookup

            ' The primary task type also sets groupsEnabled. In both branches the three group
            ' panels end up enabled, and the column binding below and Save both depend on that.
            If currentSettings.GetTaskType() = Strings2.PrimaryTaskType() Then
                groupsEnabled = True
                FolderGroupPanel.Enabled = groupsEnabled
                FileGroupPanel.Enabled = groupsEnabled
                DiscussionGroupPanel.Enabled = groupsEnabled
            Else
                FolderGroupPanel.Enabled = True
                FileGroupPanel.Enabled = True
                DiscussionGroupPanel.Enabled = True
            End If

            'This system defined settings
            FolderCreatedCheck.Checked = lookupSettings.ImportFolderCreatedDate
            ' Each option combo starts at index 0, the current-date text added by
            ' InitializeControls. Changing the index raises SelectedIndexChanged, whose handlers
            ' refresh the row's panel and mark the page dirty.
            FolderCreatedOption.SelectedIndex = 0
            FolderModifiedCheck.Checked = lookupSettings.ImportFolderModifiedDate
            FolderModifiedOption.SelectedIndex = 0
            FileCreatedCheck.Checked = lookupSettings.ImportFileCreatedDate
            FileCreatedOption.SelectedIndex = 0
            FileModifiedCheck.Checked = lookupSettings.ImportFileModifiedDate
            FileModifiedOption.SelectedIndex = 0
            DiscussionCheck.Checked = lookupSettings.ImportDiscussionBoardLastUpdatedDate
            DiscussionOption.SelectedIndex = 0

            ' The column binding and the stored per-date options below are applied only while at
            ' least one group panel is enabled.
            If FileGroupPanel.Enabled Or FolderGroupPanel.Enabled Or DiscussionGroupPanel.Enabled Then

                Try

                    ' An error anywhere in the binding below goes to the inner catch. The rows not
                    ' yet processed then keep the checkbox and index 0 set above.
                    Dim Dt As DataTable = currentSettings.Lookup.ContentTable

                    ' The combos are cleared on every Load so that reloading does not duplicate
                    ' column names. If the metadata file name is empty or the table is missing,
                    ' all five combos stay empty.
                    ClearContentCombos()
                    'bind the combos with the column
                    If Not currentLookup.MetadataFile = String.Empty Then
                        If Not Dt Is Nothing Then
                            ' Get the column collection from the data source which is created while creating the metadata file 
                            For Each column As DataColumn In Dt.Columns
                                ' Each column name goes into all five combos in the same order, so
                                ' one index means the same column in every combo. SelectDateItem
                                ' relies on this.
                                FillComboItems(column.ColumnName)
                            Next
                            'and then select the default value 
                            SelectDateItem()
                        End If
                    End If

                    ' Stored options override the defaults. None unchecks the row; CurrentDate
                    ' keeps index 0; CreatedDate picks index 1 (column value) and selects the
                    ' saved column, or the first column if that name is not in the combo.
                    Select Case lookupSettings.FolderCreatedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.None
                            FolderCreatedCheck.Checked = False
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            FolderCreatedOption.SelectedIndex = 0
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            FolderCreatedOption.SelectedIndex = 1
                            FindItemAndSelect(FolderCreatedCombo, lookupSettings.FolderCreatedDate)
                    End Select

                    Select Case lookupSettings.FolderModifiedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.None
                            FolderModifiedCheck.Checked = False
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            FolderModifiedOption.SelectedIndex = 0
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            FolderModifiedOption.SelectedIndex = 1
                            FindItemAndSelect(FolderModifiedCombo, lookupSettings.FolderModifiedDate)
                    End Select

                    ' for file Created
                    Select Case lookupSettings.FileCreatedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.None
                            FileCreatedCheck.Checked = False
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            FileCreatedOption.SelectedIndex = 0
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            ' For the restricted task type the option stays at index 0 (current
                            ' date) even when the stored option is CreatedDate. The saved column
                            ' is still selected in the combo.
                            If Not currentSettings.GetTaskType() = Strings2.RestrictedTaskType() Then
                                FileCreatedOption.SelectedIndex = 1
                            End If
                            FindItemAndSelect(FileCreatedCombo, lookupSettings.FileCreatedDate)
                    End Select

                    ' for file Modified
                    Select Case lookupSettings.FileModifiedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.None
                            FileModifiedCheck.Checked = False
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            FileModifiedOption.SelectedIndex = 0
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            FileModifiedOption.SelectedIndex = 1
                            FindItemAndSelect(FileModifiedCombo, lookupSettings.FileModifiedDate)
                    End Select

                    'for Discussion Board Last Updated
                    Select Case lookupSettings.DiscussionBoardLastUpdatedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.None
                            DiscussionCheck.Checked = False
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            DiscussionOption.SelectedIndex = 0
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            DiscussionOption.SelectedIndex = 1
                            FindItemAndSelect(DiscussionCombo, lookupSettings.DiscussionBoardLastUpdatedDate)
                    End Select

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.GetLogSource(), ex.Message)
                End Try

            End If

        Catch ex As Exception
            ' The error is logged rather than rethrown, and the Finally then calls the base Load
            ' whether or not the code above succeeded.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.GetLogSource(), ex.Message)
        Finally
            MyBase.Load()
        End Try

    End Sub

    ''' <summary>
    ''' Checks the rows in a fixed order (folder created, folder modified, file created, file
    ''' modified, discussion) and stops at the first failure, showing its message against that row's
    ''' combo and returning False. A row fails only when its group panel is enabled, its checkbox is
    ''' checked, its option text is the column-value text, and its column combo is visible, enabled
    ''' and has no selection. An exception is logged and the method goes on to return True.
    ''' </summary>
    Public Overrides Function Validate() As Boolean Implements WizardViews.IWizardPage.Validate

        Try
            If FolderGroupPanel.Enabled = True Then
                If FolderCreatedCheck.Checked Then
                    ' The match is on the option's display text, so it depends on
                    ' InitializeControls having added the items from the same Strings2 values.
                    Select Case FolderCreatedOption.Text
                        Case Strings2.ColumnValueText()
                            ' Example: the column value is chosen and the combo is visible and
                            ' enabled, but SelectedItem is Nothing (as when the content table gave
                            ' no columns). The message is shown and False is returned.
                            If FolderCreatedCombo.Visible AndAlso FolderCreatedCombo.Enabled AndAlso FolderCreatedCombo.SelectedItem Is Nothing Then
                                ShowMessage(FolderCreatedCombo, Strings2.FolderCreatedColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
                If FolderModifiedCheck.Checked Then
                    Select Case FolderModifiedOption.Text
                        Case Strings2.ColumnValueText()
                            If FolderModifiedCombo.Visible AndAlso FolderModifiedCombo.Enabled AndAlso FolderModifiedCombo.SelectedItem Is Nothing Then
                                ShowMessage(FolderModifiedCombo, Strings2.FolderModifiedColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            End If

            If FileGroupPanel.Enabled = True Then
                If FileCreatedCheck.Checked Then ' File Created
                    Select Case FileCreatedOption.Text
                        Case Strings2.ColumnValueText()
                            If FileCreatedCombo.Visible AndAlso FileCreatedCombo.Enabled AndAlso FileCreatedCombo.SelectedItem Is Nothing Then
                                ShowMessage(FileCreatedCombo, Strings2.FileCreatedColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
                If FileModifiedCheck.Checked Then ' File modified
                    Select Case FileModifiedOption.Text
                        Case Strings2.ColumnValueText()
                            If FileModifiedCombo.Visible AndAlso FileModifiedCombo.Enabled AndAlso FileModifiedCombo.SelectedItem Is Nothing Then
                                ShowMessage(FileModifiedCombo, Strings2.FileModifiedColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            End If
            If DiscussionGroupPanel.Enabled = True Then
                If DiscussionCheck.Checked Then ' Last updated
                    Select Case DiscussionOption.Text
                        Case Strings2.ColumnValueText()
                            If DiscussionCombo.Visible AndAlso DiscussionCombo.Enabled AndAlso DiscussionCombo.SelectedItem Is Nothing Then
                                ShowMessage(DiscussionCombo, Strings2.DiscussionColumnMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.SettingsLogSource(), ex.Message)
        End Try

        ' Reached when every checked row passed, or when an exception was logged above.
        Return True

    End Function

    ''' <summary>
    ''' Writes the controls back into lookupSettings, so Load must have run first to set that field.
    ''' The import flags are copied straight from the checkboxes; then, while any group panel is
    ''' enabled, each row's option and column are rewritten. Exceptions are logged, and MyBase.Save
    ''' still runs from the Finally.
    ''' </summary>
    Public Overrides Sub Save() Implements WizardViews.IWizardPage.Save
        'Bind the system define settings to the table

        Try
            lookupSettings.ImportFolderCreatedDate = FolderCreatedCheck.Checked
            lookupSettings.ImportFolderModifiedDate = FolderModifiedCheck.Checked
            lookupSettings.ImportFileCreatedDate = FileCreatedCheck.Checked
            lookupSettings.ImportFileModifiedDate = FileModifiedCheck.Checked
            lookupSettings.ImportDiscussionBoardLastUpdatedDate = DiscussionCheck.Checked

            ' Each row is mapped one of three ways. Unchecked gives None with an empty column.
            ' Checked with the current-date text gives CurrentDate with an empty column. Checked
            ' with the column-value text gives CreatedDate with the combo's text, or an empty
            ' column if the combo is hidden. If the option text matches neither string, the row's
            ' option and column keep their previous values.
            If FolderGroupPanel.Enabled Or FileGroupPanel.Enabled Or DiscussionGroupPanel.Enabled Then

                If FolderCreatedCheck.Checked Then
                    ' Sets the flag again inside the branch so that each branch assigns all three
                    ' values of its row.
                    lookupSettings.ImportFolderCreatedDate = True
                    Select Case FolderCreatedOption.Text
                        Case Strings2.CurrentDateText()
                            lookupSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            lookupSettings.FolderCreatedDate = ""
                        Case Strings2.ColumnValueText()
                            ' The column-value choice is stored as CreatedDate for every row,
                            ' including the modified and discussion dates. Load maps CreatedDate
                            ' back to option index 1.
                            lookupSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            If FolderCreatedCombo.Visible Then
                                ' Stores the combo's display text, which is the column name that
                                ' Load later looks up again through FindItemAndSelect.
                                lookupSettings.FolderCreatedDate = FolderCreatedCombo.Text
                            Else
                                lookupSettings.FolderCreatedDate = ""
                            End If
                    End Select
                Else
                    lookupSettings.ImportFolderCreatedDate = False
                    lookupSettings.FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.None
                    lookupSettings.FolderCreatedDate = ""
                End If

                If FolderModifiedCheck.Checked Then
                    lookupSettings.ImportFolderModifiedDate = True
                    Select Case FolderModifiedOption.Text
                        Case Strings2.CurrentDateText()
                            lookupSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            lookupSettings.FolderModifiedDate = ""
                        Case Strings2.ColumnValueText()
                            lookupSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            If FolderModifiedCombo.Visible Then
                                lookupSettings.FolderModifiedDate = FolderModifiedCombo.Text
                            Else
                                lookupSettings.FolderModifiedDate = ""
                            End If
                    End Select
                Else
                    lookupSettings.ImportFolderModifiedDate = False
                    lookupSettings.FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.None
                    lookupSettings.FolderModifiedDate = ""
                End If

                If FileCreatedCheck.Checked Then
                    lookupSettings.ImportFileCreatedDate = True
                    Select Case FileCreatedOption.Text
                        Case Strings2.CurrentDateText()
                            lookupSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            lookupSettings.FileCreatedDate = ""
                        Case Strings2.ColumnValueText()
                            lookupSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            If FileCreatedCombo.Visible Then
                                lookupSettings.FileCreatedDate = FileCreatedCombo.Text
                            Else
                                lookupSettings.FileCreatedDate = ""
                            End If
                    End Select
                Else
                    lookupSettings.ImportFileCreatedDate = False
                    lookupSettings.FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.None
                    lookupSettings.FileCreatedDate = ""
                End If

                If FileModifiedCheck.Checked Then
                    lookupSettings.ImportFileModifiedDate = True
                    Select Case FileModifiedOption.Text
                        Case Strings2.CurrentDateText()
                            lookupSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            lookupSettings.FileModifiedDate = ""
                        Case Strings2.ColumnValueText()
                            lookupSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            If FileModifiedCombo.Visible Then
                                lookupSettings.FileModifiedDate = FileModifiedCombo.Text
                            Else
                                lookupSettings.FileModifiedDate = ""
                            End If
                    End Select
                Else
                    lookupSettings.ImportFileModifiedDate = False
                    lookupSettings.FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.None
                    lookupSettings.FileModifiedDate = ""
                End If

                If DiscussionCheck.Checked Then
                    lookupSettings.ImportDiscussionBoardLastUpdatedDate = True
                    Select Case DiscussionOption.Text
                        Case Strings2.CurrentDateText()
                            lookupSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CurrentDate
                            lookupSettings.DiscussionBoardLastUpdatedDate = ""
                        Case Strings2.ColumnValueText()
                            lookupSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.CreatedDate
                            If DiscussionCombo.Visible Then
                                lookupSettings.DiscussionBoardLastUpdatedDate = DiscussionCombo.Text
                            Else
                                lookupSettings.DiscussionBoardLastUpdatedDate = ""
                            End If
                    End Select
                Else
                    lookupSettings.ImportDiscussionBoardLastUpdatedDate = False
                    lookupSettings.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.None
                    lookupSettings.DiscussionBoardLastUpdatedDate = ""
                End If
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.PageName(), Strings2.SettingsLogSource(), ex.Message)
        Finally
            MyBase.Save()
        End Try

    End Sub

    ''' <summary>
    ''' Each option combo is enabled exactly when its checkbox is checked. Changing Enabled raises
    ''' the EnabledChanged handlers below, which then enable or disable the row's label and panel.
    ''' </summary>
    Private Sub enableComboBox()
        FolderCreatedOption.Enabled = FolderCreatedCheck.Checked
        FolderModifiedOption.Enabled = FolderModifiedCheck.Checked
        FileCreatedOption.Enabled = FileCreatedCheck.Checked
        FileModifiedOption.Enabled = FileModifiedCheck.Checked
        DiscussionOption.Enabled = DiscussionCheck.Checked

    End Sub

    ''' <summary>
    ''' Refreshes both created-date rows, folder first and then file, whichever of their option
    ''' combos raised the event. Current date disables the row's panel and label. Column value
    ''' enables them only if the option combo itself is enabled, sets the field label, shows the
    ''' column combo and hides the text box. A row with no selected item is left as it is.
    ''' </summary>
    Private Sub enableComboBoxFile()

        ' Captured before the Select, so a column-value row stays disabled while its checkbox is
        ' unchecked.
        Dim enabled As Boolean = FolderCreatedOption.Enabled
        Dim selval As String

        If Not FolderCreatedOption.SelectedItem Is Nothing Then
            selval = CStr(FolderCreatedOption.SelectedItem)
            Select Case selval
                Case Strings2.CurrentDateText()
                    FolderCreatedPanel.Enabled = False
                    FolderCreatedLabel.Enabled = False

                Case Strings2.ColumnValueText()
                    FolderCreatedPanel.Enabled = enabled
                    FolderCreatedLabel.Enabled = enabled
                    FolderCreatedLabel.Text = Strings2.FieldLabel()
                    FolderCreatedCombo.Visible = True
                    FolderCreatedText.Visible = False

            End Select
        End If

        ' Reused for the file-created row, and selval is reassigned the same way.
        enabled = FileCreatedOption.Enabled
        If Not FileCreatedOption.SelectedItem Is Nothing Then
            selval = CStr(FileCreatedOption.SelectedItem)
            Select Case selval
                Case Strings2.CurrentDateText()
                    FileCreatedPanel.Enabled = False
                    FileCreatedLabel.Enabled = False

                Case Strings2.ColumnValueText()
                    FileCreatedPanel.Enabled = enabled
                    FileCreatedLabel.Enabled = enabled
                    FileCreatedLabel.Text = Strings2.FieldLabel()
                    FileCreatedCombo.Visible = True
                    FileCreatedText.Visible = False

            End Select
        End If
    End Sub


    ''' <summary>
    ''' Applies the same rules as enableComboBoxFile to the folder-modified and file-modified rows,
    ''' in that order.
    ''' </summary>
    Private Sub enableComboBox1()

        Dim enabled As Boolean = FolderModifiedOption.Enabled
        Dim selval As String

        If Not FolderModifiedOption.SelectedItem Is Nothing Then
            selval = CStr(FolderModifiedOption.SelectedItem)
            Select Case selval
                Case Strings2.CurrentDateText()
                    FolderModifiedPanel.Enabled = False
                    FolderModifiedLabel.Enabled = False

                Case Strings2.ColumnValueText()
                    FolderModifiedPanel.Enabled = enabled
                    FolderModifiedLabel.Enabled = enabled
                    FolderModifiedLabel.Text = Strings2.FieldLabel()
                    FolderModifiedCombo.Visible = True
                    FolderModifiedText.Visible = False

            End Select
        End If


        enabled = FileModifiedOption.Enabled

        If Not FileModifiedOption.SelectedItem Is Nothing Then
            selval = CStr(FileModifiedOption.SelectedItem)
            Select Case selval
                Case Strings2.CurrentDateText()
                    FileModifiedPanel.Enabled = False
                    FileModifiedLabel.Enabled = False

                Case Strings2.ColumnValueText()
                    FileModifiedPanel.Enabled = enabled
                    FileModifiedLabel.Enabled = enabled
                    FileModifiedLabel.Text = Strings2.FieldLabel()
                    FileModifiedCombo.Visible = True
                    FileModifiedText.Visible = False

            End Select
        End If


    End Sub

    ''' <summary>
    ''' Applies the same rules to the discussion row alone, using the discussion-specific field
    ''' label.
    ''' </summary>
    Private Sub enableComboBox2()

        Dim enabled As Boolean = DiscussionOption.Enabled
        Dim selval As String

        If Not DiscussionOption.SelectedItem Is Nothing Then
            selval = CStr(DiscussionOption.SelectedItem)
            Select Case selval
                Case Strings2.CurrentDateText()
                    DiscussionPanel.Enabled = False
                    DiscussionLabel.Enabled = False

                Case Strings2.ColumnValueText()
                    DiscussionPanel.Enabled = enabled
                    DiscussionLabel.Enabled = enabled
                    DiscussionLabel.Text = Strings2.DiscussionFieldLabel()
                    DiscussionText.Visible = False
                    DiscussionCombo.Visible = True

            End Select
        End If


    End Sub

    'Check Changes
    Private Sub OptionCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderModifiedCheck.CheckedChanged, FolderCreatedCheck.CheckedChanged, FileModifiedCheck.CheckedChanged, FileCreatedCheck.CheckedChanged, DiscussionCheck.CheckedChanged

        ' Any checkbox change re-syncs all five option combos, not only the one that was clicked.
        ' The page is then flagged as changed through IsDirty and NotifyDirty.
        enableComboBox()
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Runs when enableComboBox toggles the option combo. The label and panel are enabled only if
    ''' the option combo is enabled and its selected item is not the current-date text. For example,
    ''' checked with column value gives enabled; unchecked gives disabled whatever the selection.
    ''' </summary>
    Private Sub FolderCreatedOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderCreatedOption.EnabledChanged

        Dim enabled As Boolean = FolderCreatedOption.Enabled And FolderCreatedOption.SelectedItem <> Strings2.CurrentDateText()
        FolderCreatedLabel.Enabled = enabled
        FolderCreatedPanel.Enabled = enabled
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Applies the same rule as the folder-created handler, for the file-created row.
    ''' </summary>
    Private Sub FileCreatedOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCreatedOption.EnabledChanged

        Dim enabled As Boolean = FileCreatedOption.Enabled And FileCreatedOption.SelectedItem <> Strings2.CurrentDateText()
        FileCreatedLabel.Enabled = enabled
        FileCreatedPanel.Enabled = enabled
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Applies the same rule for the discussion row.
    ''' </summary>
    Private Sub DiscussionOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscussionOption.EnabledChanged

        Dim enabled As Boolean = DiscussionOption.Enabled And DiscussionOption.SelectedItem <> Strings2.CurrentDateText()
        DiscussionLabel.Enabled = enabled
        DiscussionPanel.Enabled = enabled
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Refreshes the discussion row's controls and marks the page dirty. This also happens when
    ''' Load changes SelectedIndex.
    ''' </summary>
    Private Sub DiscussionOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscussionOption.SelectedIndexChanged

        enableComboBox2()
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Both created-date option combos route to enableComboBoxFile, which refreshes the
    ''' folder-created and file-created rows together.
    ''' </summary>
    Private Sub FolderCreatedOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderCreatedOption.SelectedIndexChanged

        enableComboBoxFile()
        IsDirty = True
        NotifyDirty()

    End Sub

    Private Sub FileCreatedOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCreatedOption.SelectedIndexChanged

        enableComboBoxFile()
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Applies the same rule for the folder-modified row.
    ''' </summary>
    Private Sub FolderModifiedOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderModifiedOption.EnabledChanged

        Dim enabled As Boolean = FolderModifiedOption.Enabled And FolderModifiedOption.SelectedItem <> Strings2.CurrentDateText()
        FolderModifiedLabel.Enabled = enabled
        FolderModifiedPanel.Enabled = enabled
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Applies the same rule for the file-modified row.
    ''' </summary>
    Private Sub FileModifiedOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileModifiedOption.EnabledChanged

        Dim enabled As Boolean = FileModifiedOption.Enabled And FileModifiedOption.SelectedItem <> Strings2.CurrentDateText()
        FileModifiedLabel.Enabled = enabled
        FileModifiedPanel.Enabled = enabled
        IsDirty = True
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Both modified-date option combos share enableComboBox1, which refreshes both modified rows.
    ''' </summary>
    Private Sub FolderModifiedOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderModifiedOption.SelectedIndexChanged

        enableComboBox1()
        IsDirty = True
        NotifyDirty()

    End Sub

    Private Sub FileModifiedOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileModifiedOption.SelectedIndexChanged

        enableComboBox1()
        IsDirty = True
        NotifyDirty()

    End Sub

    Private Sub GeneralCondition_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderCreatedText.TextChanged, FolderModifiedText.TextChanged, FileCreatedText.TextChanged, FileModifiedText.TextChanged, DiscussionText.TextChanged

        'set the dirty flag to true 
        'to indicate there is a change in the value
        IsDirty = True
        ' Edits in the date text boxes only mark the page dirty. Save reads the column combos, not
        ' these boxes.
        NotifyDirty()

    End Sub

    Private Sub GeneralCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderCreatedCombo.SelectedIndexChanged, FolderModifiedCombo.SelectedIndexChanged, FileCreatedCombo.SelectedIndexChanged, FileModifiedCombo.SelectedIndexChanged, DiscussionCombo.SelectedIndexChanged

        'set the dirty flag to true 
        'to indicate there is a change in the value
        IsDirty = True
        ' Fires for user choices and also for selections made in code by SelectDateItem and
        ' FindItemAndSelect, so a Load that binds columns can leave the page marked dirty.
        NotifyDirty()

    End Sub

    ''' <summary>
    ''' Gives every option combo exactly two items: the current-date text at index 0 and the
    ''' column-value text at index 1. Load's SelectedIndex values and the text matches in Save and
    ''' Validate depend on this order.
    ''' </summary>
    Private Sub InitializeControls()

        Dim modeValue As String

        modeValue = currentSettings.GetTaskType()

        'Bind the system define settings
        FolderCreatedOption.Items.Clear()
        FolderCreatedOption.Items.Add(Strings2.CurrentDateText())
        FolderCreatedOption.Items.Add(Strings2.ColumnValueText())

        FolderModifiedOption.Items.Clear()
        FolderModifiedOption.Items.Add(Strings2.CurrentDateText())
        FolderModifiedOption.Items.Add(Strings2.ColumnValueText())

        FileCreatedOption.Items.Clear()
        FileCreatedOption.Items.Add(Strings2.CurrentDateText())
        FileCreatedOption.Items.Add(Strings2.ColumnValueText())

        FileModifiedOption.Items.Clear()
        FileModifiedOption.Items.Add(Strings2.CurrentDateText())
        FileModifiedOption.Items.Add(Strings2.ColumnValueText())

        DiscussionOption.Items.Clear()
        DiscussionOption.Items.Add(Strings2.CurrentDateText())
        DiscussionOption.Items.Add(Strings2.ColumnValueText())

    End Sub

    ''' <summary>
    ''' Empties all five column combos together so that FillComboItems can rebuild them in step.
    ''' </summary>
    Private Sub ClearContentCombos()

        FolderCreatedCombo.Items.Clear()
        FolderModifiedCombo.Items.Clear()
        FileCreatedCombo.Items.Clear()
        FileModifiedCombo.Items.Clear()
        DiscussionCombo.Items.Clear()

    End Sub

    Private Sub FillComboItems(ByVal item As String)

        FolderCreatedCombo.Items.Add(item)
        FolderModifiedCombo.Items.Add(item)
        FileCreatedCombo.Items.Add(item)
        FileModifiedCombo.Items.Add(item)
        DiscussionCombo.Items.Add(item)

    End Sub

    ''' <summary>
    ''' Picks a default column in each combo by exact name, falling back to the first column. The
    ''' created and modified searches run on the folder combos, and the index found is reused for
    ''' the matching file combos. This works only because FillComboItems gives every combo the same
    ''' items. Example: columns A, B and C with the default created name matching B give index 1 in
    ''' both created combos; no match gives index 0.
    ''' </summary>
    Private Sub SelectDateItem()

        Dim defaultIndex As Integer = 0
        'Take the first item when the default column is not found

        If FolderCreatedCombo.Items.Count > 0 Then
            ' FindStringExact is not case-sensitive and returns -1 when nothing matches, which is
            ' why the index is reset to 0.
            defaultIndex = FolderCreatedCombo.FindStringExact(Strings2.DefaultCreatedColumn())
            If defaultIndex < 0 Then
                defaultIndex = 0
            End If
            FolderCreatedCombo.SelectedIndex = defaultIndex
            FileCreatedCombo.SelectedIndex = defaultIndex

            defaultIndex = FolderModifiedCombo.FindStringExact(Strings2.DefaultModifiedColumn())
            If defaultIndex < 0 Then
                defaultIndex = 0
            End If
            FolderModifiedCombo.SelectedIndex = defaultIndex
            FileModifiedCombo.SelectedIndex = defaultIndex

            defaultIndex = DiscussionCombo.FindStringExact(Strings2.DefaultDiscussionColumn())
            If defaultIndex < 0 Then
                defaultIndex = 0
            End If
            DiscussionCombo.SelectedIndex = defaultIndex

        End If

    End Sub

    ''' <summary>
    ''' Selects the item whose text exactly matches citem, or the first item if nothing matches. The
    ''' Count check leaves an empty combo untouched, because setting SelectedIndex to 0 on an empty
    ''' combo would throw. For example, when no metadata file was bound, a saved column name is
    ''' simply not shown.
    ''' </summary>
    Private Sub FindItemAndSelect(ByVal cCombo As ComboBox, ByVal citem As String)

        Try
            Dim defaultIndex As Integer = cCombo.FindStringExact(citem)
            If defaultIndex < 0 Then
                defaultIndex = 0
            End If

            If cCombo.Items.Count > 0 Then
                cCombo.SelectedIndex = defaultIndex
            End If

        Catch ex As Exception
            ' Any error from the search or the selection is logged, and Load carries on with the
            ' next row.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.HelperName(), Strings2.FindLogSource(), ex.Message)
        End Try

    End Sub

End Class
End Namespace
