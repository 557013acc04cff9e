' Lets a wizard step choose, for folder created and modified dates, file created and modified
' dates and the discussion board last-updated date, whether each is imported, and whether its
' value comes from the source or from a column of a metadata file. Load copies the stored metadata
' settings into check boxes, option combos and field combos, Validate checks that every checked
' metadata-file choice has a field selected, and Save writes the control state back. Check boxes
' enable their option combo, which raises EnabledChanged and in turn enables or disables that
' row's label and value panel. Option combos hold DateCreatedDate at index 0 and
' DateAssignFromMetadata at index 1, and Load and Save rely on that order.
Imports System.ComponentModel
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class SystemDatesView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition


    ''' <summary>
    ''' Settings object that Load reads to fill the controls and Save writes back; it is
    ''' dereferenced without a null check, so it must be set before Load or Save runs.
    ''' </summary>
    Private _metadata As MetadataSettings
    ''' <summary>
    ''' Lookup data taken from the task settings in Load; its MetadataFile name decides whether the
    ''' field combos get filled.
    ''' </summary>
    Private _lookup As LookupDataFile
    ''' <summary>
    ''' Set in the constructor so LoadSystemDateOptions can read it, then replaced in Load by the
    ''' navigator's task settings.
    ''' </summary>
    Dim _taskSettings As TaskSettings
    ''' <summary>
    ''' Set to True in Load only for the ImportSharePolicies task type, and then used to enable the
    ''' three panels.
    ''' </summary>
    Dim _hasXPlicaServices As Boolean = False
    Private Const ASSIGN_FROM_SOURCE As String = "Assign from source"
    Private Const ASSIGN_FROM_METADATA_FILE As String = "Assign from metadata file"

    ''' <summary>
    ''' Stores the settings before InitializeComponent and LoadSystemDateOptions run, because
    ''' LoadSystemDateOptions reads _taskSettings.TaskType and fills combo boxes that
    ''' InitializeComponent creates.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.new(viewName)
        _taskSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Populates the five option combos. This must happen here, before Load sets SelectedIndex
        ' 0 or 1 on them, or those indexes would be out of range.
        LoadSystemDateOptions()
        ' Add any initialization after the InitializeComponent() call.            
    End Sub

