' Provides a wizard page where the user decides, for folder created and modified dates, file
' created and modified dates and the discussion board last-updated date, whether each is imported
' and whether its value comes from the crawled date or from a named column of the lookup content
' table. Load reads the wizard context's task settings into the check boxes, mode combos and
' column combos. Validate keeps the wizard on the page when a column-based date has no column
' picked, and Save writes the control state back into the task's metadata settings. Event handlers
' keep each mode combo, label and value panel enabled in step with its check box and mark the page
' dirty on every edit. Load selects modes by index 0 and 1, so it depends on InitializeControls
' listing the crawled-date option first and the column option second.
Namespace App.Export.Ui
#Region "DateOptionsPage Class"
    ''' <summary>
    ''' DateOptionsPage - Date Options Wizard Page
    ''' </summary>
    Partial Friend Class DateOptionsPage
        Implements WizardFramework.IWizardPage

        ''' <summary>
        ''' DateOptionsPage Constructor
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
            ' The base page keeps the name. The settings passed here are cached, but Load later
            ' replaces them with the ones held by the wizard context.
            MyBase.New(name)
            Me._taskSettings = taskSettings
            ' Caches the metadata object of the constructor's settings. Load overwrites this
            ' reference, and Save writes into whichever object Load left here.
            Me._taskMetadata = Me._taskSettings.Metadata
            InitializeComponent()
            ' Runs after InitializeComponent because it fills combos that the designer code
            ' creates. The item order it sets is what Load's SelectedIndex values of 0 and 1 rely
            ' on.
            Me.InitializeControls()
        End Sub


        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardPage.SupportsCancel
            Get
                Return True
            End Get
        End Property
        ' End property

        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardPage.SupportsFinish
            Get
                ' Finish is offered only when the navigator reports an empty next view name, so it
                ' is available only on the last page of the sequence.
                Return (Me.Navigator.NextViewName = String.Empty)
            End Get
        End Property
        ' End property

        Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardPage.SupportsBack
            Get
                ' Back is available whenever the navigator has a previous view name, using the
                ' same empty-string test as Next and Finish.
                Return (Me.Navigator.PreviousViewName <> String.Empty)
            End Get
        End Property
        ' End property 

        Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardPage.SupportsNext
            Get
                ' Next and Finish exclude each other: for any next view name, exactly one of them
                ' is true.
                Return (Me.Navigator.NextViewName <> String.Empty)
            End Get
        End Property
        ' End property 

        Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardPage.ValidateOnBack
            Get
                ' Going back skips Validate, so a column-based date with no column chosen does not
                ' stop the user from returning to the previous page.
                Return False
            End Get
        End Property
        ' End property 

        ''' <summary>
        ''' Load DateOptionsPage
        ''' </summary>
        Public Overrides Sub Load()
            ' The outer Try makes sure MyBase.Load still runs in Finally even if the navigator
            ' cast or the settings lookups fail. Failures are only logged.
            Try
                ' The wizard context's settings replace those given to the constructor, so the
                ' lookup, metadata and task type below all come from the current wizard run. A
                ' navigator of another type throws here and skips the rest of the method.
                Me._taskSettings = CType(Me.Navigator, Global.ReferenceSelection.ExportWizardContext).TaskSettings
                Me._lookup = Me._taskSettings.Lookup
                Me._taskMetadata = Me._taskSettings.Metadata
                ' For the metadata task type the flag is recorded and copied into the three
                ' panels. Both branches leave the folder, file and discussion panels enabled.
                If (Me._taskSettings.Type = ResourceStrings.MetadataTaskType) Then
                    Me._metadataEnabled = True
                    Me.FolderPanel.Enabled = Me._metadataEnabled
                    Me.FilePanel.Enabled = Me._metadataEnabled
                    Me.DiscussionPanel.Enabled = Me._metadataEnabled
                Else
                    Me.FolderPanel.Enabled = True
                    Me.FilePanel.Enabled = True
                    Me.DiscussionPanel.Enabled = True
                End If

                ' Check boxes take the stored import flags first. Changing Checked raises
                ' OnDateCheckChanged, which enables or disables the matching mode combo and marks
                ' the page dirty.
                Me.FolderCreatedCheck.Checked = Me._taskMetadata.ImportFolderCreatedDate
                ' Each mode combo is reset to index 0, the crawled-date option, as a default; the
                ' Select Case blocks below move it to index 1 when the stored option is Manual.
                ' Setting the index raises SelectedIndexChanged, which refreshes the row's label
                ' and value panel.
                Me.FolderCreatedCombo.SelectedIndex = 0
                Me.FolderModifiedCheck.Checked = Me._taskMetadata.ImportFolderModifiedDate
                Me.FolderModifiedCombo.SelectedIndex = 0
                Me.FileCreatedCheck.Checked = Me._taskMetadata.ImportFileCreatedDate
                Me.FileCreatedCombo.SelectedIndex = 0
                Me.FileModifiedCheck.Checked = Me._taskMetadata.ImportFileModifiedDate
                Me.FileModifiedCombo.SelectedIndex = 0
                Me.DiscussionCheck.Checked = Me._taskMetadata.ImportDiscussionBoardLastUpdatedDate
                Me.DiscussionCombo.SelectedIndex = 0

                ' Column lists and stored options are applied only when at least one of the three
                ' panels is enabled.
                If (Me.FilePanel.Enabled Or Me.FolderPanel.Enabled Or Me.DiscussionPanel.Enabled) Then
                    ' Errors from the column and option steps are caught here so the outer Finally
                    ' still runs. An exception leaves the later date rows at the defaults set
                    ' above.
                    Try
                        ' The content table comes from the settings' lookup, the same object
                        ' cached in _lookup, and may be Nothing.
                        Dim dataTable As DataTable = Me._taskSettings.Lookup.ContentTable
                        ' Clearing first keeps column names from an earlier Load from being listed
                        ' twice when the page is shown again.
                        Me.ClearColumnCombos()
                        ' Columns are listed only when a metadata file name is set and its table
                        ' exists. Otherwise the value combos stay empty, and SelectColumn below
                        ' leaves them without a selection.
                        If (Me._lookup.MetadataFile <> String.Empty AndAlso Not (dataTable Is Nothing)) Then
                            For Each column As DataColumn In dataTable.Columns
                                Me.AddColumn(column.ColumnName)
                            Next
                            ' Defaults are picked after all columns are added, so the stored
                            ' Manual columns selected further down override them.
                            Me.SelectDefaultColumns()
                        End If

                        ' Each stored option drives one row: None unchecks the date, FromCrawling
                        ' keeps index 0, and Manual picks index 1 plus the saved column. An option
                        ' outside these three leaves the defaults set above.
                        Select Case Me._taskMetadata.FolderCreatedDateOptions
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                                Me.FolderCreatedCheck.Checked = False
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me.FolderCreatedCombo.SelectedIndex = 0
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                Me.FolderCreatedCombo.SelectedIndex = 1
                                ' Looks up the saved column name in the value combo; if the name
                                ' is no longer in the table, the first column is selected instead.
                                Me.SelectColumn(Me.FolderCreatedValueCombo, Me._taskMetadata.FolderCreatedDate)
                                Exit Select
                        End Select

                        Select Case Me._taskMetadata.FolderModifiedDateOptions
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                                Me.FolderModifiedCheck.Checked = False
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me.FolderModifiedCombo.SelectedIndex = 0
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                Me.FolderModifiedCombo.SelectedIndex = 1
                                Me.SelectColumn(Me.FolderModifiedValueCombo, Me._taskMetadata.FolderModifiedDate)
                                Exit Select
                        End Select

                        Select Case Me._taskMetadata.FileCreatedDateOptions
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                                Me.FileCreatedCheck.Checked = False
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me.FileCreatedCombo.SelectedIndex = 0
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                ' For the restricted task type the mode combo stays on the
                                ' crawled-date option even when Manual is stored, though the saved
                                ' column is still selected in the value combo.
                                If Not (Me._taskSettings.Type = ResourceStrings.RestrictedTaskType) Then
                                    Me.FileCreatedCombo.SelectedIndex = 1
                                End If
                                Me.SelectColumn(Me.FileCreatedValueCombo, Me._taskMetadata.FileCreatedDate)
                                Exit Select
                        End Select

                        Select Case Me._taskMetadata.FileModifiedDateOptions
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                                Me.FileModifiedCheck.Checked = False
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me.FileModifiedCombo.SelectedIndex = 0
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                Me.FileModifiedCombo.SelectedIndex = 1
                                Me.SelectColumn(Me.FileModifiedValueCombo, Me._taskMetadata.FileModifiedDate)
                                Exit Select
                        End Select

                        Select Case Me._taskMetadata.DiscussionBoardLastUpdatedDateOptions
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                                Me.DiscussionCheck.Checked = False
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me.DiscussionCombo.SelectedIndex = 0
                                Exit Select
                            Case Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                Me.DiscussionCombo.SelectedIndex = 1
                                Me.SelectColumn(Me.DiscussionValueCombo, Me._taskMetadata.DiscussionBoardLastUpdatedDate)
                                Exit Select
                        End Select

                    Catch exception As Exception
                        ' Logged under the Load method name and not rethrown, so the page shows
                        ' whatever state was reached before the error.
                        Global.ApplicationServices.AppHost.Instance().WriteToLog(ResourceStrings.PageName, ResourceStrings.LoadMethodName, exception.Message)
                    End Try
                End If
            Catch exception2 As Exception
                Global.ApplicationServices.AppHost.Instance().WriteToLog(ResourceStrings.PageName, ResourceStrings.LoadMethodName, exception2.Message)
            Finally
                ' Runs after success or after a logged failure, so the base wizard page always
                ' completes its own load.
                MyBase.Load()
            End Try
        End Sub
        ' End method 

        ''' <summary>
        ''' Validate DateOptionsPage
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            ' Checks each enabled, checked date row whose mode is the metadata column option. The
            ' crawled-date option never needs a column.
            Try
                If (Me.FolderPanel.Enabled) Then
                    If (Me.FolderCreatedCheck.Checked) Then
                        ' The mode is matched by its displayed text against the resource string,
                        ' so this relies on the item text added in InitializeControls.
                        Select Case Me.FolderCreatedCombo.Text
                            Case ResourceStrings.MetadataColumnOption
                                ' Only a value combo that is both visible and enabled must have a
                                ' selection, so a row whose combo is hidden or greyed out passes.
                                If (Me.FolderCreatedValueCombo.Visible AndAlso Me.FolderCreatedValueCombo.Enabled) Then
                                    If (Me.FolderCreatedValueCombo.SelectedItem Is Nothing) Then
                                        ' The message box is owned by the empty combo, and
                                        ' returning False keeps the wizard on this page. Example:
                                        ' folder created is checked and column mode is chosen, but
                                        ' the column list is empty because no metadata file was
                                        ' loaded. SelectedItem is then Nothing, and validation
                                        ' stops here.
                                        MessageBox.Show(DirectCast(Me.FolderCreatedValueCombo, Control), ResourceStrings.FolderCreatedColumnRequired, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        Return False
                                    End If
                                End If
                                Exit Select
                        End Select
                    End If

                    If (Me.FolderModifiedCheck.Checked) Then
                        Select Case Me.FolderModifiedCombo.Text
                            Case ResourceStrings.MetadataColumnOption
                                If (Me.FolderModifiedValueCombo.Visible AndAlso Me.FolderModifiedValueCombo.Enabled) Then
                                    If (Me.FolderModifiedValueCombo.SelectedItem Is Nothing) Then
                                        MessageBox.Show(DirectCast(Me.FolderModifiedValueCombo, Control), ResourceStrings.FolderModifiedColumnRequired, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        Return False
                                    End If
                                End If
                                Exit Select
                        End Select
                    End If
                End If

                If (Me.FilePanel.Enabled) Then
                    If (Me.FileCreatedCheck.Checked) Then
                        Select Case Me.FileCreatedCombo.Text
                            Case ResourceStrings.MetadataColumnOption
                                If (Me.FileCreatedValueCombo.Visible AndAlso Me.FileCreatedValueCombo.Enabled) Then
                                    If (Me.FileCreatedValueCombo.SelectedItem Is Nothing) Then
                                        MessageBox.Show(DirectCast(Me.FileCreatedValueCombo, Control), ResourceStrings.FileCreatedColumnRequired, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        Return False
                                    End If
                                End If
                                Exit Select
                        End Select
                    End If

                    If (Me.FileModifiedCheck.Checked) Then
                        Select Case Me.FileModifiedCombo.Text
                            Case ResourceStrings.MetadataColumnOption
                                If (Me.FileModifiedValueCombo.Visible AndAlso Me.FileModifiedValueCombo.Enabled) Then
                                    If (Me.FileModifiedValueCombo.SelectedItem Is Nothing) Then
                                        MessageBox.Show(DirectCast(Me.FileModifiedValueCombo, Control), ResourceStrings.FileModifiedColumnRequired, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        Return False
                                    End If
                                End If
                                Exit Select
                        End Select
                    End If
                End If

                ' The discussion row folds the panel and check tests into one condition and
                ' applies the same column rule as the folder and file rows.
                If (Me.DiscussionPanel.Enabled AndAlso Me.DiscussionCheck.Checked) Then
                    Select Case Me.DiscussionCombo.Text
                        Case ResourceStrings.MetadataColumnOption
                            If (Me.DiscussionValueCombo.Visible AndAlso Me.DiscussionValueCombo.Enabled) Then
                                If (Me.DiscussionValueCombo.SelectedItem Is Nothing) Then
                                    MessageBox.Show(DirectCast(Me.DiscussionValueCombo, Control), ResourceStrings.DiscussionColumnRequired, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Return False
                                End If
                            End If
                            Exit Select
                    End Select
                End If

            Catch exception As Exception
                ' An unexpected error is logged under the apply method name and validation then
                ' falls through to success, so an exception never blocks navigation.
                Global.ApplicationServices.AppHost.Instance().WriteToLog(ResourceStrings.PageName, ResourceStrings.ApplyMethodName, exception.Message)
            End Try
            ' Reached only when no row failed. The first failing row returns early, so at most one
            ' message is shown per call.
            Return True
        End Function
        ' End method 

        ''' <summary>
        ''' Save DateOptionsPage
        ''' </summary>
        Public Overrides Sub Save()
            Try
                ' All five import flags are copied from the check boxes first, so they are saved
                ' even when every panel is disabled and the block below is skipped.
                Me._taskMetadata.ImportFolderCreatedDate = Me.FolderCreatedCheck.Checked
                Me._taskMetadata.ImportFolderModifiedDate = Me.FolderModifiedCheck.Checked
                Me._taskMetadata.ImportFileCreatedDate = Me.FileCreatedCheck.Checked
                Me._taskMetadata.ImportFileModifiedDate = Me.FileModifiedCheck.Checked
                Me._taskMetadata.ImportDiscussionBoardLastUpdatedDate = Me.DiscussionCheck.Checked

                ' Options and column names are rewritten only when some panel is enabled. Inside
                ' the block, all five rows are written whichever panel is enabled.
                If (Me.FolderPanel.Enabled Or Me.FilePanel.Enabled Or Me.DiscussionPanel.Enabled) Then

                    ' A checked row sets the import flag again and chooses the option from the
                    ' mode combo's text. Text matching neither resource string leaves the stored
                    ' option and column unchanged.
                    If (Me.FolderCreatedCheck.Checked) Then
                        Me._taskMetadata.ImportFolderCreatedDate = True
                        Select Case Me.FolderCreatedCombo.Text
                            Case ResourceStrings.CrawledDateOption
                                Me._taskMetadata.FolderCreatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                ' A crawled date needs no column, so the stored column name is
                                ' cleared to an empty string.
                                Me._taskMetadata.FolderCreatedDate = ""
                                Exit Select
                            Case ResourceStrings.MetadataColumnOption
                                Me._taskMetadata.FolderCreatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                ' The column name is taken from the combo's text only while the
                                ' combo is shown; otherwise Manual is stored with an empty column.
                                ' Example: column mode with the combo showing a column name saves
                                ' Manual and that name.
                                If (Me.FolderCreatedValueCombo.Visible) Then
                                    Me._taskMetadata.FolderCreatedDate = Me.FolderCreatedValueCombo.Text
                                Else
                                    Me._taskMetadata.FolderCreatedDate = ""
                                End If
                                Exit Select
                        End Select
                    Else
                        ' An unchecked row resets to None with an empty column, the same state
                        ' that Load turns back into an unchecked box.
                        Me._taskMetadata.ImportFolderCreatedDate = False
                        Me._taskMetadata.FolderCreatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                        Me._taskMetadata.FolderCreatedDate = ""
                    End If

                    If (Me.FolderModifiedCheck.Checked) Then
                        Me._taskMetadata.ImportFolderModifiedDate = True
                        Select Case Me.FolderModifiedCombo.Text
                            Case ResourceStrings.CrawledDateOption
                                Me._taskMetadata.FolderModifiedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me._taskMetadata.FolderModifiedDate = ""
                                Exit Select
                            Case ResourceStrings.MetadataColumnOption
                                Me._taskMetadata.FolderModifiedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                If (Me.FolderModifiedValueCombo.Visible) Then
                                    Me._taskMetadata.FolderModifiedDate = Me.FolderModifiedValueCombo.Text
                                Else
                                    Me._taskMetadata.FolderModifiedDate = ""
                                End If
                                Exit Select
                        End Select
                    Else
                        Me._taskMetadata.ImportFolderModifiedDate = False
                        Me._taskMetadata.FolderModifiedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                        Me._taskMetadata.FolderModifiedDate = ""
                    End If

                    ' The file and discussion rows follow the same pattern as the folder rows. The
                    ' restricted task type is not consulted here, so whatever the file created
                    ' combo shows is what gets saved.
                    If (Me.FileCreatedCheck.Checked) Then
                        Me._taskMetadata.ImportFileCreatedDate = True
                        Select Case Me.FileCreatedCombo.Text
                            Case ResourceStrings.CrawledDateOption
                                Me._taskMetadata.FileCreatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me._taskMetadata.FileCreatedDate = ""
                                Exit Select
                            Case ResourceStrings.MetadataColumnOption
                                Me._taskMetadata.FileCreatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                If (Me.FileCreatedValueCombo.Visible) Then
                                    Me._taskMetadata.FileCreatedDate = Me.FileCreatedValueCombo.Text
                                Else
                                    Me._taskMetadata.FileCreatedDate = ""
                                End If
                                Exit Select
                        End Select
                    Else
                        Me._taskMetadata.ImportFileCreatedDate = False
                        Me._taskMetadata.FileCreatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                        Me._taskMetadata.FileCreatedDate = ""
                    End If
                    If (Me.FileModifiedCheck.Checked) Then
                        Me._taskMetadata.ImportFileModifiedDate = True

                        Select Case Me.FileModifiedCombo.Text
                            Case ResourceStrings.CrawledDateOption
                                Me._taskMetadata.FileModifiedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me._taskMetadata.FileModifiedDate = ""
                                Exit Select
                            Case ResourceStrings.MetadataColumnOption
                                Me._taskMetadata.FileModifiedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                If (Me.FileModifiedValueCombo.Visible) Then
                                    Me._taskMetadata.FileModifiedDate = Me.FileModifiedValueCombo.Text
                                Else
                                    Me._taskMetadata.FileModifiedDate = ""
                                End If
                                Exit Select
                        End Select
                    Else
                        Me._taskMetadata.ImportFileModifiedDate = False
                        Me._taskMetadata.FileModifiedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                        Me._taskMetadata.FileModifiedDate = ""
                    End If

                    If (Me.DiscussionCheck.Checked) Then
                        Me._taskMetadata.ImportDiscussionBoardLastUpdatedDate = True
                        Select Case Me.DiscussionCombo.Text
                            Case ResourceStrings.CrawledDateOption
                                Me._taskMetadata.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.FromCrawling
                                Me._taskMetadata.DiscussionBoardLastUpdatedDate = ""
                                Exit Select
                            Case ResourceStrings.MetadataColumnOption
                                Me._taskMetadata.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.Manual
                                If (Me.DiscussionValueCombo.Visible) Then
                                    Me._taskMetadata.DiscussionBoardLastUpdatedDate = Me.DiscussionValueCombo.Text
                                Else
                                    Me._taskMetadata.DiscussionBoardLastUpdatedDate = ""
                                End If
                                Exit Select
                        End Select
                    Else
                        Me._taskMetadata.ImportDiscussionBoardLastUpdatedDate = False
                        Me._taskMetadata.DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.Exporting.Model.SystemDateUpdateOptions.None
                        Me._taskMetadata.DiscussionBoardLastUpdatedDate = ""
                    End If
                End If
            Catch ex As Exception
                ' Save errors are only logged. Values written before the failure stay in the
                ' metadata object.
                Global.ApplicationServices.AppHost.Instance().WriteToLog(ResourceStrings.PageName, ResourceStrings.ApplyMethodName, ex.Message)
            Finally
                ' The base save runs whether or not the writes above succeeded.
                MyBase.Save()
            End Try
        End Sub
        ' End method 

#Region "User Defined Functions"
        ''' <summary>
        ''' Ties each mode combo's Enabled state to its check box. Each change raises that combo's
        ''' EnabledChanged handler, which then enables or disables the row's label and value panel.
        ''' </summary>
        Private Sub UpdateComboStates()
            Me.FolderCreatedCombo.Enabled = Me.FolderCreatedCheck.Checked
            Me.FolderModifiedCombo.Enabled = Me.FolderModifiedCheck.Checked
            Me.FileCreatedCombo.Enabled = Me.FileCreatedCheck.Checked
            Me.FileModifiedCombo.Enabled = Me.FileModifiedCheck.Checked
            Me.DiscussionCombo.Enabled = Me.DiscussionCheck.Checked
        End Sub
        ' End method 

        Private Sub UpdateCreatedDateControls()
            ' Refreshes both created-date rows, folder then file, whichever combo changed, which
            ' lets both SelectedIndexChanged handlers share it.
            Dim flag As Boolean = Me.FolderCreatedCombo.Enabled
            ' With no selected mode, the row is left as it is.
            If (Not Me.FolderCreatedCombo.SelectedItem Is Nothing) Then
                Dim folderOption As String = CStr(Me.FolderCreatedCombo.SelectedItem)
                ' The crawled-date mode has no column, so the label and value panel are disabled.
                ' The visibility of the combo and text box is not changed.
                If (folderOption = ResourceStrings.CrawledDateOption) Then
                    Me.FolderCreatedValuePanel.Enabled = False
                    Me.FolderCreatedLabel.Enabled = False
                Else
                    ' The column mode enables the label and panel only if the mode combo itself is
                    ' enabled. It then relabels the row and swaps the text box for the column
                    ' combo that Save and Validate read.
                    If (folderOption = ResourceStrings.MetadataColumnOption) Then
                        Me.FolderCreatedValuePanel.Enabled = flag
                        Me.FolderCreatedLabel.Enabled = flag
                        Me.FolderCreatedLabel.Text = ResourceStrings.ColumnLabelText
                        Me.FolderCreatedValueCombo.Visible = True
                        Me.FolderCreatedValueTextBox.Visible = False
                    End If
                End If
            End If
            ' The same steps for the file created row, using its own combo's enabled state.
            flag = Me.FileCreatedCombo.Enabled
            If (Not Me.FileCreatedCombo.SelectedItem Is Nothing) Then
                Dim fileOption As String = CStr(Me.FileCreatedCombo.SelectedItem)
                If (fileOption = ResourceStrings.CrawledDateOption) Then
                    Me.FileCreatedValuePanel.Enabled = False
                    Me.FileCreatedLabel.Enabled = False
                Else
                    If (fileOption = ResourceStrings.MetadataColumnOption) Then
                        Me.FileCreatedValuePanel.Enabled = flag
                        Me.FileCreatedLabel.Enabled = flag
                        Me.FileCreatedLabel.Text = ResourceStrings.ColumnLabelText
                        Me.FileCreatedValueCombo.Visible = True
                        Me.FileCreatedValueTextBox.Visible = False
                    End If
                End If
            End If
        End Sub
        ' End method 

        Private Sub UpdateModifiedDateControls()
            ' Mirrors UpdateCreatedDateControls for the folder and file modified rows, again
            ' refreshing both rows on every call.
            Dim flag As Boolean = Me.FolderModifiedCombo.Enabled
            If (Not Me.FolderModifiedCombo.SelectedItem Is Nothing) Then
                Dim folderOption As String = CStr(Me.FolderModifiedCombo.SelectedItem)
                If (folderOption = ResourceStrings.CrawledDateOption) Then
                    Me.FolderModifiedValuePanel.Enabled = False
                    Me.FolderModifiedLabel.Enabled = False
                Else
                    If (folderOption = ResourceStrings.MetadataColumnOption) Then
                        Me.FolderModifiedValuePanel.Enabled = flag
                        Me.FolderModifiedLabel.Enabled = flag
                        Me.FolderModifiedLabel.Text = ResourceStrings.ColumnLabelText
                        Me.FolderModifiedValueCombo.Visible = True
                        Me.FolderModifiedValueTextBox.Visible = False
                    End If
                End If
            End If
            flag = Me.FileModifiedCombo.Enabled
            If (Not Me.FileModifiedCombo.SelectedItem Is Nothing) Then
                Dim fileOption As String = CStr(Me.FileModifiedCombo.SelectedItem)
                If (fileOption = ResourceStrings.CrawledDateOption) Then
                    Me.FileModifiedValuePanel.Enabled = False
                    Me.FileModifiedLabel.Enabled = False
                Else
                    If (fileOption = ResourceStrings.MetadataColumnOption) Then
                        Me.FileModifiedValuePanel.Enabled = flag
                        Me.FileModifiedLabel.Enabled = flag
                        Me.FileModifiedLabel.Text = ResourceStrings.ColumnLabelText
                        Me.FileModifiedValueCombo.Visible = True
                        Me.FileModifiedValueTextBox.Visible = False
                    End If
                End If
            End If
        End Sub
        ' End method 

        Private Sub UpdateDiscussionControls()
            ' A discussion-only version of the same logic, with its own label text for the column
            ' mode.
            Dim flag As Boolean = Me.DiscussionCombo.Enabled
            If (Not Me.DiscussionCombo.SelectedItem Is Nothing) Then
                Select Case CStr(Me.DiscussionCombo.SelectedItem)
                    Case ResourceStrings.CrawledDateOption
                        Me.DiscussionValuePanel.Enabled = False
                        Me.DiscussionLabel.Enabled = False
                        Exit Select
                    Case ResourceStrings.MetadataColumnOption
                        Me.DiscussionValuePanel.Enabled = flag
                        Me.DiscussionLabel.Enabled = flag
                        Me.DiscussionLabel.Text = ResourceStrings.DiscussionColumnLabelText
                        Me.DiscussionValueTextBox.Visible = False
                        Me.DiscussionValueCombo.Visible = True
                        Exit Select
                End Select
            End If
        End Sub
        ' End method 
#End Region

#Region "User Defined Events"
        ''' <summary>
        ''' One handler serves all five check boxes. It recomputes every mode combo's Enabled state
        ''' rather than only the sender's.
        ''' </summary>
        Private Sub OnDateCheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderModifiedCheck.CheckedChanged, FolderCreatedCheck.CheckedChanged, FileModifiedCheck.CheckedChanged, FileCreatedCheck.CheckedChanged, DiscussionCheck.CheckedChanged
            Me.UpdateComboStates()
            ' Every edit handler on this page ends with these two calls: mark unsaved changes,
            ' then report the new state.
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 

        Private Sub FolderCreatedCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderCreatedCombo.EnabledChanged
            ' The label and value panel are active only when the mode combo is enabled and its
            ' selection is not the crawled-date option. Example: unchecking the box disables the
            ' combo, so flag becomes False and the row greys out.
            Dim flag As Boolean = Me.FolderCreatedCombo.Enabled And Me.FolderCreatedCombo.SelectedItem <> ResourceStrings.CrawledDateOption
            Me.FolderCreatedLabel.Enabled = flag
            Me.FolderCreatedValuePanel.Enabled = flag
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 

        Private Sub FileCreatedCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FileCreatedCombo.EnabledChanged
            ' Same rule as the folder created row, applied to the file created label and panel.
            Dim flag As Boolean = Me.FileCreatedCombo.Enabled And Me.FileCreatedCombo.SelectedItem <> ResourceStrings.CrawledDateOption
            Me.FileCreatedLabel.Enabled = flag
            Me.FileCreatedValuePanel.Enabled = flag
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 

        Private Sub DiscussionCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DiscussionCombo.EnabledChanged
            ' Same rule, applied to the discussion label and value panel.
            Dim flag As Boolean = Me.DiscussionCombo.Enabled And Me.DiscussionCombo.SelectedItem <> ResourceStrings.CrawledDateOption
            Me.DiscussionLabel.Enabled = flag
            Me.DiscussionValuePanel.Enabled = flag
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method
        Private Sub DiscussionCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DiscussionCombo.SelectedIndexChanged
            ' Updates the discussion label and panel for the new mode before marking the page
            ' dirty.
            Me.UpdateDiscussionControls()
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method

        Private Sub FolderCreatedCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderCreatedCombo.SelectedIndexChanged
            ' Refreshes both created-date rows, not only the folder one.
            Me.UpdateCreatedDateControls()
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method

        Private Sub FileCreatedCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FileCreatedCombo.SelectedIndexChanged
            Me.UpdateCreatedDateControls()
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method

        Private Sub FolderModifiedCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderModifiedCombo.EnabledChanged
            ' Same enable rule as the created rows, applied to the folder modified label and
            ' panel.
            Dim flag As Boolean = Me.FolderModifiedCombo.Enabled And Me.FolderModifiedCombo.SelectedItem <> ResourceStrings.CrawledDateOption
            Me.FolderModifiedLabel.Enabled = flag
            Me.FolderModifiedValuePanel.Enabled = flag
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 

        Private Sub FileModifiedCombo_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FileModifiedCombo.EnabledChanged
            ' Same enable rule, applied to the file modified label and panel.
            Dim flag As Boolean = Me.FileModifiedCombo.Enabled And Me.FileModifiedCombo.SelectedItem <> ResourceStrings.CrawledDateOption
            Me.FileModifiedLabel.Enabled = flag
            Me.FileModifiedValuePanel.Enabled = flag
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method

        Private Sub FolderModifiedCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderModifiedCombo.SelectedIndexChanged
            ' Refreshes both modified-date rows, not only the folder one.
            Me.UpdateModifiedDateControls()
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 

        Private Sub FileModifiedCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FileModifiedCombo.SelectedIndexChanged
            Me.UpdateModifiedDateControls()
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 

        Private Sub ValueTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderCreatedValueTextBox.TextChanged, FolderModifiedValueTextBox.TextChanged, FileCreatedValueTextBox.TextChanged, FileModifiedValueTextBox.TextChanged, DiscussionValueTextBox.TextChanged
            ' Text box edits only mark the page dirty. Save reads the value combos, not these text
            ' boxes.
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method

        Private Sub ValueCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FolderCreatedValueCombo.SelectedIndexChanged, FolderModifiedValueCombo.SelectedIndexChanged, FileCreatedValueCombo.SelectedIndexChanged, FileModifiedValueCombo.SelectedIndexChanged, DiscussionValueCombo.SelectedIndexChanged
            ' Picking a different column marks the page dirty. Save later reads the choice back
            ' from the combo's text.
            Me.IsDirty = True
            Me.NotifyStateChanged()
        End Sub
        ' End method 
#End Region

#Region "Initialize"
        Private Sub InitializeControls()

            Dim taskType As String = Me._taskSettings.Type
            ' Each mode combo is cleared and refilled with exactly two items: the crawled-date
            ' option at index 0 and the metadata-column option at index 1. Load's index
            ' assignments and the text comparisons in Validate and Save depend on this order and
            ' text.
            Me.FolderCreatedCombo.Items.Clear()
            Me.FolderCreatedCombo.Items.Add(ResourceStrings.CrawledDateOption)
            Me.FolderCreatedCombo.Items.Add(ResourceStrings.MetadataColumnOption)

            Me.FolderModifiedCombo.Items.Clear()
            Me.FolderModifiedCombo.Items.Add(ResourceStrings.CrawledDateOption)
            Me.FolderModifiedCombo.Items.Add(ResourceStrings.MetadataColumnOption)

            Me.FileCreatedCombo.Items.Clear()
            Me.FileCreatedCombo.Items.Add(ResourceStrings.CrawledDateOption)
            Me.FileCreatedCombo.Items.Add(ResourceStrings.MetadataColumnOption)


            Me.FileModifiedCombo.Items.Clear()
            Me.FileModifiedCombo.Items.Add(ResourceStrings.CrawledDateOption)
            Me.FileModifiedCombo.Items.Add(ResourceStrings.MetadataColumnOption)

            Me.DiscussionCombo.Items.Clear()
            Me.DiscussionCombo.Items.Add(ResourceStrings.CrawledDateOption)
            Me.DiscussionCombo.Items.Add(ResourceStrings.MetadataColumnOption)

        End Sub
        ' End method 

        Private Sub ClearColumnCombos()
            ' Empties all five column lists together so they stay identical, which
            ' SelectDefaultColumns relies on.
            Me.FolderCreatedValueCombo.Items.Clear()
            Me.FolderModifiedValueCombo.Items.Clear()
            Me.FileCreatedValueCombo.Items.Clear()
            Me.FileModifiedValueCombo.Items.Clear()
            Me.DiscussionValueCombo.Items.Clear()
        End Sub
        ' End method 

        Private Sub AddColumn(ByVal label As String)
            ' Adds the same column name to all five lists at the same position, so an index found
            ' in one combo is valid in the others.
            Me.FolderCreatedValueCombo.Items.Add(label)
            Me.FolderModifiedValueCombo.Items.Add(label)
            Me.FileCreatedValueCombo.Items.Add(label)
            Me.FileModifiedValueCombo.Items.Add(label)
            Me.DiscussionValueCombo.Items.Add(label)
        End Sub
        ' End method 

        Private Sub SelectDefaultColumns()
            ' Chooses default columns by name, falling back to the first column when the name is
            ' absent.
            Dim index As Integer = 0
            ' Only the folder created list is checked for items. That is enough because all five
            ' lists hold the same entries.
            If (Me.FolderCreatedValueCombo.Items.Count > 0) Then
                ' FindStringExact matches the whole item text, ignoring case, and returns -1 when
                ' nothing matches. Example: with columns Title, Created and Modified, and a
                ' default created name matching Created, the index is 1; with no match, the index
                ' becomes 0, Title.
                index = Me.FolderCreatedValueCombo.FindStringExact(ResourceStrings.DefaultCreatedColumn)
                If (index < 0) Then
                    index = 0
                End If
                Me.FolderCreatedValueCombo.SelectedIndex = index
                ' The index from the folder list is reused for the file created list, which is
                ' valid because AddColumn filled them identically.
                Me.FileCreatedValueCombo.SelectedIndex = index
                index = Me.FolderModifiedValueCombo.FindStringExact(ResourceStrings.DefaultModifiedColumn)
                If (index < 0) Then
                    index = 0
                End If
                Me.FolderModifiedValueCombo.SelectedIndex = index
                Me.FileModifiedValueCombo.SelectedIndex = index
                ' The discussion default is looked up separately and applied only to the
                ' discussion list.
                index = Me.DiscussionValueCombo.FindStringExact(ResourceStrings.DefaultLastUpdatedColumn)
                If (index < 0) Then
                    index = 0
                End If
                Me.DiscussionValueCombo.SelectedIndex = index
            End If
        End Sub
        ' End method

        Private Sub SelectColumn(ByVal metadataCombo As ComboBox, ByVal selectedValue As String)
            ' Selects a saved column by name in one value combo. Errors are logged under this
            ' method's own source and name.
            Try
                Dim index As Integer = metadataCombo.FindStringExact(selectedValue)
                ' A name not in the list falls back to the first item. Example: a saved name at
                ' position 2 selects index 2, while a name no longer in the table selects index 0.
                If (index < 0) Then
                    index = 0
                End If
                ' In an empty list, index 0 would be out of range, so selection is skipped and the
                ' combo stays unselected. Validate then reports this if the column mode is active.
                If (metadataCombo.Items.Count > 0) Then
                    metadataCombo.SelectedIndex = index
                End If
            Catch exception As Exception
                Global.ApplicationServices.AppHost.Instance().WriteToLog(ResourceStrings.SelectColumnLogSource, ResourceStrings.SelectColumnMethodName, exception.Message)
            End Try
        End Sub
        ' End method

#End Region

#Region "Declarations"

        ''' <summary>
        ''' Replaced in Load with the wizard context's settings. It supplies the task type, the
        ''' lookup and the metadata.
        ''' </summary>
        Private _taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
        ''' <summary>
        ''' The metadata object that Load reads and Save writes; both use the reference set by the
        ''' latest Load.
        ''' </summary>
        Private _taskMetadata As Pelvera.XPlica.Exporting.Model.MetadataSettings
        ''' <summary>
        ''' Lookup data whose metadata file name decides whether column names are listed.
        ''' </summary>
        Private _lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile
        ''' <summary>
        ''' Set True in Load for the metadata task type; otherwise it keeps its False default.
        ''' </summary>
        Private _metadataEnabled As Boolean = False
#End Region

    End Class
    ' End class
#End Region
End Namespace
' End namespace
