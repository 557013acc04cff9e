' A wizard page that lets the user choose, separately for folders and for files, whether the
' content type is left unchanged, cleared, set to typed text or taken from a metadata column, and
' keeps that choice in a MetadataSettings object. The constructor fills both option lists. Load
' reads the lookup data from the task settings, fills the column pickers and then sets the
' controls from the stored settings. Validate checks the chosen value, and Save writes the
' controls back. Throughout, an option list's SelectedIndex plus one is cast to
' ContentTypeOptions, so the list order built in LoadContentTypeOptions must follow that enum.
' Change handlers keep the value panels, labels and visible editor in step, and they mark the page
' dirty.
Imports Pelvera.Windows.Application
Imports System.Data
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
    Friend Class ContentTypeView
        Implements Windows.Application.UI.IWizardViewTransition

        ''' <summary>
        ''' Load reads the folder and file option and value from this object, and Save writes them
        ''' back to it.
        ''' </summary>
        Private _metadata As MetadataSettings
        ''' <summary>
        ''' Set in Load from the task settings. It supplies the metadata file name and the content
        ''' table whose column names fill both column pickers.
        ''' </summary>
        Private _lookup As LookupDataFile
        ''' <summary>
        ''' Task settings given to the constructor. They are the source of Lookup and TaskType.
        ''' </summary>
        Private _taskSettings As TaskSettings

        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            _taskSettings = settings
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Runs after InitializeComponent because the option combo boxes must exist first. It
            ' also has to come before Load, which sets SelectedIndex on these lists.
            LoadContentTypeOptions()
            'Add any initialization after the InitializeComponent() call.

        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsFinish
            Get
                ' Finish is offered on the last page, or whenever the parent form's wizard object
                ' counts as new. Or evaluates both sides, so the manager is always queried.
                Return Navigator.NextViewName = String.Empty Or TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsBack
            Get
                ' Back and Next each depend on the navigator naming a neighbouring view, and an
                ' empty name means there is none.
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.ValidateOnBack
            Get
                ' Reports to the wizard that moving back does not require this page to validate.
                Return False
            End Get
        End Property

        Public Overrides Sub Load()

            Try
                ' Suspends redrawing of this view while many controls change. The Finally block
                ' releases the lock with IntPtr.Zero even after an exception, and then always runs
                ' the base Load.
                GridView.LockWindowUpdate(Handle)
                _lookup = _taskSettings.Lookup
                Dim contentTable As DataTable = _lookup.ContentTable


                ' Both option lists start from their first entry, so a stored NoChange leaves them
                ' at index 0.
                FolderContentTypeOptions.SelectedIndex = 0
                FileContentTypeOptions.SelectedIndex = 0
                FolderAssignContentTypeCombobox.Items.Clear()
                FileAssignContentTypeCombobox.Items.Clear()
                ' Columns are offered only when a metadata file is named and its table is loaded.
                ' Otherwise the pickers stay empty, and choosing a metadata field will later fail
                ' validation because nothing can be selected.
                If _lookup.MetadataFile <> String.Empty AndAlso Not contentTable Is Nothing Then
                    For Each column As DataColumn In contentTable.Columns
                        FolderAssignContentTypeCombobox.Items.Add(column.ColumnName)
                        FileAssignContentTypeCombobox.Items.Add(column.ColumnName)
                    Next
                    If FolderAssignContentTypeCombobox.Items.Count > 0 Then
                        ' Preselects the column named by the USER_ID_COLUMN resource, or the first
                        ' column if there is none. For example, columns {"Name","Owner"} with no
                        ' match give -1, then 0, which selects "Name". Both pickers take the same
                        ' index because they hold identical items.
                        Dim index As Integer = FolderAssignContentTypeCombobox.FindStringExact(My.Resources.USER_ID_COLUMN)
                        If index < 0 Then index = 0
                        FolderAssignContentTypeCombobox.SelectedIndex = index
                        FileAssignContentTypeCombobox.SelectedIndex = index
                    End If
                End If

                ' Restores the folder controls. Each case checks the matching radio button, picks
                ' the option list entry and then fills the text box or picker. These assignments
                ' raise the change handlers below, just as user edits do.
                Select Case _metadata.FolderContentTypeOption
                    Case ContentTypeOptions.NoChange
                        FolderContentDefaultOption.Checked = True
                    Case ContentTypeOptions.ClearContent
                        AssignFolderContentTypeOptions.Checked = True
                        FolderContentTypeOptions.SelectedIndex = 1
                        FolderAssignContentTypeTextBox.Text = ""
                    Case ContentTypeOptions.AssignContent
                        AssignFolderContentTypeOptions.Checked = True
                        FolderContentTypeOptions.SelectedIndex = 0
                        FolderAssignContentTypeTextBox.Text = _metadata.FolderContentType
                    Case ContentTypeOptions.AssignMetadata
                        AssignFolderContentTypeOptions.Checked = True
                        FolderContentTypeOptions.SelectedIndex = 2
                        FindAndSelectMetadataField(FolderAssignContentTypeCombobox, _metadata.FolderContentType)
                End Select
                ' Same restoration for the file controls, independent of the folder choice.
                Select Case _metadata.FileContentTypeOption
                    Case ContentTypeOptions.NoChange
                        FileContentDefaultOption.Checked = True
                    Case ContentTypeOptions.ClearContent
                        AssignFileContentTypeOptions.Checked = True
                        FileContentTypeOptions.SelectedIndex = 1
                        FileAssignContentTypeTextBox.Text = ""
                    Case ContentTypeOptions.AssignContent
                        AssignFileContentTypeOptions.Checked = True
                        FileContentTypeOptions.SelectedIndex = 0
                        FileAssignContentTypeTextBox.Text = _metadata.FileContentType
                    Case ContentTypeOptions.AssignMetadata
                        AssignFileContentTypeOptions.Checked = True
                        FileContentTypeOptions.SelectedIndex = 2
                        FindAndSelectMetadataField(FileAssignContentTypeCombobox, _metadata.FileContentType)
                End Select

            Catch ex As Exception
                ' Failures are only logged and not rethrown, so the page still opens with whatever
                ' state was reached.
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Empty, My.Resources.LOAD_DATAVIEW_ERROR_SOURCE, ex.Message)
            Finally
                GridView.LockWindowUpdate(IntPtr.Zero)
                MyBase.Load()
            End Try
        End Sub

        Public Overrides Function Validate() As Boolean
            Try
                ' Only the assign branch needs a value. A cleared content type passes. Typed text
                ' must be non-blank after Trim, so "   " is rejected. The metadata choice needs a
                ' selected column.
                If AssignFolderContentTypeOptions.Checked Then
                    Select Case CType(FolderContentTypeOptions.SelectedIndex + 1, ContentTypeOptions)
                        Case ContentTypeOptions.AssignContent
                            If Trim(FolderAssignContentTypeTextBox.Text) = "" Then
                                ShowErrorMessage(FolderAssignContentTypeTextBox, My.Resources.CONTENT_TYPE_EMPTY_MESSAGE, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Case ContentTypeOptions.AssignMetadata
                            If FolderAssignContentTypeCombobox.SelectedItem Is Nothing Then
                                ShowErrorMessage(FolderAssignContentTypeCombobox, My.Resources.CONTENT_TYPE_MUST_BE_ASSIGNED_MESSAGE, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
                ' Same checks for files. The folder checks come first, so a folder error is
                ' reported before any file error.
                If AssignFileContentTypeOptions.Checked Then
                    Select Case CType(FileContentTypeOptions.SelectedIndex + 1, ContentTypeOptions)
                        Case ContentTypeOptions.AssignContent
                            If Trim(FileAssignContentTypeTextBox.Text) = "" Then
                                ShowErrorMessage(FileAssignContentTypeTextBox, My.Resources.CONTENT_TYPE_EMPTY_MESSAGE, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Case ContentTypeOptions.AssignMetadata
                            If FileAssignContentTypeCombobox.SelectedItem Is Nothing Then
                                ShowErrorMessage(FileAssignContentTypeCombobox, My.Resources.CONTENT_TYPE_MUST_BE_ASSIGNED_MESSAGE, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                    End Select
                End If
            Catch ex As Exception
                ' An exception is logged, and control then falls through to Return True, so the
                ' page is accepted.
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.CONTENT_TYPE_VIEW, My.Resources.VALIDATE_DATAVIEW_ERROR_SOURCE, ex.Message)
            End Try
            Return True
        End Function

        Public Overrides Sub Save()
            Try
                ' NoChange also empties the stored value. If neither radio button is checked, or
                ' no case matches the cast index, the folder settings keep their previous values.
                If FolderContentDefaultOption.Checked Then
                    _metadata.FolderContentTypeOption = ContentTypeOptions.NoChange
                    _metadata.FolderContentType = ""
                ElseIf AssignFolderContentTypeOptions.Checked Then

                    Select Case CType(FolderContentTypeOptions.SelectedIndex + 1, ContentTypeOptions)
                        Case ContentTypeOptions.ClearContent
                            _metadata.FolderContentTypeOption = ContentTypeOptions.ClearContent
                            _metadata.FolderContentType = ""
                        Case ContentTypeOptions.AssignContent
                            _metadata.FolderContentTypeOption = ContentTypeOptions.AssignContent
                            _metadata.FolderContentType = FolderAssignContentTypeTextBox.Text
                        Case ContentTypeOptions.AssignMetadata
                            _metadata.FolderContentTypeOption = ContentTypeOptions.AssignMetadata
                            ' Stores the selected column name as the content type, to be looked up
                            ' from metadata rather than used literally.
                            _metadata.FolderContentType = FolderAssignContentTypeCombobox.SelectedItem

                    End Select
                End If
                ' File settings follow the same rules as the folder settings above.
                If FileContentDefaultOption.Checked Then
                    _metadata.FileContentTypeOption = ContentTypeOptions.NoChange
                    _metadata.FileContentType = ""
                ElseIf AssignFileContentTypeOptions.Checked Then

                    Select Case CType(FileContentTypeOptions.SelectedIndex + 1, ContentTypeOptions)
                        Case ContentTypeOptions.ClearContent
                            _metadata.FileContentTypeOption = ContentTypeOptions.ClearContent
                            _metadata.FileContentType = ""
                        Case ContentTypeOptions.AssignContent
                            _metadata.FileContentTypeOption = ContentTypeOptions.AssignContent
                            _metadata.FileContentType = FileAssignContentTypeTextBox.Text
                        Case ContentTypeOptions.AssignMetadata
                            _metadata.FileContentTypeOption = ContentTypeOptions.AssignMetadata
                            _metadata.FileContentType = FileAssignContentTypeCombobox.SelectedItem
                    End Select
                End If
            Catch ex As Exception
                ' Errors are logged, and the Finally block still hands control to the base Save.
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Empty, My.Resources.SAVE_DATAVIEW_ERROR_SOURCE, ex.Message)
            Finally
                MyBase.Save()
            End Try
        End Sub

        ''' <summary>
        ''' Any list change re-lays out the value area. Because programmatic changes also raise this
        ''' event, it fires during Load too.
        ''' </summary>
        Private Sub ContentTypeOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileContentTypeOptions.SelectedIndexChanged, FolderContentTypeOptions.SelectedIndexChanged, FolderAssignContentTypeCombobox.SelectedIndexChanged, FileAssignContentTypeCombobox.SelectedIndexChanged
            InvalidateContentTypeOptions()
            IsDirty = True
            ClearError()
        End Sub

        Private Sub ContentTypeOptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderContentDefaultOption.CheckedChanged, AssignFolderContentTypeOptions.CheckedChanged, FileContentDefaultOption.CheckedChanged, AssignFileContentTypeOptions.CheckedChanged
            ' Each option list is enabled only while its assign radio button is checked. Changing
            ' Enabled raises EnabledChanged, which then updates the panels and labels.
            FolderContentTypeOptions.Enabled = AssignFolderContentTypeOptions.Checked
            FileContentTypeOptions.Enabled = AssignFileContentTypeOptions.Checked
            IsDirty = True
            ClearError()
        End Sub

        Private Sub ContentTypeOptions_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderContentTypeOptions.EnabledChanged, FileContentTypeOptions.EnabledChanged
            ' The index plus one is compared with ClearContent. A value panel is enabled only when
            ' its option list is enabled and the clear option is not selected.
            Dim folderEnableValue As Boolean = (FolderContentTypeOptions.SelectedIndex + 1) <> ContentTypeOptions.ClearContent
            Dim fileEnableValue As Boolean = (FileContentTypeOptions.SelectedIndex + 1) <> ContentTypeOptions.ClearContent
            FolderContentTypeValuePanel.Enabled = FolderContentTypeOptions.Enabled And folderEnableValue
            FolderContentTypeLabel.Enabled = FolderContentTypeOptions.Enabled And folderEnableValue

            FileContentTypeValuePanel.Enabled = FileContentTypeOptions.Enabled And fileEnableValue
            FileContentTypeLabel.Enabled = FileContentTypeOptions.Enabled And fileEnableValue
            IsDirty = True
            ClearError()
        End Sub

        ''' <summary>
        ''' Text edits only mark the page dirty and clear any shown error; the content is checked in
        ''' Validate.
        ''' </summary>
        Private Sub ContentTypeTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileAssignContentTypeTextBox.TextChanged, FolderAssignContentTypeTextBox.TextChanged
            IsDirty = True
            ClearError()
        End Sub

        ''' <summary>
        ''' Switches each side between the free-text box and the column picker and relabels it to
        ''' match. The clear option disables the panel but leaves the editor's visibility and the
        ''' label text as they were. An index of -1, such as right after Items.Clear, changes
        ''' nothing.
        ''' </summary>
        Private Sub InvalidateContentTypeOptions()
            Dim enableValue As Boolean
            enableValue = FolderContentTypeOptions.Enabled
            If FolderContentTypeOptions.SelectedIndex > -1 Then
                Select Case CType(FolderContentTypeOptions.SelectedIndex + 1, ContentTypeOptions)
                    Case ContentTypeOptions.AssignContent
                        FolderContentTypeValuePanel.Enabled = enableValue
                        FolderContentTypeLabel.Enabled = enableValue
                        FolderContentTypeLabel.Text = My.Resources.CONTENT_TYPE
                        FolderAssignContentTypeCombobox.Visible = False
                        FolderAssignContentTypeTextBox.Visible = True
                    Case ContentTypeOptions.ClearContent
                        FolderContentTypeValuePanel.Enabled = False
                        FolderContentTypeLabel.Enabled = False
                    Case ContentTypeOptions.AssignMetadata
                        FolderContentTypeValuePanel.Enabled = enableValue
                        FolderContentTypeLabel.Enabled = enableValue
                        FolderContentTypeLabel.Text = My.Resources.CONTENT_TYPE_NAME
                        FolderAssignContentTypeCombobox.Visible = True
                        FolderAssignContentTypeTextBox.Visible = False
                End Select
            End If


            ' Same handling for the file side. Its enabled state is read from the file option
            ' list.
            enableValue = FileContentTypeOptions.Enabled
            If FileContentTypeOptions.SelectedIndex > -1 Then
                Select Case CType(FileContentTypeOptions.SelectedIndex + 1, ContentTypeOptions)
                    Case ContentTypeOptions.AssignContent
                        FileContentTypeValuePanel.Enabled = enableValue
                        FileContentTypeLabel.Enabled = enableValue
                        FileContentTypeLabel.Text = My.Resources.CONTENT_TYPE
                        FileAssignContentTypeCombobox.Visible = False
                        FileAssignContentTypeTextBox.Visible = True
                    Case ContentTypeOptions.ClearContent
                        FileContentTypeValuePanel.Enabled = False
                        FileContentTypeLabel.Enabled = False
                    Case ContentTypeOptions.AssignMetadata
                        FileContentTypeValuePanel.Enabled = enableValue
                        FileContentTypeLabel.Enabled = enableValue
                        FileContentTypeLabel.Text = My.Resources.CONTENT_TYPE_NAME
                        FileAssignContentTypeCombobox.Visible = True
                        FileAssignContentTypeTextBox.Visible = False
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Selects the exact match for find, or falls back to the first item when there is none.
        ''' For example, items {"A","B"} with find "C" give -1, then 0, which selects "A". An empty
        ''' picker is left without a selection.
        ''' </summary>
        Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
            Try
                Dim index As Integer
                index = sender.FindStringExact(find)
                If index < 0 Then index = 0
                If sender.Items.Count > 0 Then
                    sender.SelectedIndex = index
                End If
            Catch ex As Exception
                Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.CONTENT_TYPE_VIEW, My.Resources.FIND_AND_SELECT_METADATA_INDEX_ERROR_SOURCE, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The order in which items are added sets the meaning of each entry: list position n is
        ''' read elsewhere as ContentTypeOptions value n+1. Both lists get the same three entries.
        ''' </summary>
        Private Sub LoadContentTypeOptions()
            Dim taskType As String = _taskSettings.TaskType

            FolderContentTypeOptions.Items.Clear()
            FolderContentTypeOptions.Items.Add(My.Resources.RETAIN_CONTENT_TYPE)
            FolderContentTypeOptions.Items.Add(My.Resources.ASSIGN_CONTENT_TYPE_TO_ITEMS)
            FolderContentTypeOptions.Items.Add(My.Resources.ASSIGN_CONTENT_TYPE_FIELD_TO_ITEMS)
            FileContentTypeOptions.Items.Clear()
            FileContentTypeOptions.Items.Add(My.Resources.RETAIN_CONTENT_TYPE)
            FileContentTypeOptions.Items.Add(My.Resources.ASSIGN_CONTENT_TYPE_TO_ITEMS)
            FileContentTypeOptions.Items.Add(My.Resources.ASSIGN_CONTENT_TYPE_FIELD_TO_ITEMS)

        End Sub
    End Class
End Namespace