#Region "Control Events"

    ''' <summary>
    ''' Shared by all five import check boxes; toggling one enables or disables its option combo
    ''' through InvalidateSystemDates, which raises that combo's EnabledChanged handler below. Check
    ''' box changes made in Load also run this handler and set IsDirty.
    ''' </summary>
    Private Sub SystemDateOptionsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderCreatedDateCheckBox.CheckedChanged, FolderModifiedDateCheckBox.CheckedChanged, FileCreatedDateCheckBox.CheckedChanged, FileModifiedDateCheckBox.CheckedChanged, DBLastUpdatedDateCheckBox.CheckedChanged
        InvalidateSystemDates()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' A row's label and value panel are usable only when its option combo is enabled and
    ''' DateCreatedDate is not selected. For example, unchecking FolderCreatedDateCheckBox disables
    ''' the option combo and, through this handler, greys out the label and field panel.
    ''' </summary>
    Private Sub FolderCreatedDateOptions_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderCreatedDateOptions.EnabledChanged
        Dim IsEnabled As Boolean = (FolderCreatedDateOptions.Enabled And FolderCreatedDateOptions.SelectedItem <> DateCreatedDate)
        FolderCreatedDateLabel.Enabled = IsEnabled
        FolderCreatedDateValuePanel.Enabled = IsEnabled
        IsDirty = True
        ClearError()
    End Sub


    ''' <summary>
    ''' Same rule as the folder-created handler, applied to the file-created row.
    ''' </summary>
    Private Sub FileCreatedDateOptions_EnabledChanged(sender As Object, e As EventArgs) Handles FileCreatedDateOptions.EnabledChanged
        Dim IsEnabled As Boolean = (FileCreatedDateOptions.Enabled And FileCreatedDateOptions.SelectedItem <> DateCreatedDate)
        FileCreatedDateLabel.Enabled = IsEnabled
        FileCreatedDateValuePanel.Enabled = IsEnabled
        IsDirty = True
        ClearError()
    End Sub


    ''' <summary>
    ''' Same rule for the discussion board row; note that its value panel is
    ''' DiscussionBoardLastUpdatedValuePanel.
    ''' </summary>
    Private Sub DBLastUpdatedDateOptions_EnabledChanged(sender As Object, e As EventArgs) Handles DBLastUpdatedDateOptions.EnabledChanged
        Dim IsEnabled As Boolean = (DBLastUpdatedDateOptions.Enabled And DBLastUpdatedDateOptions.SelectedItem <> DateCreatedDate)
        DBLastUpdatedDateLabel.Enabled = IsEnabled
        DiscussionBoardLastUpdatedValuePanel.Enabled = IsEnabled
        IsDirty = True
        ClearError()
    End Sub


    ''' <summary>
    ''' Switching between source and metadata file refreshes the discussion board row's label, panel
    ''' and field combo visibility.
    ''' </summary>
    Private Sub DBLastUpdatedDateOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DBLastUpdatedDateOptions.SelectedIndexChanged
        InvalidateLastUpdatedDateOptions()
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' InvalidateCreatedDateOptions refreshes both the folder-created and file-created rows, so
    ''' changing either combo recomputes both.
    ''' </summary>
    Private Sub FolderCreatedDateOptions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderCreatedDateOptions.SelectedIndexChanged
        InvalidateCreatedDateOptions()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Shares InvalidateCreatedDateOptions with the folder-created combo; both created-date rows
    ''' are refreshed together.
    ''' </summary>
    Private Sub FileCreatedDateOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileCreatedDateOptions.SelectedIndexChanged
        InvalidateCreatedDateOptions()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Same enable rule as the created-date handlers, for the folder-modified row.
    ''' </summary>
    Private Sub FolderModifiedDateOptions_EnabledChanged(sender As Object, e As EventArgs) Handles FolderModifiedDateOptions.EnabledChanged
        Dim IsEnabled As Boolean = (FolderModifiedDateOptions.Enabled And FolderModifiedDateOptions.SelectedItem <> DateCreatedDate)
        FolderModifiedDateLabel.Enabled = IsEnabled
        FolderModifiedDateValuePanel.Enabled = IsEnabled
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' Same enable rule, for the file-modified row.
    ''' </summary>
    Private Sub FileModifiedDateOptions_EnabledChanged(sender As Object, e As EventArgs) Handles FileModifiedDateOptions.EnabledChanged
        Dim IsEnabled As Boolean = (FileModifiedDateOptions.Enabled And FileModifiedDateOptions.SelectedItem <> DateCreatedDate)
        FileModifiedDateLabel.Enabled = IsEnabled
        FileModifiedDateValuePanel.Enabled = IsEnabled
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' InvalidateModifiedDateOptions refreshes both the folder and the file modified-date rows.
    ''' </summary>
    Private Sub FolderModifiedDateOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FolderModifiedDateOptions.SelectedIndexChanged
        InvalidateModifiedDateOptions()
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Shares InvalidateModifiedDateOptions with the folder-modified combo.
    ''' </summary>
    Private Sub FileModifiedDateOptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FileModifiedDateOptions.SelectedIndexChanged
        InvalidateModifiedDateOptions()
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' Any edit in one of the five assign text boxes only flags the view as changed and clears the
    ''' current error; the value is not checked here.
    ''' </summary>
    Private Sub SystemDataTextBox_TextChanged(sender As Object, e As System.EventArgs) Handles FolderAssignModifiedDateTextBox.TextChanged, FolderAssignCreatedDateTextBox.TextChanged, FileAssignModifiedDateTextBox.TextChanged, FileAssignCreatedDateTextBox.TextChanged, DBAssignLastUpdatedDateTextBox.TextChanged
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' Picking a metadata field in any of the five field combos marks the view dirty and clears an
    ''' error that Validate may have shown for an empty selection.
    ''' </summary>
    Private Sub SystemDateAssignCombobox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles FolderAssignCreatedDateCombobox.SelectedIndexChanged, FolderAssignModifiedDateComboBox.SelectedIndexChanged, FileAssignCreatedDateCombobox.SelectedIndexChanged, FileAssignModifiedDateComboBox.SelectedIndexChanged, DBAssignLastUpdatedDateComboBox.SelectedIndexChanged
        IsDirty = True
        ClearError()
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Cancel is offered on this step in every state.
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only when the navigator reports no next view, i.e. when this is the last
    ''' step.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Back is offered whenever the navigator names a previous view.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Next is the complement of SupportsFinish: offered whenever a next view name exists.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Returns False, so this view reports that moving back does not need validation.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Order matters: panels are enabled first, check boxes and option combos are then set to
    ''' defaults, and only after the field combos are filled are stored choices restored, because
    ''' FindAndSelectMetadataField needs the combo items to exist. MyBase.Load runs in Finally so
    ''' the base view loads even after a logged failure.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' DirectCast throws if the navigator does not implement ITaskContext; the outer Catch
            ' logs it and skips the rest of the loading.
            _taskSettings = DirectCast(Navigator, ITaskContext).TaskSettings
            _lookup = _taskSettings.Lookup
            ' In both branches the three panels end up with Enabled set to True; the first branch
            ' also records _hasXPlicaServices.
            If _taskSettings.TaskType = TaskDefs.TaskType.ImportSharePolicies Then
                _hasXPlicaServices = True
                FolderPanel.Enabled = _hasXPlicaServices
                FilePanel.Enabled = _hasXPlicaServices
                DiscussionBoardPanel.Enabled = _hasXPlicaServices
            Else
                FolderPanel.Enabled = True
                FilePanel.Enabled = True
                DiscussionBoardPanel.Enabled = True
            End If
            ' Each check box takes its stored import flag and each option combo resets to index 0
            ' (DateCreatedDate); the Select Case blocks below may override both.
            FolderCreatedDateCheckBox.Checked = _metadata.ImportFolderCreatedDate
            FolderCreatedDateOptions.SelectedIndex = 0

            FolderModifiedDateCheckBox.Checked = _metadata.ImportFolderModifiedDate
            FolderModifiedDateOptions.SelectedIndex = 0

            FileCreatedDateCheckBox.Checked = _metadata.ImportFileCreatedDate
            FileCreatedDateOptions.SelectedIndex = 0

            FileModifiedDateCheckBox.Checked = _metadata.ImportFileModifiedDate
            FileModifiedDateOptions.SelectedIndex = 0

            DBLastUpdatedDateCheckBox.Checked = _metadata.ImportDiscussionBoardLastUpdatedDate
            DBLastUpdatedDateOptions.SelectedIndex = 0

            ' The metadata field lookup and the restoring of stored options run only if at least
            ' one panel reports enabled; Control.Enabled also reflects whether the parent
            ' container is enabled.
            If (FilePanel.Enabled Or FolderPanel.Enabled Or DiscussionBoardPanel.Enabled) Then
                Dim contentTable As DataTable
                Try
                    contentTable = _taskSettings.Lookup.ContentTable
                    ' The field combos are emptied even when no metadata file is named, so stored
                    ' field names then find nothing and FindAndSelectMetadataField leaves the
                    ' combos without a selection.
                    ClearMetadataFileComboBox()
                    ' Fields are offered only when a metadata file name is set and the content
                    ' table exists; each column name becomes one item in all five field combos.
                    If _lookup.MetadataFile <> String.Empty AndAlso contentTable IsNot Nothing Then

                        For Each dataColumn As DataColumn In contentTable.Columns
                            AddMetadataField(dataColumn.ColumnName)
                        Next

                        ' Applies default field names before stored settings are restored, so a
                        ' stored field name replaces the default below.
                        SelectMetadataField()

                    End If

                    ' NotAssigned unchecks the row even if ImportFolderCreatedDate was True;
                    ' AssignFromSource maps to index 0 and AssignFromMetadataFile to index 1,
                    ' matching the item order from LoadSystemDateOptions.
                    Select Case _metadata.FolderCreatedDateOptions
                        Case SystemDateUpdateOptions.NotAssigned
                            FolderCreatedDateCheckBox.Checked = False
                        Case SystemDateUpdateOptions.AssignFromSource
                            FolderCreatedDateOptions.SelectedIndex = 0
                        Case SystemDateUpdateOptions.AssignFromMetadataFile
                            FolderCreatedDateOptions.SelectedIndex = 1
                            ' Selects the stored column name; if it is no longer among the
                            ' columns, the first column is chosen instead.
                            FindAndSelectMetadataField(FolderAssignCreatedDateCombobox, _metadata.FolderCreatedDate)
                    End Select

                    Select Case _metadata.FolderModifiedDateOptions
                        Case SystemDateUpdateOptions.NotAssigned
                            FolderModifiedDateCheckBox.Checked = False
                        Case SystemDateUpdateOptions.AssignFromSource
                            FolderModifiedDateOptions.SelectedIndex = 0
                        Case SystemDateUpdateOptions.AssignFromMetadataFile
                            FolderModifiedDateOptions.SelectedIndex = 1
                            FindAndSelectMetadataField(FolderAssignModifiedDateComboBox, _metadata.FolderModifiedDate)
                    End Select

                    Select Case _metadata.FileCreatedDateOptions
                        Case SystemDateUpdateOptions.NotAssigned
                            FileCreatedDateCheckBox.Checked = False
                        Case SystemDateUpdateOptions.AssignFromSource
                            FileCreatedDateOptions.SelectedIndex = 0
                        Case SystemDateUpdateOptions.AssignFromMetadataFile
                            ' For ImportPermissions tasks the option combo stays on index 0
                            ' (source), but the stored field is still selected in the hidden field
                            ' combo.
                            If _taskSettings.TaskType <> TaskDefs.TaskType.ImportPermissions Then
                                FileCreatedDateOptions.SelectedIndex = 1
                            End If
                            FindAndSelectMetadataField(FileAssignCreatedDateCombobox, _metadata.FileCreatedDate)
                    End Select
                    ' Same mapping for file modified dates, with no task-type exception.
                    Select Case _metadata.FileModifiedDateOptions
                        Case SystemDateUpdateOptions.NotAssigned
                            FileModifiedDateCheckBox.Checked = False
                        Case SystemDateUpdateOptions.AssignFromSource
                            FileModifiedDateOptions.SelectedIndex = 0
                        Case SystemDateUpdateOptions.AssignFromMetadataFile
                            FileModifiedDateOptions.SelectedIndex = 1
                            FindAndSelectMetadataField(FileAssignModifiedDateComboBox, _metadata.FileModifiedDate)
                    End Select

                    ' Same mapping for the discussion board last-updated date.
                    Select Case _metadata.DiscussionBoardLastUpdatedDateOptions
                        Case SystemDateUpdateOptions.NotAssigned
                            DBLastUpdatedDateCheckBox.Checked = False
                        Case SystemDateUpdateOptions.AssignFromSource
                            DBLastUpdatedDateOptions.SelectedIndex = 0
                        Case SystemDateUpdateOptions.AssignFromMetadataFile
                            DBLastUpdatedDateOptions.SelectedIndex = 1
                            FindAndSelectMetadataField(DBAssignLastUpdatedDateComboBox, _metadata.DiscussionBoardLastUpdatedDate)
                    End Select

                Catch ex As Exception
                    ' A failure while filling or restoring is logged and leaves the rows set so
                    ' far as they are; the outer Finally still runs MyBase.Load.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(VIEW_NAME, MODULE_NAME, ex.Message)
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(VIEW_NAME, MODULE_NAME, ex.Message)
        Finally
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Checks rows in a fixed order (folder created, folder modified, file created, file modified,
    ''' discussion board) and stops at the first failure, showing the message on the offending
    ''' combo. A row is checked only when its panel is enabled, its box is checked, its option text
    ''' equals DateAssignFromMetadata and the field combo is visible, enabled and has no selection.
    ''' For example, a checked folder-created row set to metadata file with an empty field list
    ''' fails here.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            If FolderPanel.Enabled Then
                If FolderCreatedDateCheckBox.Checked Then
                    Dim selectedOption As String = FolderCreatedDateOptions.Text
                    If selectedOption = DateAssignFromMetadata Then
                        If FolderAssignCreatedDateCombobox.Visible AndAlso FolderAssignCreatedDateCombobox.Enabled AndAlso FolderAssignCreatedDateCombobox.SelectedItem Is Nothing Then
                            ShowErrorMessage(FolderAssignCreatedDateCombobox, ReqSystemDateMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If
                End If
                If FolderModifiedDateCheckBox.Checked Then
                    Dim selectedOption As String = FolderModifiedDateOptions.Text
                    If selectedOption = DateAssignFromMetadata Then
                        If FolderAssignModifiedDateComboBox.Visible AndAlso FolderAssignModifiedDateComboBox.Enabled AndAlso FolderAssignModifiedDateComboBox.SelectedItem Is Nothing Then       'user selects a field that doesn't exists in the file.
                            ShowErrorMessage(FolderAssignModifiedDateComboBox, ReqModifiedDateMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If
                End If

            End If

            If FilePanel.Enabled Then
                If FileCreatedDateCheckBox.Checked Then
                    Dim selectedOption As String = FileCreatedDateOptions.Text
                    If selectedOption = DateAssignFromMetadata Then
                        If FileAssignCreatedDateCombobox.Visible AndAlso FileAssignCreatedDateCombobox.Enabled AndAlso FileAssignCreatedDateCombobox.SelectedItem Is Nothing Then
                            ShowErrorMessage(FileAssignCreatedDateCombobox, ReqFileCreatedDateMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If
                End If
                If FileModifiedDateCheckBox.Checked Then
                    Dim selectedOption As String = FileModifiedDateOptions.Text
                    If selectedOption = DateAssignFromMetadata Then
                        If FileAssignModifiedDateComboBox.Visible AndAlso FileAssignModifiedDateComboBox.Enabled AndAlso FileAssignModifiedDateComboBox.SelectedItem Is Nothing Then       'user selects a field that doesn't exists in the file.
                            ShowErrorMessage(FileAssignModifiedDateComboBox, ReqFileModifiedDateMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If
                End If

            End If

            If DiscussionBoardPanel.Enabled Then
                If DBLastUpdatedDateCheckBox.Checked Then
                    Dim selectedOption As String = DBLastUpdatedDateOptions.Text
                    If selectedOption = DateAssignFromMetadata Then
                        If DBAssignLastUpdatedDateComboBox.Visible AndAlso DBAssignLastUpdatedDateComboBox.Enabled AndAlso DBAssignLastUpdatedDateComboBox.SelectedItem Is Nothing Then       'user selects a field that doesn't exists in the file.
                            ShowErrorMessage(DBAssignLastUpdatedDateComboBox, ReqDBLastUpdatedDateMsg, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception is logged and execution falls through to Return True, so the step is
            ' then treated as valid.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(VIEW_NAME, NameOf(Validate), ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Import flags are copied from the check boxes first; the panel block below writes them again
    ''' together with the option and field name, and that block runs only when a panel reports
    ''' enabled. MyBase.Save runs in Finally even if writing the settings fails.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            _metadata.ImportFolderCreatedDate = FolderCreatedDateCheckBox.Checked
            _metadata.ImportFolderModifiedDate = FolderModifiedDateCheckBox.Checked
            _metadata.ImportFileCreatedDate = FileCreatedDateCheckBox.Checked
            _metadata.ImportFileModifiedDate = FileModifiedDateCheckBox.Checked
            _metadata.ImportDiscussionBoardLastUpdatedDate = DBLastUpdatedDateCheckBox.Checked


            If (FolderPanel.Enabled Or FilePanel.Enabled Or DiscussionBoardPanel.Enabled) Then

                'save folder system dates
                If FolderCreatedDateCheckBox.Checked Then
                    _metadata.ImportFolderCreatedDate = True
                    ' The match is on the option combo's Text; if it equals neither
                    ' DateCreatedDate nor DateAssignFromMetadata (for example an empty Text), the
                    ' stored option and field name are left unchanged.
                    Select Case FolderCreatedDateOptions.Text
                        Case DateCreatedDate
                            _metadata.FolderCreatedDateOptions = SystemDateUpdateOptions.AssignFromSource
                            _metadata.FolderCreatedDate = String.Empty
                        Case DateAssignFromMetadata
                            _metadata.FolderCreatedDateOptions = SystemDateUpdateOptions.AssignFromMetadataFile
                            ' A hidden field combo stores an empty field name, so the stored
                            ' option is AssignFromMetadataFile with no column named.
                            If FolderAssignCreatedDateCombobox.Visible Then
                                _metadata.FolderCreatedDate = FolderAssignCreatedDateCombobox.Text
                            Else
                                _metadata.FolderCreatedDate = String.Empty
                            End If

                    End Select
                Else
                    ' An unchecked row is saved as NotAssigned with an empty field, which Load
                    ' later turns back into an unchecked box.
                    _metadata.ImportFolderCreatedDate = False
                    _metadata.FolderCreatedDateOptions = SystemDateUpdateOptions.NotAssigned
                    _metadata.FolderCreatedDate = String.Empty
                End If

                If FolderModifiedDateCheckBox.Checked Then
                    _metadata.ImportFolderModifiedDate = True
                    ' Same source/metadata-file mapping as the folder created date.
                    Select Case FolderModifiedDateOptions.Text
                        Case DateCreatedDate
                            _metadata.FolderModifiedDateOptions = SystemDateUpdateOptions.AssignFromSource
                            _metadata.FolderModifiedDate = String.Empty
                        Case DateAssignFromMetadata
                            _metadata.FolderModifiedDateOptions = SystemDateUpdateOptions.AssignFromMetadataFile
                            If FolderAssignModifiedDateComboBox.Visible Then
                                _metadata.FolderModifiedDate = FolderAssignModifiedDateComboBox.Text
                            Else
                                _metadata.FolderModifiedDate = String.Empty
                            End If
                    End Select
                Else
                    _metadata.ImportFolderModifiedDate = False
                    _metadata.FolderModifiedDateOptions = SystemDateUpdateOptions.NotAssigned
                    _metadata.FolderModifiedDate = String.Empty
                End If


                'save file-objects system dates
                If FileCreatedDateCheckBox.Checked Then
                    _metadata.ImportFileCreatedDate = True
                    ' Same mapping for file created dates; with ImportPermissions, Load leaves
                    ' this combo on the source option, so saving then stores AssignFromSource.
                    Select Case FileCreatedDateOptions.Text
                        Case DateCreatedDate
                            _metadata.FileCreatedDateOptions = SystemDateUpdateOptions.AssignFromSource
                            _metadata.FileCreatedDate = String.Empty
                        Case DateAssignFromMetadata
                            _metadata.FileCreatedDateOptions = SystemDateUpdateOptions.AssignFromMetadataFile
                            If FileAssignCreatedDateCombobox.Visible Then
                                _metadata.FileCreatedDate = FileAssignCreatedDateCombobox.Text
                            Else
                                _metadata.FileCreatedDate = String.Empty
                            End If
                    End Select
                Else
                    _metadata.ImportFileCreatedDate = False
                    _metadata.FileCreatedDateOptions = SystemDateUpdateOptions.NotAssigned
                    _metadata.FileCreatedDate = String.Empty
                End If

                If FileModifiedDateCheckBox.Checked Then
                    _metadata.ImportFileModifiedDate = True
                    ' Same mapping for file modified dates.
                    Select Case FileModifiedDateOptions.Text
                        Case DateCreatedDate
                            _metadata.FileModifiedDateOptions = SystemDateUpdateOptions.AssignFromSource
                            _metadata.FileModifiedDate = String.Empty
                        Case DateAssignFromMetadata
                            _metadata.FileModifiedDateOptions = SystemDateUpdateOptions.AssignFromMetadataFile
                            If FileAssignModifiedDateComboBox.Visible Then
                                _metadata.FileModifiedDate = FileAssignModifiedDateComboBox.Text
                            Else
                                _metadata.FileModifiedDate = String.Empty
                            End If
                    End Select
                Else
                    _metadata.ImportFileModifiedDate = False
                    _metadata.FileModifiedDateOptions = SystemDateUpdateOptions.NotAssigned
                    _metadata.FileModifiedDate = String.Empty
                End If

                'save discussion board last updated date
                If DBLastUpdatedDateCheckBox.Checked Then
                    _metadata.ImportDiscussionBoardLastUpdatedDate = True
                    ' Same mapping for the discussion board last-updated date.
                    Select Case DBLastUpdatedDateOptions.Text
                        Case DateCreatedDate
                            _metadata.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.AssignFromSource
                            _metadata.DiscussionBoardLastUpdatedDate = String.Empty
                        Case DateAssignFromMetadata
                            _metadata.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.AssignFromMetadataFile
                            If DBAssignLastUpdatedDateComboBox.Visible Then
                                _metadata.DiscussionBoardLastUpdatedDate = DBAssignLastUpdatedDateComboBox.Text
                            Else
                                _metadata.DiscussionBoardLastUpdatedDate = String.Empty
                            End If
                    End Select
                Else
                    _metadata.ImportDiscussionBoardLastUpdatedDate = False
                    _metadata.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.NotAssigned
                    _metadata.DiscussionBoardLastUpdatedDate = String.Empty
                End If
            End If

        Catch ex As Exception
            ' A failure is logged and the remaining fields keep whatever values they had before
            ' it.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(VIEW_NAME, NameOf(Validate), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Each option combo follows its check box; changing Enabled raises the combo's EnabledChanged
    ''' handler, which then updates the label and value panel of that row.
    ''' </summary>
    Private Sub InvalidateSystemDates()
        FolderCreatedDateOptions.Enabled = FolderCreatedDateCheckBox.Checked
        FolderModifiedDateOptions.Enabled = FolderModifiedDateCheckBox.Checked
        FileCreatedDateOptions.Enabled = FileCreatedDateCheckBox.Checked
        FileModifiedDateOptions.Enabled = FileModifiedDateCheckBox.Checked
        DBLastUpdatedDateOptions.Enabled = DBLastUpdatedDateCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Refreshes both created-date rows, because it is called from either created-date combo's
    ''' SelectedIndexChanged. A row whose combo has no selection is left untouched.
    ''' </summary>
    Private Sub InvalidateCreatedDateOptions()

        Dim IsEnabled As Boolean = FolderCreatedDateOptions.Enabled

        If FolderCreatedDateOptions.SelectedItem IsNot Nothing Then
            Select Case CType(FolderCreatedDateOptions.SelectedItem, String)
                ' Source dates need no field, so the label and value panel are disabled regardless
                ' of the combo's Enabled state.
                Case DateCreatedDate
                    FolderCreatedDateValuePanel.Enabled = False
                    FolderCreatedDateLabel.Enabled = False
                ' Metadata-file dates enable the row only if its option combo is enabled, relabel
                ' it with DateTextOption and show the field combo instead of the text box.
                Case DateAssignFromMetadata
                    FolderCreatedDateValuePanel.Enabled = IsEnabled
                    FolderCreatedDateLabel.Enabled = IsEnabled
                    FolderCreatedDateLabel.Text = DateTextOption
                    FolderAssignCreatedDateCombobox.Visible = True
                    FolderAssignCreatedDateTextBox.Visible = False
            End Select
        End If

        ' Same logic for the file-created row, using that row's own option combo state.
        IsEnabled = FileCreatedDateOptions.Enabled

        If FileCreatedDateOptions.SelectedItem IsNot Nothing Then
            Select Case CType(FileCreatedDateOptions.SelectedItem, String)
                Case DateCreatedDate
                    FileCreatedDateValuePanel.Enabled = False
                    FileCreatedDateLabel.Enabled = False
                Case DateAssignFromMetadata
                    FileCreatedDateValuePanel.Enabled = IsEnabled
                    FileCreatedDateLabel.Enabled = IsEnabled
                    FileCreatedDateLabel.Text = DateTextOption
                    FileAssignCreatedDateCombobox.Visible = True
                    FileAssignCreatedDateTextBox.Visible = False
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Counterpart of InvalidateCreatedDateOptions for the folder and file modified-date rows.
    ''' </summary>
    Private Sub InvalidateModifiedDateOptions()
        Dim IsEnabled As Boolean = FolderModifiedDateOptions.Enabled

        If FolderModifiedDateOptions.SelectedItem IsNot Nothing Then
            Select Case CType(FolderModifiedDateOptions.SelectedItem, String)
                Case DateCreatedDate
                    FolderModifiedDateValuePanel.Enabled = False
                    FolderModifiedDateLabel.Enabled = False
                Case DateAssignFromMetadata
                    FolderModifiedDateValuePanel.Enabled = IsEnabled
                    FolderModifiedDateLabel.Enabled = IsEnabled
                    FolderModifiedDateLabel.Text = DateTextOption
                    FolderAssignModifiedDateComboBox.Visible = True
                    FolderAssignModifiedDateTextBox.Visible = False
            End Select
        End If

        ' File-modified row, using its own option combo's Enabled state.
        IsEnabled = FileModifiedDateOptions.Enabled

        If FileModifiedDateOptions.SelectedItem IsNot Nothing Then
            Select Case CType(FileModifiedDateOptions.SelectedItem, String)
                Case DateCreatedDate
                    FileModifiedDateValuePanel.Enabled = False
                    FileModifiedDateLabel.Enabled = False
                Case DateAssignFromMetadata
                    FileModifiedDateValuePanel.Enabled = IsEnabled
                    FileModifiedDateLabel.Enabled = IsEnabled
                    FileModifiedDateLabel.Text = DateTextOption
                    FileAssignModifiedDateComboBox.Visible = True
                    FileAssignModifiedDateTextBox.Visible = False
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Single-row version for the discussion board; the label uses LastUpdatedTextOption instead of
    ''' DateTextOption.
    ''' </summary>
    Private Sub InvalidateLastUpdatedDateOptions()

        Dim IsEnabled As Boolean = DBLastUpdatedDateOptions.Enabled

        If DBLastUpdatedDateOptions.SelectedItem IsNot Nothing Then
            Select Case CType(DBLastUpdatedDateOptions.SelectedItem, String)
                Case DateCreatedDate
                    DiscussionBoardLastUpdatedValuePanel.Enabled = False
                    DBLastUpdatedDateLabel.Enabled = False
                Case DateAssignFromMetadata
                    DiscussionBoardLastUpdatedValuePanel.Enabled = IsEnabled
                    DBLastUpdatedDateLabel.Enabled = IsEnabled
                    DBLastUpdatedDateLabel.Text = LastUpdatedTextOption
                    DBAssignLastUpdatedDateTextBox.Visible = False
                    DBAssignLastUpdatedDateComboBox.Visible = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Every option combo receives the same two items in the same order, so index 0 is always
    ''' DateCreatedDate and index 1 DateAssignFromMetadata; Load and Save depend on this order.
    ''' </summary>
    Private Sub LoadSystemDateOptions()

        Dim taskType As String = _taskSettings.TaskType



        'the folder types
        FolderCreatedDateOptions.Items.Clear()
        FolderCreatedDateOptions.Items.Add(DateCreatedDate)
        FolderCreatedDateOptions.Items.Add(DateAssignFromMetadata)

        FolderModifiedDateOptions.Items.Clear()
        FolderModifiedDateOptions.Items.Add(DateCreatedDate)
        FolderModifiedDateOptions.Items.Add(DateAssignFromMetadata)

        'the file types
        FileCreatedDateOptions.Items.Clear()
        FileCreatedDateOptions.Items.Add(DateCreatedDate)
        FileCreatedDateOptions.Items.Add(DateAssignFromMetadata)

        FileModifiedDateOptions.Items.Clear()
        FileModifiedDateOptions.Items.Add(DateCreatedDate)
        FileModifiedDateOptions.Items.Add(DateAssignFromMetadata)

        DBLastUpdatedDateOptions.Items.Clear()
        DBLastUpdatedDateOptions.Items.Add(DateCreatedDate)
        DBLastUpdatedDateOptions.Items.Add(DateAssignFromMetadata)
    End Sub

    ''' <summary>
    ''' Empties all five field combos so that a reload does not add each column a second time.
    ''' </summary>
    Private Sub ClearMetadataFileComboBox()
        FolderAssignCreatedDateCombobox.Items.Clear()
        FolderAssignModifiedDateComboBox.Items.Clear()
        FileAssignCreatedDateCombobox.Items.Clear()
        FileAssignModifiedDateComboBox.Items.Clear()
        DBAssignLastUpdatedDateComboBox.Items.Clear()
    End Sub

    ''' <summary>
    ''' Adds the name to all five field combos, keeping their item lists identical;
    ''' SelectMetadataField relies on this to reuse one index across combos.
    ''' </summary>
    Private Sub AddMetadataField(ByVal fieldName As String)
        FolderAssignCreatedDateCombobox.Items.Add(fieldName)
        FolderAssignModifiedDateComboBox.Items.Add(fieldName)
        FileAssignCreatedDateCombobox.Items.Add(fieldName)
        FileAssignModifiedDateComboBox.Items.Add(fieldName)
        DBAssignLastUpdatedDateComboBox.Items.Add(fieldName)
    End Sub

    ''' <summary>
    ''' Picks a default field for each date kind by exact name, falling back to index 0 (the first
    ''' column) when the default name is absent. Because AddMetadataField fills all five combos
    ''' identically, the index found in a folder combo is reused for the matching file combo. For
    ''' example, with columns A, B and C and no column named DefaultCreatedDateField, both
    ''' created-date combos select A.
    ''' </summary>
    Private Sub SelectMetadataField()
        Dim index = 0
        ' Only the folder-created combo's count is tested; the other combos hold the same items,
        ' so an empty list skips every selection and avoids setting SelectedIndex on empty combos.
        If FolderAssignCreatedDateCombobox.Items.Count > 0 Then

            index = FolderAssignCreatedDateCombobox.FindStringExact(DefaultCreatedDateField)
            If index < 0 Then
                index = 0
            End If
            FolderAssignCreatedDateCombobox.SelectedIndex = index
            FileAssignCreatedDateCombobox.SelectedIndex = index

            index = FolderAssignModifiedDateComboBox.FindStringExact(DefaultModifiedDateField)
            If index < 0 Then
                index = 0
            End If
            FolderAssignModifiedDateComboBox.SelectedIndex = index
            FileAssignModifiedDateComboBox.SelectedIndex = index

            index = DBAssignLastUpdatedDateComboBox.FindStringExact(DefaultLastUpdatedDateField)
            If index < 0 Then
                index = 0
            End If
            DBAssignLastUpdatedDateComboBox.SelectedIndex = index
        End If
    End Sub

    ''' <summary>
    ''' FindStringExact ignores case and returns -1 when the name is not found; that case falls back
    ''' to the first field. With an empty list nothing is selected, so Validate can later report the
    ''' missing field.
    ''' </summary>
    Private Sub FindAndSelectMetadataField(ByVal sender As ComboBox, ByVal find As String)
        Try
            Dim index As Integer = sender.FindStringExact(find)
            If index < 0 Then
                index = 0
            End If
            If sender.Items.Count > 0 Then sender.SelectedIndex = index
        Catch ex As Exception
            ' A selection error is logged and the combo keeps its previous selection.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(Load), NAVIGATION, ex.Message)
        End Try
    End Sub
End Class
End Namespace
