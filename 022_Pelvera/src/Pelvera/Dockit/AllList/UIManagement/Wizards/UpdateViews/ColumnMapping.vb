' Provides a wizard step that maps source values to target columns through rows of generated
' controls, plus two content-type pickers and a list of mapping templates. Load fills the shared
' _columnCollection that every grouping combo binds to. processStatusUpdater then lists the
' templates and rebuilds the rows through ClearColumnMappingControls,
' LoadColumnMappingUsingTemplate and LoadMappedColumns. Each row is four ControlPanel entries in
' the order source, target, alternate text, add/remove button, and row 0 holds the file-name
' mapping. _OffWindowUpdate and _isTemplatSelection silence or redirect the change handlers while
' code fills the controls. Save reads the rows back by position into the task settings, and the
' save-as button writes them to a named template.
Imports System.Collections.ObjectModel
Imports System.IO
Imports Pelvera.DMS
Imports Pelvera.DMS.AllList.LibraryTaskWizard
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.UIManagement.Dialogs
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
Public Class ColumnMapping
    Inherits FormView
    Implements IWizardViewTransition

#Region "Constants"

    ''' <summary>
    ''' Group names shown in the grouping combos. The same strings serve as the stored mapping type,
    ''' except that function rows are stored as FUNCTION_BUILDER while their combo group is
    ''' USE_FUNCTION.
    ''' </summary>
    Private Const METADATA_FILE As String = "Metadata File"
    Private Const FILE_PROPERTIES As String = "File Properties"
    Private Const CUSTOM_PROPERTIES As String = "Custom Properties"
    ''' <summary>
    ''' SPECIFIC_VALUE is the type stored for a blank or fixed source. It is also the group name
    ''' that GetFolderContentType pairs with MetadataContentTypeOptions.None.
    ''' </summary>
    Private Const SPECIFIC_VALUE As String = "None"
    Private Const SHAREPOINT_DEFAULT As String = "None"
    Private Const USE_FUNCTION As String = "Use Function"
    Private Const FUNCTION_BUILDER As String = "Function Builder"
    ''' <summary>
    ''' Placeholder item in the function group. Picking it opens the function builder with an empty
    ''' formula, and the result is added as a new item instead of renaming an existing one.
    ''' </summary>
    Private Const NEW_FUNCTION As String = "<new function>"

#End Region

#Region "Variable Declartions"
    ''' <summary>
    ''' The task being edited. Load replaces it with the navigator's copy, and Save, SaveColumns and
    ''' SaveContentTypes write into it.
    ''' </summary>
    Private m_TaskSettings As Updating.Model.TaskSettings
    ''' <summary>
    ''' The template last loaded or created by LoadColumnMappingUsingTemplate,
    ''' SaveColumnMappingTemplate or the Default2 setup. It is set to Nothing while the default
    ''' template is shown.
    ''' </summary>
    Private _mappingSettings As MappingSettings
    ''' <summary>
    ''' Raises ProcessStart for the named steps LoadAllColumns and UpdateColumnMapping, which
    ''' processStatusUpdater_ProcessStart handles.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Private _templateManager As MappingSettings
    ''' <summary>
    ''' SaveColumnMappingTemplate points this at the template's own column list, then clears and
    ''' refills it there.
    ''' </summary>
    Private _columnMappingList As New List(Of MappingColumns)
    ''' <summary>
    ''' Intermediate rows as ColumnInfo. The loading methods build this list and LoadMappedColumns
    ''' turns it into controls; ClearColumnMappingControls empties it before each rebuild.
    ''' </summary>
    Private _mappedColumnsList As New List(Of ColumnInfo)
    'Combo Box Variables
    Private _columnCollection As New ObservableCollection(Of GroupingColumns)
    'List Variables
    Private _PreLoadColumns As New List(Of String)(New String() {GroupingCombobox.DefaultColumn.MODIFIED_ON, GroupingCombobox.DefaultColumn.CREATED_ON, GroupingCombobox.DefaultColumn.CONTENT_TYPE, GroupingCombobox.DefaultColumn.FOLDER_CONTENT_TYPE, GroupingCombobox.DefaultColumn.MODIFIED_BY, GroupingCombobox.DefaultColumn.CREATED_BY, GroupingCombobox.DefaultColumn.SHARED_WITH})
    ''' <summary>
    ''' Targets whose source ValidateControls refuses to leave blank. The _PreLoadColumns list above
    ''' is placed ahead of the metadata columns in the target combos that LoadMappedColumns fills.
    ''' </summary>
    Private _nonEmptyColumns As New List(Of String)(New String() {FileProperties.FileName, GroupingCombobox.DefaultColumn.FILE_DIRECTORY_PATH, GroupingCombobox.DefaultColumn.FULL_PATH, GroupingCombobox.DefaultColumn.MODIFIED_ON, GroupingCombobox.DefaultColumn.CREATED_ON, GroupingCombobox.DefaultColumn.CONTENT_TYPE, GroupingCombobox.DefaultColumn.FOLDER_CONTENT_TYPE, GroupingCombobox.DefaultColumn.MODIFIED_BY})
    ''' <summary>
    ''' Column names read from the task's metadata file. They are offered as sources in the
    ''' metadata-file group and as target suggestions.
    ''' </summary>
    Private _MetadataColumns As New List(Of String)
    ''' <summary>
    ''' Known file property names, filled in the constructor. They form the file-properties group
    ''' and are never added as favourites.
    ''' </summary>
    Private _FileProperties As New List(Of String)
    ''' <summary>
    ''' Custom property names kept across tasks through ColumnManagerSettings.
    ''' AddToFaviouritesCollection appends new names typed as sources.
    ''' </summary>
    Private _favouriteColumns As New List(Of String)
    'Flag and state variables
    Private _isTemplatSelection As Boolean = False
    ''' <summary>
    ''' Persisted favourites store loaded in Load. RetriveFavouriteColumns reads it, and Save
    ''' extends and saves it.
    ''' </summary>
    Private _columnmanager As ColumnManagerSettings
    Private _ResetMode As Boolean
    ''' <summary>
    ''' Set by user edits once loading is done, and by Load for new tasks. Save rewrites the task's
    ''' column mapping only while this is True.
    ''' </summary>
    Private _isColumnMappingTemplateEdited As Boolean = False
    ''' <summary>
    ''' Set when an edit is made outside a template application; Save then clears the stored
    ''' template name. Picking a template resets it.
    ''' </summary>
    Private _isTemplateEditedAndDropDownSelected As Boolean = False
    Private _focused As Boolean = False
    ''' <summary>
    ''' Whether the wizard is creating a new task, read from the parent wizard. A new task never
    ''' takes rows from the stored task settings.
    ''' </summary>
    Private _isnew As Boolean = False
    Private _isAddingColumnMappings As Boolean = False
    ''' <summary>
    ''' False only while Load runs. During that time the handlers ignore changes made by code and
    ''' LockWindowUpdate is skipped; Load's Finally sets it back to True.
    ''' </summary>
    Private _OffWindowUpdate As Boolean = True
    ''' <summary>
    ''' Set by OnButtonClick so LoadMappedColumns can tell whether PerformClick actually raised
    ''' Click.
    ''' </summary>
    Private btnPerformed As Boolean = False

    ''' <summary>
    ''' Never changed in this class, so only _OffWindowUpdate gates template rebuilds in
    ''' columnMappingCombo_SelectedIndexChanged.
    ''' </summary>
    Private _isUpdateColumnMappingTemplateControl As Boolean = True
    ''' <summary>
    ''' Controls of the most recently added row. AddRow replaces them, and OnButtonClick and
    ''' ValidateControlsRow act on them rather than on the row that raised the event.
    ''' </summary>
    Private cboSourceColumns As GroupingCombobox
    Private cboTargetColumns As ComboBox
    Private txtAlternateValue As TextBox
    Private btnUpdater As Button
    ''' <summary>
    ''' Name suffix for generated controls. AddRow moves it past any suffix already in use.
    ''' </summary>
    Private counter As Integer = 0
#End Region

#Region "Constructor codes"
    ''' <summary>
    ''' Handlers for the two content-type combos are attached here, once per instance, so repeated
    ''' Load calls do not attach them twice. _FileProperties is filled before Load needs it to build
    ''' the grouping list.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal settings As Updating.Model.TaskSettings)
        MyBase.New(viewName)

        ' Load replaces this with the navigator's task settings.
        Me.m_TaskSettings = settings
        InitializeComponent()
        _FileProperties.AddRange(New String() _
                         {FileProperties.ExtensionType, FileProperties.FileName, FileProperties.DateNTime.ModifiedDate, FileProperties.DateNTime.CreateDate, FileProperties.Version, FileProperties.Author, FileProperties.Editor, FileProperties.FileType, FileProperties.FileSize, FileProperties.DocIcon, FileProperties.DateNTime.DateCreated, FileProperties.DateNTime.LastAccessDateTime, FileProperties.SharedWith, FileProperties.File_Location, FileProperties.FileUrn, FileProperties.FileSharingHostUrn, FileProperties.Title, FileProperties.FileSubject, FileProperties.Description, FileProperties.FileRating, FileProperties.Keywords, FileProperties.Categories, FileProperties.Department, FileProperties.Related_Dates, FileProperties.Related_People, FileProperties.Related_Addresses, FileProperties.Addressing, FileProperties.Account, FileProperties.InstantMessageAddress, FileProperties.Home_Phone, FileProperties.Work_Phone, FileProperties.Fax_Number, FileProperties.Mobile_Phone_Number, FileProperties.Pager})
        AddHandler Me.CboDocumentContentType.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
        AddHandler Me.cboFolderContentType.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
        AddHandler Me.CboDocumentContentType.SelectionChangeCommitted, AddressOf OnSelecttonCommited
        AddHandler Me.cboFolderContentType.SelectionChangeCommitted, AddressOf OnSelecttonCommited
        AddHandler Me.CboDocumentContentType.TextChanged, AddressOf OnPropertyChanged
        AddHandler Me.cboFolderContentType.TextChanged, AddressOf OnPropertyChanged


    End Sub
#End Region

#Region "Private Function - >Save,Set ="

    ''' <summary>
    ''' Rebuilds the rows for the chosen template. During Load _OffWindowUpdate is False, so the
    ''' SelectedIndex set by LoadColumns does not start a rebuild here. _isTemplatSelection is True
    ''' only for the duration of the StartProcess call, which makes LoadColumnMappingUsingTemplate
    ''' take the template path instead of stored task rows.
    ''' </summary>
    Private Sub columnMappingCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnMappingCombo.SelectedIndexChanged
        Try
            If (_isUpdateColumnMappingTemplateControl And _OffWindowUpdate) Then
                _isTemplatSelection = True
                processStatusUpdater.StartProcess(Me, "UpdateColumnMapping", Me.columnMappingCombo.SelectedItem)
                Me.IsDirty = True
                _isTemplatSelection = False
                ' After a template is picked the rows match it again, so Save keeps the template
                ' name.
                _isTemplateEditedAndDropDownSelected = False

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.columnMappingCombo_SelectedIndexChanged", "SelectedIndexChanged Handler for column mapping template combo control.", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Validates the rows, asks for a new template name, writes the rows to that template and adds
    ''' the name to the template list if it is new. The current names are passed to the dialog so it
    ''' can compare against them.
    ''' </summary>
    Private Sub btnSaveNewColumnTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveNewColumnTemplate.Click
        Try
            If IsColumnMappingValidate() Then
                Dim istrue As Boolean
                istrue = False
                Dim templateName As String
                templateName = String.Empty
                'Forward the user to save as dialog
                Dim existingTemplates As New List(Of String)
                For Each item As Object In Me.columnMappingCombo.Items
                    existingTemplates.Add(item.ToString())
                Next
                Dim dialog As New Dialogs.SaveAsNewTemplete("", existingTemplates, True)
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    istrue = True
                    templateName = dialog.DestinationName
                Else
                    istrue = False
                End If
                If istrue Then
                ' The rows are checked again after the dialog closes. A failure returns before the
                ' wait cursor is set.
                If Not ValidateControls() = True Then
                    Return
                End If
                Cursor.Current = Cursors.WaitCursor
                'Save all the columns to the template
                SaveColumnMappingTemplate(templateName)
                With Me.columnMappingCombo
                    If Not .Items.Contains(templateName) Then
                        .Items.Add(templateName)
                    End If
                End With
                MessageBox.Show("Column mapping template - " + templateName + " created successfully.", "Column Mapping", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Cursor.Current = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Click handler for save as control.", ex.Message)
            Cursor.Current = Cursors.Default
            MessageBox.Show("Column mapping template could not be saved.", "Column Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.IsDirty = True
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies the selected template with _isTemplatSelection set, so the template's mappings
    ''' replace the rows even for an existing task with stored rows. With no template selected,
    ''' ToString throws and the error is only logged.
    ''' </summary>
    Private Sub btnRestoreMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreMapping.Click
        Try
            _isTemplatSelection = True
            processStatusUpdater.StartProcess(Me, "UpdateColumnMapping", Me.columnMappingCombo.SelectedItem.ToString)
            _isTemplatSelection = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Click Handler for Restoring default value.", ex.Message)
        End Try
        Me.IsDirty = True
    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered when the navigator has a previous view.
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last view, or on any view while an existing task is being
            ' edited.
            Return Me.Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips validation of this view.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The order of steps matters. _columnmanager must be loaded before favourites are read, and
    ''' the three name lists must be filled before GroupingInitialization builds _columnCollection.
    ''' Rows are built before the content-type combos are bound. LoadContentTypes runs last because
    ''' applying a template can fill the task's content-type values.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        Try
            Application.EnableVisualStyles()
            Me.m_TaskSettings = DirectCast(Me.Navigator, ITaskContext).TaskSettings
            _isnew = DirectCast(Me.ParentForm, Pelvera.DMS.AllList.LibraryTaskWizard).WizardBaseObject.IsNewTask
            ' Silences the change handlers while code fills the controls.
            _OffWindowUpdate = False
            _columnmanager = ColumnManagerSettings.LoadOrCreate()
            _MetadataColumns.Clear()
            _MetadataColumns.AddRange(RetriveMetadataColumns)
            _favouriteColumns.Clear()
            _favouriteColumns.AddRange(RetriveFavouriteColumns)
            GroupingInitialization()
            'Triggering combogroup selection on content type combo control
            Me.CboDocumentContentType.ValueMember = GroupingCombobox.DATAVALUE
            Me.CboDocumentContentType.DisplayMember = GroupingCombobox.DataText
            Me.CboDocumentContentType.GroupMember = GroupingCombobox.GROUP


            Me.cboFolderContentType.ValueMember = GroupingCombobox.DATAVALUE
            Me.cboFolderContentType.DisplayMember = GroupingCombobox.DataText
            Me.cboFolderContentType.GroupMember = GroupingCombobox.GROUP

            LoadColumns()
            ' Each combo gets its own BindingSource over the shared collection, so selecting in
            ' one does not move the other's position.
            Me.CboDocumentContentType.DataSource = New System.Windows.Forms.BindingSource(_columnCollection, String.Empty)
            Me.cboFolderContentType.DataSource = New System.Windows.Forms.BindingSource(_columnCollection, String.Empty)
            LoadContentTypes()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Load function for column mapping dialog.", ex.Message)
        Finally
            _OffWindowUpdate = True
            Me.IsDirty = True
            ' A new task counts as edited, so its first Save writes the mapping even when nothing
            ' was changed.
            _isColumnMappingTemplateEdited = _isnew
            Me.IsDirty = True
        End Try
    End Sub


    ''' <summary>
    ''' Runs the base checks first, then the row checks of IsColumnMappingValidate. If an exception
    ''' is logged, the function returns its default value, False.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try

            If MyBase.Validate() <> True Then
                Validate = False
                Exit Function

            End If

            If IsColumnMappingValidate() Then
                Validate = True
                Exit Function
            Else
                Validate = False

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Validation info.", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns favourites that are not yet in the column manager's list, skipping empty names. The
    ''' comparison is case-sensitive with the invariant culture. The query is deferred, so it is
    ''' evaluated only when Save's AddRange enumerates it.
    ''' </summary>
    Private Function CollectValidFavourites() As System.Collections.Generic.IEnumerable(Of String)


        Dim validFilePropColumns = From fileCol In _favouriteColumns _
                                      Where Not _columnmanager.ColumnManager.Columns.Contains(fileCol, StringComparer.InvariantCulture) And Not String.IsNullOrEmpty(fileCol) _
                                      Select fileCol

        Return validFilePropColumns

    End Function


    ''' <summary>
    ''' Marks the task as using column mapping and records the selected template. The row mapping
    ''' and favourites are written only while _isColumnMappingTemplateEdited is set. Content types
    ''' are written on every call unless an earlier step throws. MyBase.Save runs in every case from
    ''' the Finally.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            'Global task settings entries
            Me.m_TaskSettings.Lookup.MappingOption = 1
            Me.m_TaskSettings.Lookup.MetadataOption = MetadataOptions.ColumnMapping

            Dim ColumnMappingTemplateName As String = String.Empty
            ' Throws when no template is selected; the Catch logs it and the rest of this Try is
            ' skipped.
            ColumnMappingTemplateName = Me.columnMappingCombo.SelectedItem.ToString()
            Me.m_TaskSettings.Lookup.TemplateName = ColumnMappingTemplateName

            If _isColumnMappingTemplateEdited = True Then
                ' An edit made outside a template application means the rows no longer equal a
                ' named template, so the stored name is cleared.
                If _isTemplateEditedAndDropDownSelected Then
                    Me.m_TaskSettings.Lookup.TemplateName = String.Empty

                End If
                MappingSave()

                'append valid favourties to the property collection
                _columnmanager.ColumnManager.Columns.AddRange(CollectValidFavourites)
                'save favourites
                _columnmanager.Save()

                _isColumnMappingTemplateEdited = False
            End If
            SaveContentTypes()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.Save", "saving the settings", ex.Message)
        Finally

            MyBase.Save()

        End Try


    End Sub
    ''' <summary>
    ''' Stores each content-type combo as a value plus an option. A grouped item stores its Display,
    ''' with the option derived from its group name; the blank item, no selection, or free text
    ''' stores the typed text as specific. Example: an item with group METADATA_FILE and display X
    ''' stores X with SpecificColumn.
    ''' </summary>
    Private Sub SaveContentTypes()

        If Me.CboDocumentContentType.SelectedItem IsNot Nothing Then
            Dim col As GroupingColumns = DirectCast(Me.CboDocumentContentType.SelectedItem, GroupingColumns)
            If col IsNot Nothing Then
                If col.Group <> String.Empty Then
                    'Column will be of metadata file,file property or custom properties
                    If col.Display = String.Empty Then
                        ' A grouped item with an empty Display keeps the typed text with option
                        ' None.
                        m_TaskSettings.Metadata.FileContentType = Me.CboDocumentContentType.Text
                        m_TaskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.None
                    Else
                        m_TaskSettings.Metadata.FileContentType = col.Display
                        m_TaskSettings.Metadata.FileContentTypeOption = GetFolderContentType(col.Group)
                    End If

                Else
                    m_TaskSettings.Metadata.FileContentType = Me.CboDocumentContentType.Text
                    m_TaskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.specific

                End If

            Else
                m_TaskSettings.Metadata.FileContentType = Me.CboDocumentContentType.Text
                m_TaskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.specific
            End If
        Else
            m_TaskSettings.Metadata.FileContentType = Me.CboDocumentContentType.Text
            m_TaskSettings.Metadata.FileContentTypeOption = MetadataContentTypeOptions.specific
        End If
        If Me.cboFolderContentType.SelectedItem IsNot Nothing Then
            Dim col As GroupingColumns = DirectCast(Me.cboFolderContentType.SelectedItem, GroupingColumns)
            If col IsNot Nothing Then
                If col.Group <> String.Empty Then
                    'Column will be of metadata file,file property or custom properties

                    m_TaskSettings.Metadata.FolderContentType = col.Display
                    m_TaskSettings.Metadata.FolderContentTypeOption = GetFolderContentType(col.Group)

                Else
                    m_TaskSettings.Metadata.FolderContentType = Me.cboFolderContentType.Text
                    m_TaskSettings.Metadata.FolderContentTypeOption = MetadataContentTypeOptions.specific

                End If

            Else
                m_TaskSettings.Metadata.FolderContentType = Me.cboFolderContentType.Text
                m_TaskSettings.Metadata.FolderContentTypeOption = MetadataContentTypeOptions.specific
            End If
        Else
            m_TaskSettings.Metadata.FolderContentType = Me.cboFolderContentType.Text
            m_TaskSettings.Metadata.FolderContentTypeOption = MetadataContentTypeOptions.specific
        End If
    End Sub

    ''' <summary>
    ''' Must run after both combos are bound. A Nothing value leaves that combo as it was bound.
    ''' </summary>
    Private Sub LoadContentTypes()
        If m_TaskSettings.Metadata.FileContentType IsNot Nothing Then
            LoadContentType(m_TaskSettings.Metadata.FileContentTypeOption, m_TaskSettings.Metadata.FileContentType, Me.CboDocumentContentType)
        End If

        If m_TaskSettings.Metadata.FolderContentType IsNot Nothing Then
            LoadContentType(m_TaskSettings.Metadata.FolderContentTypeOption, m_TaskSettings.Metadata.FolderContentType, Me.cboFolderContentType)
        End If
    End Sub
    ''' <summary>
    ''' Maps a stored option to the group name used in _columnCollection. Specific, None and any
    ''' other value give SPECIFIC_VALUE.
    ''' </summary>
    Private Function GetFolderContentType(ByVal folderCT As MetadataContentTypeOptions) As String
        Dim result As String = SPECIFIC_VALUE
        Select Case folderCT

            Case MetadataContentTypeOptions.SpecificColumn
                result = METADATA_FILE
            Case MetadataContentTypeOptions.Default
                result = FILE_PROPERTIES
            Case MetadataContentTypeOptions.Function
                result = USE_FUNCTION
            Case MetadataContentTypeOptions.CustomProperties
                result = CUSTOM_PROPERTIES
            Case MetadataContentTypeOptions.None

        End Select
        Return result
    End Function

    ''' <summary>
    ''' Reverse of the overload above. FUNCTION_BUILDER, the name stored for function rows, also
    ''' maps to Function, and an unknown name gives None.
    ''' </summary>
    Private Function GetFolderContentType(ByVal folderCT As String) As MetadataContentTypeOptions
        Dim result As MetadataContentTypeOptions = MetadataContentTypeOptions.None
        Select Case folderCT
            Case SPECIFIC_VALUE
                result = MetadataContentTypeOptions.None
            Case METADATA_FILE
                result = MetadataContentTypeOptions.SpecificColumn
            Case FILE_PROPERTIES
                result = MetadataContentTypeOptions.Default
            Case USE_FUNCTION, FUNCTION_BUILDER
                result = MetadataContentTypeOptions.Function
            Case CUSTOM_PROPERTIES
                result = MetadataContentTypeOptions.CustomProperties

        End Select
        Return result
    End Function

    ''' <summary>
    ''' Selects the stored value in comboBox. For a grouped option it looks for the item whose group
    ''' and display both match. If the value is missing, for example a metadata column no longer in
    ''' the file, it adds an item for it, rebinds both combos so the item appears, and selects it.
    ''' None and specific options show the value as free text with no item selected.
    ''' </summary>
    Private Sub LoadContentType(ByVal groupname As MetadataContentTypeOptions, ByVal value As String, ByVal comboBox As GroupingCombobox)
        Try
            If groupname <> MetadataContentTypeOptions.None AndAlso groupname <> MetadataContentTypeOptions.specific Then
                        Dim result As IEnumerable(Of GroupingColumns) = (From filterCol In _columnCollection _
                                              Where filterCol.Group = GetFolderContentType(groupname) And filterCol.Display = value _
                                              Select filterCol).ToList()
                        If result.Count > 0 Then
                            comboBox.SelectedItem = result.FirstOrDefault()
                            comboBox.HighlightIndex = comboBox.Items.IndexOf(result.FirstOrDefault())
                        Else
                            Dim defaultColumnType As Integer = IIf(True, ColumnType.SharePointDefaultColumns, ColumnType.UserDefinedColumns)
                            _columnCollection.Add(SetGroupingColumns(GetFolderContentType(groupname), value))
                            ' The combo being loaded is rebound without restoring its old
                            ' selection, because its selection is set next. The other combo keeps
                            ' its selection with its handler detached.
                            LoadContentTypeCombos(Me.CboDocumentContentType, IIf(comboBox Is Me.CboDocumentContentType, False, True))
                            LoadContentTypeCombos(Me.cboFolderContentType, IIf(comboBox Is Me.cboFolderContentType, False, True))
                            Dim result1 As IEnumerable(Of GroupingColumns) = (From filterCol In _columnCollection _
                                              Where filterCol.Group = GetFolderContentType(groupname) And filterCol.Display = value _
                                              Select filterCol).ToList()
                            If result1.Count > 0 Then
                                comboBox.SelectedItem = result1.FirstOrDefault()
                                comboBox.HighlightIndex = comboBox.Items.IndexOf(result1.FirstOrDefault())
                            Else
                                comboBox.SelectedItem = Nothing
                                comboBox.Text = value
                            End If

                        End If

            Else
                comboBox.SelectedItem = Nothing
                comboBox.Text = value
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.Save", "Loading content types", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds a grouping combo to a new BindingSource over _columnCollection, so items added since
    ''' the last bind appear. With remove set, OnContenttypeSelectionChanged is detached while the
    ''' previous item is reselected and reattached in the outer Finally, so restoring does not
    ''' reopen the function builder. If no item ends up selected, the text from before the rebind is
    ''' put back.
    ''' </summary>
    Private Sub LoadContentTypeCombos(ByVal Control As Control, ByVal remove As Boolean)
        Dim combo As GroupingCombobox
        Dim tempValue As String = String.Empty
        Try

            If TypeOf Control Is GroupingCombobox Then
                combo = DirectCast(Control, GroupingCombobox)

                ' Selection and text are captured first because replacing DataSource changes the
                ' items and the selection.
                Dim col As GroupingColumns = DirectCast(combo.SelectedItem, GroupingColumns)
                tempValue = combo.Text
                combo.ValueMember = GroupingCombobox.DATAVALUE
                combo.DisplayMember = GroupingCombobox.DataText
                combo.GroupMember = GroupingCombobox.GROUP
                combo.DataSource = New System.Windows.Forms.BindingSource(_columnCollection, String.Empty)

                If remove Then
                    Try
                        RemoveHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                        combo.SelectedItem = col
                        combo.HighlightIndex = combo.Items.IndexOf(col)
                    Catch ex As Exception

                    Finally
                        If combo.SelectedItem Is Nothing AndAlso String.IsNullOrEmpty(combo.Text) Then
                            combo.Text = tempValue
                        End If

                    End Try
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.Save", "Loads the contentype for controls", ex.Message)
        Finally
            If remove AndAlso combo IsNot Nothing AndAlso TypeOf combo Is GroupingCombobox Then
                AddHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
            End If
            If combo IsNot Nothing AndAlso combo.SelectedItem Is Nothing Then
                combo.Text = tempValue
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reacts only to user changes after Load that are not part of a template application. Choosing
    ''' a function item opens FunctionBuilder with the current text. On OK the formula selects an
    ''' existing item with the same text, renames the chosen item, or is added as a new item. On
    ''' Cancel the previous function, or the blank item, is reselected. Every handled change marks
    ''' the mapping edited.
    ''' </summary>
    Private Sub OnContenttypeSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _OffWindowUpdate And Not _isTemplatSelection Then
                Dim col As GroupingColumns
                col = New GroupingColumns
                Dim combo As GroupingCombobox = DirectCast(sender, GroupingCombobox)
                Dim column As GroupingColumns
                If combo IsNot Nothing AndAlso combo.SelectedItem IsNot Nothing Then
                    Dim actualColumn As GroupingColumns = DirectCast(combo.SelectedItem, GroupingColumns)
                    If actualColumn IsNot Nothing And String.Equals(actualColumn.Group, USE_FUNCTION, StringComparison.InvariantCultureIgnoreCase) Then

                        Dim formulaBuilder As FunctionBuilder
                        Dim tempFormula As String = combo.Text
                        ' Example: the text "<new function>" gives an empty starting formula. Any
                        ' other text, such as a formula chosen earlier, is passed in for editing.
                        tempFormula = IIf(tempFormula IsNot Nothing And Not String.Equals(tempFormula, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase), tempFormula, "")
                        Dim value As String = String.Empty
                        formulaBuilder = New FunctionBuilder(tempFormula, value)


                        If formulaBuilder.ShowDialog(Me) = DialogResult.OK Then
                            If Not String.Equals(actualColumn.Display, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase) Then
                                ' TrimStart removes every leading '=' and Display is compared
                                ' ordinally. So "=LEN(x)" becomes "LEN(x)" and matches only an
                                ' item with that exact case.
                                column = (From filterCol In _columnCollection _
                                             Where filterCol.Group = USE_FUNCTION And String.Equals(filterCol.Display, formulaBuilder.Formula.TrimStart("=")) _
                                             Select filterCol).ToList().FirstOrDefault()
                                If column IsNot Nothing Then
                                    col = column
                                Else
                                    ' No item has the new text, so the first function item sharing
                                    ' the chosen item's Value is renamed in place, and the chosen
                                    ' item stays selected.
                                    Dim result As GroupingColumns = (From filterCol In _columnCollection _
                                            Where filterCol.Group = USE_FUNCTION And filterCol.Value = actualColumn.Value _
                                            Select filterCol).FirstOrDefault()
                                    result.Display = formulaBuilder.Formula.TrimStart("=")
                                    col = actualColumn

                                End If
                            Else
                                Dim column1 As GroupingColumns = (From filterCol In _columnCollection _
                                             Where filterCol.Group = USE_FUNCTION And String.Equals(filterCol.Display, formulaBuilder.Formula.TrimStart("=")) _
                                             Select filterCol).ToList().FirstOrDefault()
                                If column1 IsNot Nothing Then
                                    col = column1
                                Else
                                    ' SetGroupingColumns gives the new item a Value equal to the
                                    ' collection count before it is added.
                                    col = SetGroupingColumns(USE_FUNCTION, formulaBuilder.Formula.TrimStart("="))
                                    _columnCollection.Add(col)
                                End If
                            End If
                            'Show Source columns info in Target combobox
                            LoadAllComboColumns(-1)
                            ' The content-type combos are rebound so a new or renamed function
                            ' appears in both. The sender is rebound without restoring its old
                            ' selection because that selection is set just below.
                            LoadContentTypeCombos(Me.CboDocumentContentType, IIf(combo Is Me.CboDocumentContentType, False, True))
                            LoadContentTypeCombos(Me.cboFolderContentType, IIf(combo Is Me.cboFolderContentType, False, True))
                            Try
                                ' Detaching the handler keeps this selection from reopening the
                                ' builder.
                                RemoveHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                                combo.SelectedItem = col
                                combo.HighlightIndex = combo.Items.IndexOf(col)


                            Catch ex As Exception
                            Finally
                                AddHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                            End Try
                        Else
                            Try
                                RemoveHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                                If Not String.IsNullOrEmpty(actualColumn.Display) And Not String.Equals(actualColumn.Display, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase) Then
                                    combo.SelectedItem = actualColumn
                                    combo.HighlightIndex = combo.Items.IndexOf(actualColumn)
                                Else
                                    ' Cancelling on the placeholder selects the blank item, whose
                                    ' Display and Group are both empty.
                                    combo.SelectedItem = (From column1 In _columnCollection _
                                         Where column1.Display = String.Empty And column1.Group = String.Empty _
                                         Select column1).FirstOrDefault()
                                End If

                            Catch
                            Finally
                                AddHandler combo.SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                            End Try
                        End If
                    End If
                End If
                _isColumnMappingTemplateEdited = True
                _isTemplateEditedAndDropDownSelected = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.Save", "SelectedIndexChanged handler for content type combos.", ex.Message)

        Finally
            Me.IsDirty = True
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds _columnCollection in display order: the blank item, favourites under
    ''' CUSTOM_PROPERTIES, file properties, the function placeholder, then metadata-file columns.
    ''' Each item's Value is its position at insertion, set by SetGroupingColumns. Example: with two
    ''' favourites, the first file property gets Value 3.
    ''' </summary>
    Private Function GroupingInitialization()
        Me._columnCollection.Clear()
        Me._columnCollection.Add(SetGroupingColumns(String.Empty, String.Empty))
        For Each column As String In Me._favouriteColumns
            Me._columnCollection.Add(SetGroupingColumns(CUSTOM_PROPERTIES, column))
        Next
        'Load All file properites in combobox
        For Each fileProperty As String In Me._FileProperties
            Me._columnCollection.Add(SetGroupingColumns(FILE_PROPERTIES, fileProperty))
        Next
        Me._columnCollection.Add(SetGroupingColumns(USE_FUNCTION, NEW_FUNCTION))
        'Load the metadata columns into combobox
        For Each metaColumns As String In Me._MetadataColumns
            Me._columnCollection.Add(SetGroupingColumns(METADATA_FILE, metaColumns))
        Next


    End Function


    ''' <summary>
    ''' This fills the template list, then builds the rows for the task's stored template name.
    ''' Selecting that template (or item 0) does not rebuild the rows by itself, because
    ''' _OffWindowUpdate is still False during Load.
    ''' </summary>
    Private Sub LoadColumns()
        Try
            Dim index As Integer
            ' The template list is filled first so the stored template name can be found in it.
            processStatusUpdater.StartProcess(Me, "LoadAllColumns", Nothing)
            Me.ColumnMappingPanel.Enabled = True
            ' index stays 0 when the task has no template name or the name is not listed.
            If Not String.IsNullOrEmpty(m_TaskSettings.Lookup.TemplateName) AndAlso Me.columnMappingCombo.Items.Contains(m_TaskSettings.Lookup.TemplateName) Then
                index = Me.columnMappingCombo.Items.IndexOf(m_TaskSettings.Lookup.TemplateName)
            End If
            Me.columnMappingCombo.SelectedIndex = index
            ' The stored name is passed even when it is empty; ClearColumnMappingControls then
            ' falls back to the default template.
            processStatusUpdater.StartProcess(Me, "UpdateColumnMapping", m_TaskSettings.Lookup.TemplateName)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Updating Columns.", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This returns an empty list when Lookup.Columns is Nothing. Otherwise it returns a new list
    ''' holding Metadata.Columns.
    ''' </summary>
    Private Function RetriveMetadataColumns() As List(Of String)
        Dim metadataColumns As New List(Of String)
        If Me.m_TaskSettings.Lookup.Columns IsNot Nothing Then
            metadataColumns.AddRange(Me.m_TaskSettings.Metadata.Columns.Select(Function(e As String) e).ToArray)
        End If

        Return metadataColumns
    End Function


    ''' <summary>
    ''' Returns a copy of the column manager's names, or an empty list before _columnmanager is
    ''' loaded.
    ''' </summary>
    Private Function RetriveFavouriteColumns() As List(Of String)
        Dim favouriteColumns As New List(Of String)
        If _columnmanager IsNot Nothing Then
            favouriteColumns.AddRange(_columnmanager.ColumnManager.Columns)
        End If

        Return favouriteColumns
    End Function

    ''' <summary>
    ''' Rebuilds the row controls from scratch. It disposes every row control, refills
    ''' _mappedColumnsList from the template or the stored task rows, resets counter so names start
    ''' again at 0, and creates the rows. Outside Load the container's redraw is locked meanwhile,
    ''' and the Finally unlocks it even if loading fails.
    ''' </summary>
    Private Sub ClearColumnMappingControls(ByVal templateName As String)
        Try

            _isnew = DirectCast(Me.ParentForm, Pelvera.DMS.AllList.LibraryTaskWizard).WizardBaseObject.IsNewTask
            If _OffWindowUpdate Then
                GridView.LockWindowUpdate(Me.ColumnMappingContainer.Handle)
            End If
            ' The controls are copied to an array first because disposing a control removes it
            ' from the collection being enumerated.
            For Each oldControl As Control In Me.ControlPanel.Controls.Cast(Of Control)().ToArray()
                oldControl.Dispose()
            Next
            Me.ControlPanel.Controls.Clear()
            _mappedColumnsList.Clear()
            ' Nothing or an empty name falls back to the default template.
            If (templateName Is Nothing Or String.IsNullOrEmpty(templateName)) Then
                LoadColumnMappingUsingTemplate(TaskManager.DEFAULT_TEMPLATE)
            Else
                LoadColumnMappingUsingTemplate(templateName)

            End If
            counter = 0
            LoadMappedColumns()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Clearing column mapping controls.", ex.Message)
        Finally
            If _OffWindowUpdate Then
                GridView.LockWindowUpdate(IntPtr.Zero)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills _mappedColumnsList. An existing task with stored rows uses those rows unless a
    ''' template is being applied. Otherwise a named template is loaded, copied into the task and
    ''' saved, and its file-name row and columns are added; the default template gives a single
    ''' file-name row. Unless stored rows were used or the template is Default2, one row per
    ''' metadata-file column is then appended.
    ''' </summary>
    Private Sub LoadColumnMappingUsingTemplate(ByVal templateName As String)
        Dim isTaskPopulated As Boolean = False
        Try
            _isnew = DirectCast(Me.ParentForm, Pelvera.DMS.AllList.LibraryTaskWizard).WizardBaseObject.IsNewTask

            'verifying the existing tasksettings has property entries in Metadata if task is not New
            If Not _isnew And Me.m_TaskSettings.Metadata.columnMapping.Count > 0 And Not _isTemplatSelection Then
                'Retreiving the value from the task settings entries
                isTaskPopulated = AssignTaskSettingsRows()
            Else
                If templateName <> TaskManager.DEFAULT_TEMPLATE Then
                    'load a template
                    _mappingSettings = MappingSettings.CreateInstance(templateName, False)

                    ' The template is copied into the task, and the task saved, only when
                    ' MappingSettings reports it as an existing saved template.
                    If Not String.IsNullOrEmpty(templateName) And MappingSettings.IsSavedExistingTemplate Then
                        Me.m_TaskSettings.SaveTemplateMappingToTaskMapping(_mappingSettings)
                        m_TaskSettings.Save(False)
                    End If
                Else
                    _mappingSettings = Nothing
                End If

                If _mappingSettings IsNot Nothing Then
                    Dim altername As String = String.Empty
                    ' The text for leaving values unchanged becomes an empty alternate.
                    altername = IIf(String.Equals(_mappingSettings.MetadataSettings.AlternateFileName, "Leave existing values unchanged", StringComparison.InvariantCultureIgnoreCase), "", _mappingSettings.MetadataSettings.AlternateFileName)

                    ' The template's file-name source goes first so it becomes row 0. SaveColumns
                    ' and the locking in LoadMappedColumns treat row 0 as the file-name row.
                    AssignColumnMappingValue(FileProperties.FileName, _mappingSettings.MetadataSettings.FileName, altername, GetDefaultValues(_mappingSettings.MetadataSettings.FileNameOption, 0), True)
                    For Each column As MappingColumns In _mappingSettings.ColumnMapping.Columns
                        Try
                            Dim type As String = String.Empty
                            ' Only the five known type names are kept. Any other name, including
                            ' USE_FUNCTION, becomes an empty string, which
                            ' AssignColumnMappingValue treats as a default source.
                            Select Case column.type
                                Case SPECIFIC_VALUE
                                    type = SPECIFIC_VALUE
                                Case METADATA_FILE
                                    type = METADATA_FILE
                                Case FILE_PROPERTIES
                                    type = FILE_PROPERTIES
                                Case CUSTOM_PROPERTIES
                                    type = CUSTOM_PROPERTIES
                                Case FUNCTION_BUILDER
                                    type = FUNCTION_BUILDER
                            End Select
                            AssignColumnMappingValue(column.Destination, column.Source, column.DefaultValue, type, False)
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Load the mapping data from the template into collection", ex.Message)
                        End Try
                    Next
                    Try
                        ' Template content types are copied only when the task has none, and any
                        ' error here is swallowed.
                        If Not String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileContentType) AndAlso String.IsNullOrEmpty(Me.m_TaskSettings.Metadata.FileContentType) Then
                            Me.m_TaskSettings.Metadata.FileContentType = _mappingSettings.MetadataSettings.FileContentType
                            Me.m_TaskSettings.Metadata.FileContentTypeOption = CInt(_mappingSettings.MetadataSettings.FileContentTypeOption)

                        End If
                        If Not String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderContentType) AndAlso String.IsNullOrEmpty(Me.m_TaskSettings.Metadata.FolderContentType) Then
                            Me.m_TaskSettings.Metadata.FolderContentType = _mappingSettings.MetadataSettings.FolderContentType
                            Me.m_TaskSettings.Metadata.FolderContentTypeOption = CInt(_mappingSettings.MetadataSettings.FolderContentTypeOption)
                        End If
                    Catch ex As Exception

                    End Try

                Else
                    'Assign the default values
                    InitializeBlankColumns()

                End If
            End If
            ' Example: applying a named template for a new task whose metadata file has columns A
            ' and B adds the rows A→A and B→B after the template rows.
            If Not isTaskPopulated AndAlso Not String.Equals(templateName, "Default2", StringComparison.InvariantCultureIgnoreCase) Then
                'load the selected columns
                PopulateSelectedColumns()

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Column loading template", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one ColumnInfo to _mappedColumnsList. The kind follows isDefaultColumn and the
    ''' origin follows the type name; an unknown or empty type leaves ColumnFrom.SPDefault. The text
    ''' for unchanged values becomes an empty alternate. A failure is logged and the row is dropped.
    ''' </summary>
    Private Sub AssignColumnMappingValue(ByVal name As String, ByVal value As String, ByVal alternate As String, ByVal type As String, ByVal isDefaultColumn As Boolean)
        Try

            Dim columnKind As ColumnType = IIf(isDefaultColumn, ColumnType.SharePointDefaultColumns, ColumnType.UserDefinedColumns)

            Dim columnSource As ColumnFrom = ColumnFrom.SPDefault
            Select Case type
                Case SPECIFIC_VALUE
                    columnSource = ColumnFrom.SPDefault
                Case METADATA_FILE
                    columnSource = ColumnFrom.MetadataFile
                Case FILE_PROPERTIES
                    columnSource = ColumnFrom.FileProperties
                Case CUSTOM_PROPERTIES
                    columnSource = ColumnFrom.CustomProperties
                Case FUNCTION_BUILDER
                    columnSource = ColumnFrom.UseFunction
            End Select
            If String.Equals(alternate, "Leave existing values unchanged", StringComparison.InvariantCultureIgnoreCase) Then
                alternate = ""
            End If
            _mappedColumnsList.Add(New ColumnInfo(value, name, alternate, columnKind, columnSource))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Assigning column mapping value", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the task's stored mappings into rows. It returns True when the stored list has any
    ''' entry, even if every entry is skipped. Entries with no target are skipped. Metadata-file
    ''' entries whose source is no longer among the task's metadata columns are dropped; for
    ''' example, a source "Region" removed from the file.
    ''' </summary>
    Private Function AssignTaskSettingsRows() As Boolean
        Dim isTrue As Boolean = False
        For Each de As Pelvera.Dockit.AllList.Updating.Model.ColumnMapping In m_TaskSettings.Metadata.columnMapping
            isTrue = True
            If Not String.IsNullOrEmpty(de.Target) Then
                Dim isdefaultColumn As Boolean
                ' Targets matching these eight names, compared case-insensitively, are marked as
                ' default columns.
                isdefaultColumn = IIf(de.Target.Equals(FileProperties.FileName, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.FILE_DIRECTORY_PATH, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.MODIFIED_ON, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.FULL_PATH, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.CREATED_ON, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.MODIFIED_BY, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.CREATED_BY, StringComparison.InvariantCultureIgnoreCase) Or de.Target.Equals(GroupingCombobox.DefaultColumn.SHARED_WITH, StringComparison.InvariantCultureIgnoreCase), True, False)

                If String.Equals(de.Type, METADATA_FILE, StringComparison.InvariantCultureIgnoreCase) Then
                    If m_TaskSettings.Metadata.Columns.Contains(de.Source) Then
                        AssignColumnMappingValue(de.Target, de.Source, de.Default, de.Type, isdefaultColumn)
                    End If
                Else
                    AssignColumnMappingValue(de.Target, de.Source, de.Default, de.Type, isdefaultColumn)
                End If
                ' Content-type targets fill the task's content types only when _mappingSettings
                ' has one and the task has none. Any exception inside is swallowed, so the loop
                ' continues.
                Try
                    If de.Target.Equals(GroupingCombobox.DefaultColumn.CONTENT_TYPE) AndAlso Not String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileContentType) AndAlso String.IsNullOrEmpty(Me.m_TaskSettings.Metadata.FileContentType) Then
                        Me.m_TaskSettings.Metadata.FileContentType = de.Source
                        Me.m_TaskSettings.Metadata.FileContentTypeOption = GetFolderContentType(de.Type)
                    End If
                    If de.Target.Equals(GroupingCombobox.DefaultColumn.FOLDER_CONTENT_TYPE) AndAlso Not String.IsNullOrEmpty(_mappingSettings.MetadataSettings.FolderContentType) AndAlso String.IsNullOrEmpty(Me.m_TaskSettings.Metadata.FolderContentType) Then
                        Me.m_TaskSettings.Metadata.FolderContentType = de.Source
                        Me.m_TaskSettings.Metadata.FolderContentTypeOption = GetFolderContentType(de.Type)

                    End If

                Catch ex As Exception

                End Try

            End If
        Next
        Return isTrue
    End Function
    ''' <summary>
    ''' Creates the row controls for _mappedColumnsList. The first entry creates row 0 with AddRow.
    ''' Each entry then fills the current row and clicks its button, which adds the next row, so N
    ''' entries give N filled rows plus one empty trailing row. Source items missing from
    ''' _columnCollection are added first so they can be selected. Afterwards some of the first rows
    ''' are locked.
    ''' </summary>
    Private Sub LoadMappedColumns()
        Try
        Dim index As Integer = 1
        ' The function items are reset to those the rows use before any row binds.
        PreparePopulation()

        For Each information As ColumnInfo In Me._mappedColumnsList
            If index = 1 Then
                AddRow(information.TargetName)
            End If
            Dim stype As String = SPECIFIC_VALUE

            Select Case information.From

                Case ColumnFrom.SPDefault
                    stype = SPECIFIC_VALUE
                Case ColumnFrom.MetadataFile
                    stype = METADATA_FILE
                Case ColumnFrom.FileProperties
                    stype = FILE_PROPERTIES
                Case ColumnFrom.CustomProperties
                    stype = CUSTOM_PROPERTIES
                Case ColumnFrom.UseFunction
                    stype = USE_FUNCTION
                Case ColumnFrom.[Specific]
                    stype = SPECIFIC_VALUE
            End Select
            ' Target suggestions are rebuilt here, with the preloaded default names ahead of the
            ' metadata columns. AddRow alone offers only the metadata columns.
            Me.cboTargetColumns.Items.Clear()
            Me.cboTargetColumns.Items.AddRange(Me._PreLoadColumns.ToArray)
            Me.cboTargetColumns.Items.AddRange(Me._MetadataColumns.ToArray)
            Me.cboTargetColumns.Text = information.TargetName
            Me.txtAlternateValue.Text = information.AlternateValue

            Try
                ' Example: a file-property source named X looks for the item in group
                ' FILE_PROPERTIES with display X. If it is absent the item is added and then
                ' selected. A default source adds nothing, so it stays as plain text.
                Dim listresult As List(Of GroupingColumns) = (From filteredColumn As GroupingColumns In _columnCollection _
                                     Where filteredColumn.Group = stype And filteredColumn.Display = information.SourceName _
                                     Select filteredColumn).ToList()


                If listresult.Count > 0 Then
                    Me.cboSourceColumns.SelectedItem = listresult.FirstOrDefault
                    Me.cboSourceColumns.HighlightIndex = Me.cboSourceColumns.Items.IndexOf(listresult.FirstOrDefault)
                Else
                    AddColumnCollectionAndUpdate(information, -1)
                    listresult = (From filteredColumn As GroupingColumns In _columnCollection _
                                         Where filteredColumn.Group = stype And filteredColumn.Display = information.SourceName _
                                         Select filteredColumn).ToList()
                    If listresult.Count > 0 Then
                        Me.cboSourceColumns.SelectedItem = listresult.FirstOrDefault()
                        Me.cboSourceColumns.HighlightIndex = Me.cboSourceColumns.Items.IndexOf(listresult.FirstOrDefault)
                    Else
                        Me.cboSourceColumns.SelectedItem = Nothing
                        Me.cboSourceColumns.Text = information.SourceName

                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Loading mapped columns.", ex.Message)
            End Try

            ' Tagging the button with the next entry's target lets OnButtonClick pass that target
            ' to AddRow.
            Dim currentInfoIndex As Integer = Me._mappedColumnsList.IndexOf(information)
            If currentInfoIndex < Me._mappedColumnsList.Count - 1 Then
                Dim nextInformation As ColumnInfo = Me._mappedColumnsList(currentInfoIndex + 1)
                btnUpdater.Tag = nextInformation.TargetName
            End If
            ' PerformClick raises Click only when the button can be selected, which is not the
            ' case while it is not yet visible. btnPerformed shows whether Click ran; if not,
            ' OnButtonClick is called directly so the next row is still added.
            btnUpdater.PerformClick()
            If Not btnPerformed Then
                OnButtonClick(btnUpdater, Nothing)
                btnPerformed = False
            Else
                btnPerformed = False
            End If


            index = index + 1

        Next
        ' index is one more than the number of entries processed. For Default2 with at least two
        ' entries, the source, target and button of the first three rows (positions 0–3, 4–7,
        ' 8–11) are disabled. Otherwise only row 0's target and button are disabled, so the
        ' file-name row cannot be retargeted or removed.
        If index >= 3 Then
                Try
                    If Me.columnMappingCombo.SelectedItem.ToString = "Default2" Then
                        DirectCast(Me.ControlPanel.Controls(3), Button).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(7), Button).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(11), Button).Enabled = False

                        DirectCast(Me.ControlPanel.Controls(0), ComboBox).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(4), ComboBox).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(8), ComboBox).Enabled = False

                        DirectCast(Me.ControlPanel.Controls(1), ComboBox).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(5), ComboBox).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(9), ComboBox).Enabled = False


                    Else
                        DirectCast(Me.ControlPanel.Controls(1), ComboBox).Enabled = False
                        DirectCast(Me.ControlPanel.Controls(3), Button).Enabled = False
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.Save", "LoadMappedColumns", New Object() {"Assign File Name value", ex.Message})
                End Try
        ElseIf index >= 1 Then
            ' With a single entry, row 0 is locked only for the default template.
            If Me.columnMappingCombo.SelectedItem.ToString = TaskManager.DEFAULT_TEMPLATE Then
                DirectCast(Me.ControlPanel.Controls(1), ComboBox).Enabled = False
                DirectCast(Me.ControlPanel.Controls(3), Button).Enabled = False
            End If
        End If
    Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Loading mapped columns.", ex.Message)
    Finally
        _isAddingColumnMappings = False
    End Try
    End Sub

    ''' <summary>
    ''' Three file-name and path rows. The type argument 1 matches no type name, so each row gets a
    ''' default source and is shown as plain text.
    ''' </summary>
    Private Sub InitializeDefaultColumns()
        Me._mappedColumnsList.Clear()
        AssignColumnMappingValue(FileProperties.FileName, FileProperties.FileName, "", 1, True)
        AssignColumnMappingValue(GroupingCombobox.DefaultColumn.FILE_DIRECTORY_PATH, FileProperties.File_Location, "", 1, True)
        AssignColumnMappingValue(GroupingCombobox.DefaultColumn.FULL_PATH, FileProperties.FileUrn, "", 1, True)
    End Sub
    ''' <summary>
    ''' The single file-name row used for the default template. As above, its source is a default
    ''' one.
    ''' </summary>
    Private Sub InitializeBlankColumns()
        Me._mappedColumnsList.Clear()
        AssignColumnMappingValue(FileProperties.FileName, FileProperties.FileName, "", 1, True)

    End Sub

    ''' <summary>
    ''' Appends a row that maps each metadata-file column to a target of the same name, typed as a
    ''' metadata-file source. The ten names listed are marked as default columns, compared
    ''' case-insensitively; unlike AssignTaskSettingsRows, this list includes both content-type
    ''' names.
    ''' </summary>
    Private Sub PopulateSelectedColumns()
        If Me.m_TaskSettings.Metadata.Columns IsNot Nothing Then
            For Each objectcolumn As String In Me.m_TaskSettings.Metadata.Columns
                Try
                    Dim isdefaultColumn As Boolean
                    isdefaultColumn = IIf(objectcolumn.Equals(FileProperties.FileName, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.FILE_DIRECTORY_PATH, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.FULL_PATH, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.MODIFIED_ON, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.CREATED_ON, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.CONTENT_TYPE, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.FOLDER_CONTENT_TYPE, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.MODIFIED_BY, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.CREATED_BY, StringComparison.InvariantCultureIgnoreCase) Or objectcolumn.Equals(GroupingCombobox.DefaultColumn.SHARED_WITH, StringComparison.InvariantCultureIgnoreCase), True, False)
                    AssignColumnMappingValue(objectcolumn, objectcolumn, "", METADATA_FILE, isdefaultColumn)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Default column values", ex.Message)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs ValidateControls, and runs ValidateTargets only when that passes, so the user sees at
    ''' most one message.
    ''' </summary>
    Private Function IsColumnMappingValidate() As Boolean

        IsColumnMappingValidate = True


        Dim isValid As Boolean = ValidateControls()
        If isValid = False Then
            IsColumnMappingValidate = False
        End If

        If IsColumnMappingValidate = True Then
            'validating the targets to check repetition

            If Not ValidateTargets() Then
                IsColumnMappingValidate = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Checks whether val equals the text or selected item of another target combo, ignoring case.
    ''' Target combos are the controls at positions 4k+1; the combo named controlName and empty
    ''' combos are skipped. The first match shows a message, focuses that other combo and returns
    ''' False; an exception also returns False. Example: targets "Title" and "title" in two rows are
    ''' duplicates.
    ''' </summary>
    Private Function ValidateTargetColums(ByVal controlName As String, ByVal val As String) As Boolean
        Try
            Dim hasDeicate As Boolean = False
            For Each ctrl As Object In Me.ControlPanel.Controls
                ' (position + 1) Mod 4 is 1 for a source, 2 for a target, 3 for the alternate box
                ' and 0 for the button.
                Dim index As Integer = (Me.ControlPanel.Controls.IndexOf(ctrl) + 1) Mod 4
                If index <> 0 And TypeOf ctrl Is ComboBox Then
                    Dim destination As ComboBox
                    destination = DirectCast(ctrl, ComboBox)
                    If Not String.IsNullOrEmpty(destination.Text) Or destination.SelectedItem IsNot Nothing Then
                        If index = 2 AndAlso controlName <> destination.Name Then
                            If destination.Text.ToLower.Equals(val.ToLower) Or (destination.SelectedItem IsNot Nothing AndAlso destination.SelectedItem.ToString.ToLower.Equals(val.ToLower)) Then


                                MessageBox.Show("Destination column - " + val + " is duplicate field selection,Re-select another column field for destination", "Column Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                hasDeicate = True
                                destination.Focus()
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            Return IIf(hasDeicate, False, True)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.ValidateTargetColums", "Validating target columns", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Checks only the newest row's target, before the add button creates another row. An enabled,
    ''' empty target with no selection blocks the add.
    ''' </summary>
    Private Function ValidateControlsRow() As Boolean
        Dim isValid As Boolean = True
        Try
            If Me.cboTargetColumns.Enabled = True And String.IsNullOrEmpty(Me.cboTargetColumns.Text) And Me.cboTargetColumns.SelectedItem Is Nothing And isValid Then
                MessageBox.Show("Please enter the column", "Column Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Validating Control rows", ex.Message)
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Walks the source and target combos in panel order and stops at the first problem, focusing
    ''' that combo. An empty target is an error unless its row button still shows the add image;
    ''' that marks the empty trailing row, where the walk simply stops. An empty source is an error
    ''' only when its row's target is one of _nonEmptyColumns. A logged exception leaves the result
    ''' True.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Dim isValid As Boolean = True
        Try
            For Each ctrl As Object In Me.ControlPanel.Controls
                Dim controlindex As Integer = Me.ControlPanel.Controls.IndexOf(ctrl)

                Dim index As Integer = (controlindex + 1) Mod 4
                If index <> 0 And index <> 3 Then
                    Dim source As ComboBox
                    source = DirectCast(ctrl, ComboBox)
                    If source.Enabled = True And String.IsNullOrEmpty(source.Text) Then
                        If source.Enabled = True And String.IsNullOrEmpty(source.Text) Then
                            If source.SelectedItem Is Nothing Or (source.SelectedItem IsNot Nothing AndAlso String.IsNullOrEmpty(DirectCast(source.SelectedItem, GroupingColumns).Group)) Then
                                If index = 2 Then
                                    'Check useFunction button's 
                                    If DirectCast(Me.ControlPanel.Controls(controlindex + 2), Button).ImageIndex = 0 Then
                                        Exit For
                                    End If

                                    MessageBox.Show("Please enter the column - " + ", Use the folder browsers button to leave it empty.", "Column Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    source.Focus()
                                    isValid = False
                                    Exit For
                                ElseIf index = 1 Then
                                    Dim target As ComboBox = DirectCast(Me.ControlPanel.Controls(controlindex + 1), ComboBox)
                                    If Me._nonEmptyColumns.Contains(target.Text, StringComparer.InvariantCultureIgnoreCase) Then
                                        ' The message lists every non-empty column, joined by
                                        ' commas, with trailing commas trimmed.
                                        MessageBox.Show("Please enter the column mapping value - " + System.Environment.NewLine + String.Format("the columns {0} cannot be empty", String.Join(", ", Me._nonEmptyColumns)).Trim().TrimEnd(","), "Column Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        source.Focus()
                                        isValid = False
                                        Exit For
                                    End If


                                End If

                            End If

                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.columnMappingCombo_SelectedIndexChanged", "Validating all controls.", ex.Message)
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Checks each enabled target's trimmed text for duplicates and returns False at the first one.
    ''' An exception is logged and True is returned.
    ''' </summary>
    Private Function ValidateTargets() As Boolean
        Try


            For Each ctrl As Object In Me.ControlPanel.Controls
                Dim index As Integer = (Me.ControlPanel.Controls.IndexOf(ctrl) + 1) Mod 4
                If index <> 0 And TypeOf ctrl Is ComboBox Then
                    Dim destination As ComboBox = Nothing
                    destination = DirectCast(ctrl, ComboBox)
                    If destination.Enabled AndAlso index = 2 AndAlso Not ValidateTargetColums(destination.Name, destination.Text.Trim) Then
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Validating Target Columns.", ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Wraps SaveColumns and marks the view dirty whether or not it throws.
    ''' </summary>
    Private Sub MappingSave()
        Try
            SaveColumns()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.columnMappingCombo_SelectedIndexChanged", "Saving Column Mapping", ex.Message)
        Finally
            Me.IsDirty = True

        End Try
    End Sub
    ''' <summary>
    ''' Creates a row of four controls, stores them in the row fields, and appends them to
    ''' ControlPanel in the order source, target, alternate, button. Every position-based method
    ''' relies on that order. The button starts with image 0, the add image, and OnButtonClick turns
    ''' it into a remove button when the next row is added.
    ''' </summary>
    Private Sub AddRow(ByVal target As String)
        Try


            Me.cboSourceColumns = New Pelvera.DMS.Controls.GroupingCombobox
            Me.cboTargetColumns = New ComboBox
            Me.txtAlternateValue = New TextBox
            Me.btnUpdater = New Button

            ' Example: with cbotarget0 and cbotarget1 present and counter 0, the loop moves
            ' counter to 2 and the new row uses suffix 2.
            Do While Me.ControlPanel.Controls.ContainsKey("cbotarget" + CStr(counter))
                counter = counter + 1
            Loop
            Me.cboSourceColumns.Name = "cbosource" + CStr(counter)
            Me.cboTargetColumns.Name = "cbotarget" + CStr(counter)
            Me.txtAlternateValue.Name = "txtalternate" + CStr(counter)
            Me.btnUpdater.Name = "btnupdater" + CStr(counter)
            Me.cboSourceColumns.DropDownStyle = ComboBoxStyle.DropDown
            Me.cboTargetColumns.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Me.cboTargetColumns.AutoCompleteSource = AutoCompleteSource.ListItems
            AddHandler Me.cboSourceColumns.SelectedIndexChanged, AddressOf OnSelectionChanged
            AddHandler Me.cboSourceColumns.SelectionChangeCommitted, AddressOf OnSelecttonCommited
            AddHandler Me.cboSourceColumns.TextChanged, AddressOf OnPropertyChanged
            AddHandler Me.cboTargetColumns.TextChanged, AddressOf OnTargetPropertyChanged
            AddHandler Me.cboTargetColumns.GotFocus, AddressOf OnTargetFocus
            AddHandler Me.txtAlternateValue.GotFocus, AddressOf OnAlternateValueFocus
            AddHandler Me.txtAlternateValue.TextChanged, AddressOf OnAlternatetextChanges
            AddHandler Me.btnUpdater.Click, AddressOf OnButtonClick

            Me.cboSourceColumns.Width = 200
            Me.cboTargetColumns.Width = 190


            Me.txtAlternateValue.Width = 150
            Me.btnUpdater.Width = 23

            Me.cboSourceColumns.DropDownStyle = ComboBoxStyle.DropDown
            Me.cboSourceColumns.IntegralHeight = False
            Me.cboTargetColumns.IntegralHeight = False
            Me.cboSourceColumns.MaxDropDownItems = 10
            Me.cboTargetColumns.MaxDropDownItems = 8

            Me.cboSourceColumns.FlatStyle = FlatStyle.Standard
            Me.cboTargetColumns.FlatStyle = FlatStyle.Standard
            Me.btnUpdater.FlatStyle = FlatStyle.Standard
            Me.cboSourceColumns.ValueMember = GroupingCombobox.DATAVALUE
            Me.cboSourceColumns.DisplayMember = GroupingCombobox.DataText
            Me.cboSourceColumns.GroupMember = GroupingCombobox.GROUP
            ' The source combo binds a new BindingSource over the shared _columnCollection. It
            ' gets items added later only when LoadAllComboColumns rebinds it.
            Me.cboSourceColumns.DataSource = New System.Windows.Forms.BindingSource(Me._columnCollection, String.Empty)

            Me.cboTargetColumns.Items.Clear()
            ' Only metadata-file columns are suggested here, and SuggestAppend matches them as the
            ' user types.
            Me.cboTargetColumns.Items.AddRange(Me._MetadataColumns.ToArray)
            Me.btnUpdater.ImageList = Me.ilButtonImages
            Me.btnUpdater.ImageIndex = 0
            Me.btnUpdater.UseVisualStyleBackColor = True

            Me.ControlPanel.Controls.Add(Me.cboSourceColumns)
            Me.ControlPanel.Controls.Add(Me.cboTargetColumns)
            Me.ControlPanel.Controls.Add(Me.txtAlternateValue)
            Me.ControlPanel.Controls.Add(Me.btnUpdater)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Adding a row", ex.Message)
        End Try
        

    End Sub

    ''' <summary>
    ''' Before rows are built, drops every function item except the placeholder and re-adds one item
    ''' per function source the rows use, matched case-insensitively. The function group then lists
    ''' only the loaded mapping's formulas. Example: items placeholder, A, B with rows using B and C
    ''' end as placeholder, B, C.
    ''' </summary>
    Private Sub PreparePopulation()
        Try
            If Me._mappedColumnsList.Count > 0 Then
                Dim inc As Integer = 0
                inc = Me._columnCollection.Count - 1
                ' The loop runs backwards so RemoveAt does not shift items that have not been
                ' visited yet.
                Do While inc >= 0
                    Try
                        If Me._columnCollection(inc).Group = "Use Function" And Not String.Equals(Me._columnCollection(inc).Display, "<new function>", StringComparison.InvariantCultureIgnoreCase) Then
                            Me._columnCollection.RemoveAt(inc)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Removing function column from the combo", ex.Message)
                    End Try
                    inc = inc - 1
                Loop
                For Each information As ColumnInfo In Me._mappedColumnsList
                    Try
                        If information.From = ColumnFrom.UseFunction Then
                            Dim filteredColumns = From filterCol In Me._columnCollection _
                            Where filterCol.Group = "Use Function" And String.Equals(filterCol.Display, information.SourceName, StringComparison.InvariantCultureIgnoreCase) _
                            Select filterCol
                            If filteredColumns.Count() = 0 Then
                                Me._columnCollection.Add(SetGroupingColumns("Use Function", information.SourceName))
                            End If

                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Column mapping", ex.Message)
                    End Try

                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Preparing population", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Creates or reopens the named template, replaces its column list with the current rows and
    ''' saves it. Row 0's source sets both the folder-name and file-name fields, with an option
    ''' taken from its group. Free text is stored as a custom property and the blank item as None.
    ''' Errors are logged and rethrown to the save-as click handler.
    ''' </summary>
    Private Sub SaveColumnMappingTemplate(ByVal templateName As String)
        'Make a new one or overwrites the exisiting value.
        Try
            _mappingSettings = MappingSettings.CreateInstance(templateName, False)
            _mappingSettings.TemplateName = templateName
            ' _columnMappingList now refers to the template's own list, so the Clear and the Adds
            ' below change the template directly.
            _columnMappingList = _mappingSettings.ColumnMapping.Columns
            _columnMappingList.Clear()

            ' Position 0 is the file-name row's source combo, and position 2 is its alternate
            ' text.
            Dim column As GroupingColumns = DirectCast(DirectCast(Me.ControlPanel.Controls(0), GroupingCombobox).SelectedItem, GroupingColumns)
            If column IsNot Nothing Then
                If column.Group = String.Empty Then
                    If column.Display = String.Empty Then
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.None
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.None
                        _mappingSettings.MetadataSettings.FolderName = String.Empty
                        _mappingSettings.MetadataSettings.FileName = String.Empty

                    Else
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.specific
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.specific
                        _mappingSettings.MetadataSettings.FolderName = DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text
                        _mappingSettings.MetadataSettings.FileName = DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text
                    End If
                Else
                    If column.Group = METADATA_FILE Then
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.SpecificColumn
                        _mappingSettings.MetadataSettings.FolderName = column.Display
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.SpecificColumn
                        _mappingSettings.MetadataSettings.FileName = column.Display
                    ElseIf column.Group = FILE_PROPERTIES Then
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.Default
                        _mappingSettings.MetadataSettings.FolderName = column.Display
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.Default
                        _mappingSettings.MetadataSettings.FileName = column.Display

                    ElseIf column.Group = CUSTOM_PROPERTIES Then
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                        _mappingSettings.MetadataSettings.FolderName = column.Display
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties
                        _mappingSettings.MetadataSettings.FileName = column.Display

                    ElseIf column.Group = USE_FUNCTION Then
                        _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.Function
                        _mappingSettings.MetadataSettings.FolderName = column.Display
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.Function
                        _mappingSettings.MetadataSettings.FileName = column.Display

                    End If
                End If
            Else
                If String.IsNullOrEmpty(DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text) Then
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.None
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.None
                    _mappingSettings.MetadataSettings.FolderName = String.Empty
                    _mappingSettings.MetadataSettings.FileName = String.Empty

                Else
                    _mappingSettings.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                    _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties

                    _mappingSettings.MetadataSettings.FolderName = DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text
                    _mappingSettings.MetadataSettings.FileName = DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text
                End If
            End If

            _mappingSettings.MetadataSettings.AlternateFolderName = DirectCast(Me.ControlPanel.Controls(2), TextBox).Text
            _mappingSettings.MetadataSettings.AlternateFileName = DirectCast(Me.ControlPanel.Controls(2), TextBox).Text

            ' Steps through row starts 4, 8, and so on, up to Count - 4. Example: three rows are
            ' 12 controls, so positions 4 and 8 are visited. The empty trailing row is visited but
            ' not stored, because its target is empty.
            For index As Integer = 4 To Me.ControlPanel.Controls.Count - 4 Step 4
                Dim columncb As GroupingColumns = DirectCast(DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).SelectedItem, GroupingColumns)
                Try
                    Dim typeofCol As String = String.Empty
                    Dim value As String = String.Empty
                    If columncb IsNot Nothing Then
                        If columncb.Group = String.Empty Then
                            typeofCol = SPECIFIC_VALUE
                        ElseIf columncb.Group = METADATA_FILE Then
                            typeofCol = METADATA_FILE
                        ElseIf columncb.Group = FILE_PROPERTIES Then
                            typeofCol = FILE_PROPERTIES
                        ElseIf columncb.Group = CUSTOM_PROPERTIES Then
                            typeofCol = CUSTOM_PROPERTIES
                        ElseIf columncb.Group = USE_FUNCTION Then
                            typeofCol = FUNCTION_BUILDER
                        End If
                        value = IIf(columncb.Display = String.Empty, "", columncb.Display)
                    Else
                        If String.IsNullOrEmpty(DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).Text) Then
                            typeofCol = SPECIFIC_VALUE
                        Else
                            typeofCol = CUSTOM_PROPERTIES
                            value = DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).Text
                        End If

                    End If
                    Dim target As String = DirectCast(Me.ControlPanel.Controls(index + 1), ComboBox).Text
                    Dim defaultValue As String = DirectCast(Me.ControlPanel.Controls(index + 2), TextBox).Text

                    If Not String.IsNullOrEmpty(typeofCol) And Not String.IsNullOrEmpty(target) Then
                        _columnMappingList.Add(New MappingColumns(target, typeofCol, value, defaultValue))
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.SaveColumnMappingTemplate", "Assigning default value.", ex.Message)

                End Try


            Next
            'call save method in the MappingSettins object
            _mappingSettings.Save()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.SaveColumnMappingTemplate", "Saving column mapping templates", ex.Message)
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Replaces the task's column mapping with the current rows. Row 0 is stored against the
    ''' file-name target, with the alternate text from position 2. A typed source that matches no
    ''' item is stored as a custom property and offered to AddToFaviouritesCollection. Other rows
    ''' are stored only when their target has text, and an error in one row is logged and that row
    ''' skipped.
    ''' </summary>
    Private Sub SaveColumns()
        Try
            m_TaskSettings.Metadata.columnMapping.Clear()
            Dim column As GroupingColumns = DirectCast(DirectCast(Me.ControlPanel.Controls(0), GroupingCombobox).SelectedItem, GroupingColumns)
            If column IsNot Nothing Then
                If column.Group = String.Empty Then
                    If column.Display = String.Empty Then
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(SPECIFIC_VALUE, "", FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    Else
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(CUSTOM_PROPERTIES, DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    End If

                Else
                    If column.Group = METADATA_FILE Then
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(METADATA_FILE, column.Display, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    ElseIf column.Group = FILE_PROPERTIES Then
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(FILE_PROPERTIES, column.Display, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    ElseIf column.Group = CUSTOM_PROPERTIES Then
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(CUSTOM_PROPERTIES, column.Display, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    ElseIf column.Group = USE_FUNCTION Then
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(FUNCTION_BUILDER, column.Display, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    End If
                End If
            Else
                If String.IsNullOrEmpty(DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text) Then
                    m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(SPECIFIC_VALUE, DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                Else
                    m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(CUSTOM_PROPERTIES, DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text, FileProperties.FileName, DirectCast(Me.ControlPanel.Controls(2), TextBox).Text))
                    AddToFaviouritesCollection(DirectCast(Me.ControlPanel.Controls(0), ComboBox).Text)
                End If
            End If
            ' Same positions as in SaveColumnMappingTemplate: the source at index, the target at
            ' index + 1 and the alternate at index + 2.
            For index As Integer = 4 To Me.ControlPanel.Controls.Count - 4 Step 4
                Try
                    Dim columncb As GroupingColumns = DirectCast(DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).SelectedItem, GroupingColumns)
                    Dim typeofCol As String = String.Empty
                    Dim value As String = String.Empty
                    If columncb IsNot Nothing Then
                        If columncb.Group = String.Empty Then
                            typeofCol = SPECIFIC_VALUE
                        ElseIf columncb.Group = String.Empty Then
                            typeofCol = SPECIFIC_VALUE
                        ElseIf columncb.Group = METADATA_FILE Then
                            typeofCol = METADATA_FILE
                        ElseIf columncb.Group = FILE_PROPERTIES Then
                            typeofCol = FILE_PROPERTIES
                        ElseIf columncb.Group = CUSTOM_PROPERTIES Then
                            typeofCol = CUSTOM_PROPERTIES
                        ElseIf columncb.Group = USE_FUNCTION Then
                            typeofCol = FUNCTION_BUILDER
                        End If
                        value = columncb.Display
                    Else
                        If String.IsNullOrEmpty(DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).Text) Then
                            typeofCol = SPECIFIC_VALUE
                        Else
                            typeofCol = CUSTOM_PROPERTIES
                            value = DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).Text
                            AddToFaviouritesCollection(DirectCast(Me.ControlPanel.Controls(index), GroupingCombobox).Text)
                        End If

                    End If
                    Dim target As String = DirectCast(Me.ControlPanel.Controls(index + 1), ComboBox).Text
                    Dim defaultValue As String = DirectCast(Me.ControlPanel.Controls(index + 2), TextBox).Text

                    If Not String.IsNullOrEmpty(typeofCol) And Not String.IsNullOrEmpty(target) Then
                        m_TaskSettings.Metadata.columnMapping.Add(New Pelvera.Dockit.AllList.Updating.Model.ColumnMapping(typeofCol, value, target, defaultValue))
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Assigning default column values.", ex.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Saving column values.", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds a typed source name to _favouriteColumns only when it is not empty and is not already a
    ''' favourite, a column manager name or a file property, all compared case-insensitively.
    ''' Example: typing "Project Code" adds it, while a file property name in different case does
    ''' not. The new name reaches _columnCollection only on the next Load.
    ''' </summary>
    Private Sub AddToFaviouritesCollection(ByVal favcolumnName As String)
        Dim isNew As Boolean = Not String.IsNullOrEmpty(favcolumnName)
        Dim isDefaultColFromCollection = (From fileCol In _favouriteColumns _
                                        Where fileCol.Equals(favcolumnName, System.StringComparison.InvariantCultureIgnoreCase) _
                                        Select fileCol).Count() = 0
        Dim isFromUserColFromCollection = (From userCol In _columnmanager.ColumnManager.Columns _
                                          Where userCol.Equals(favcolumnName, System.StringComparison.InvariantCultureIgnoreCase) _
                                          Select userCol).Count() = 0
        Dim isFromFilePropertes = (From fileProperty In Me._FileProperties _
                                   Where fileProperty.Equals(favcolumnName, System.StringComparison.InvariantCultureIgnoreCase) _
                                   Select fileProperty).Count() = 0
        If isNew And isDefaultColFromCollection And isFromUserColFromCollection And isFromFilePropertes Then
            _favouriteColumns.Add(favcolumnName)
        End If
    End Sub

    ''' <summary>
    ''' selection picks the enum that prop is read as: 0 for name, 1 for date, 2 for user, 3 for
    ''' content type, 4 for check-in comment. With selection 0, MetadataNameOptions.Default
    ''' gives "File Properties". An undefined value or another selection gives "None".
    ''' Enum.IsDefined throws when prop is neither that enum nor its underlying type, and the Catch
    ''' then leaves "None".
    ''' </summary>
    Private Function GetDefaultValues(ByVal prop As Object, ByVal selection As Integer) As String
        Dim result As String = SPECIFIC_VALUE
        Try

            ' Each branch maps the option to the type names used by AssignColumnMappingValue. In
            ' the date and user enums, the current-value options map to FILE_PROPERTIES.
            If selection = 0 AndAlso [Enum].IsDefined(GetType(MetadataNameOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataNameOptions.specific,
                         MetadataNameOptions.None
                        result = SPECIFIC_VALUE
                    Case MetadataNameOptions.SpecificColumn
                        result = METADATA_FILE
                    Case MetadataNameOptions.Default
                        result = FILE_PROPERTIES
                    Case MetadataNameOptions.CustomProperties
                        result = CUSTOM_PROPERTIES
                    Case MetadataNameOptions.Function
                        result = FUNCTION_BUILDER
                End Select
            ElseIf selection = 1 AndAlso [Enum].IsDefined(GetType(MetadataSystemDateUpdateOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataSystemDateUpdateOptions.specific,
                         MetadataSystemDateUpdateOptions.None
                        result = SPECIFIC_VALUE
                    Case MetadataSystemDateUpdateOptions.SpecificColumn
                        result = METADATA_FILE
                    Case MetadataSystemDateUpdateOptions.CurrentSystemDateTime
                        result = FILE_PROPERTIES
                    Case MetadataSystemDateUpdateOptions.CustomProperties
                        result = CUSTOM_PROPERTIES
                    Case MetadataSystemDateUpdateOptions.Function
                        result = FUNCTION_BUILDER
                End Select
            ElseIf selection = 2 AndAlso [Enum].IsDefined(GetType(MetadataSystemUserUpdateOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataSystemUserUpdateOptions.specific,
                         MetadataSystemUserUpdateOptions.None
                        result = SPECIFIC_VALUE
                    Case MetadataSystemUserUpdateOptions.SpecificColumn
                        result = METADATA_FILE
                    Case MetadataSystemUserUpdateOptions.CurrentContributor
                        result = FILE_PROPERTIES
                    Case MetadataSystemUserUpdateOptions.CustomProperties
                        result = CUSTOM_PROPERTIES
                    Case MetadataSystemUserUpdateOptions.Function
                        result = FUNCTION_BUILDER
                End Select
            ElseIf selection = 3 AndAlso [Enum].IsDefined(GetType(MetadataContentTypeOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataContentTypeOptions.None,
                         MetadataContentTypeOptions.specific
                        result = SPECIFIC_VALUE
                    Case MetadataContentTypeOptions.SpecificColumn
                        result = METADATA_FILE
                    Case MetadataContentTypeOptions.Default
                        result = FILE_PROPERTIES
                    Case MetadataContentTypeOptions.CustomProperties
                        result = CUSTOM_PROPERTIES
                    Case MetadataContentTypeOptions.Function
                        result = FUNCTION_BUILDER
                End Select
            ElseIf selection = 4 AndAlso [Enum].IsDefined(GetType(MetadataCheckInCommentOptions), prop) Then
                Select Case CInt(prop)
                    Case MetadataCheckInCommentOptions.specific,
                         MetadataCheckInCommentOptions.None
                        result = SPECIFIC_VALUE
                    Case MetadataCheckInCommentOptions.SpecificColumn
                        result = METADATA_FILE
                    Case MetadataCheckInCommentOptions.Default
                        result = FILE_PROPERTIES
                    Case MetadataCheckInCommentOptions.CustomProperties
                        result = CUSTOM_PROPERTIES
                    Case MetadataCheckInCommentOptions.Function
                        result = FUNCTION_BUILDER
                End Select
            Else
                result = SPECIFIC_VALUE

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Assgning default values", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Creates an item without adding it. Its Value is the collection's current count, which equals
    ''' its index only when it is added right away and no items were removed earlier. After
    ''' PreparePopulation removes items, a new Value can equal one already present.
    ''' </summary>
    Private Function SetGroupingColumns(ByVal group As String, ByVal value As String) As GroupingColumns
        Return New GroupingColumns() With {.Display = value, .Group = group, .Value = _columnCollection.Count}

    End Function
    ''' <summary>
    ''' Rebinds every grouping combo in ControlPanel so items added to _columnCollection appear.
    ''' Each combo except the one at selectedindex gets its previous item back with
    ''' OnSelectionChanged detached, or its earlier text if nothing could be selected. A
    ''' selectedindex of -1 restores every combo. The content-type combos are outside ControlPanel
    ''' and are handled by LoadContentTypeCombos.
    ''' </summary>
    Private Sub LoadAllComboColumns(ByVal selectedindex As Integer)
        Dim combo As GroupingCombobox
        Dim tempValue As String = String.Empty

        For Each ctrl As Control In Me.ControlPanel.Controls
            Try


                If TypeOf ctrl Is GroupingCombobox Then
                    tempValue = String.Empty
                    combo = DirectCast(ctrl, GroupingCombobox)

                    Dim col As GroupingColumns = DirectCast(combo.SelectedItem, GroupingColumns)
                    tempValue = combo.Text
                    combo.ValueMember = GroupingCombobox.DATAVALUE
                    combo.DisplayMember = GroupingCombobox.DataText
                    combo.GroupMember = GroupingCombobox.GROUP
                    combo.DataSource = New System.Windows.Forms.BindingSource(_columnCollection, String.Empty)

                    'verify the user selected index
                    If Me.ControlPanel.Controls.IndexOf(ctrl) <> selectedindex Then
                        Try
                            'Remove handler to drop down change event to load the details to the combo column collection.
                            RemoveHandler combo.SelectedIndexChanged, AddressOf OnSelectionChanged

                            'Select the column and bring the column into visibility
                            combo.SelectedItem = col
                            combo.HighlightIndex = combo.Items.IndexOf(col)
                        Catch ex As Exception

                        Finally
                            'Add the handler for the SelectedIndexChanged event.
                            AddHandler combo.SelectedIndexChanged, AddressOf OnSelectionChanged
                            If combo.SelectedItem Is Nothing AndAlso String.IsNullOrEmpty(combo.Text) Then
                                combo.Text = tempValue
                            End If

                        End Try
                    End If

                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Loading combo columns", ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Syncs the template list with the template folders when the user clicks or types in the
    ''' combo, but not during Load. Folder names not yet listed are appended. Listed names without a
    ''' folder are removed, except the default template. Example: folders A and B, with items
    ''' default, A and C, leave default, A and B.
    ''' </summary>
    Private Sub CollectTemplates()
        If Me._OffWindowUpdate And System.IO.Directory.Exists(TaskManager.ColumnMappingFolderPath) Then
            Try
                Dim templates As String() = Directory.GetDirectories(TaskManager.ConfigFolderPath + TaskManager.COLUMN_MAPPING_TEMPLATE_FOLDER_NAME)

                Dim files As String()
                If templates.Length > 0 Then
                    files = (From template In templates Where Me.columnMappingCombo.Items.Contains(New FileInfo(template).Name) = False Select New FileInfo(template).Name).ToArray()
                    ' exist is a deferred query. It is copied into a List before the removals so
                    ' Items is not changed while being enumerated. By then the appended names are
                    ' already folder names, so they are not removed.
                    Dim exist As Object = From value In Me.columnMappingCombo.Items _
                                          Select values = CStr(value) _
                                          Let collection = (From template In templates Where Me.columnMappingCombo.Items.Contains(New FileInfo(template).Name) Select New FileInfo(template).Name).ToArray() _
                                          Where Not collection.Contains(values) _
                                          Select values

                    If files.Count > 0 Then
                        Me.columnMappingCombo.Items.AddRange(files)
                    End If

                    If exist IsNot Nothing Then
                        For Each item As String In New List(Of String)(DirectCast(exist, IEnumerable(Of String)))
                            If Not item = TaskManager.DEFAULT_TEMPLATE Then
                                Me.columnMappingCombo.Items.Remove(item)
                            End If
                            Me.columnMappingCombo.Refresh()
                        Next
                    End If
                    
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.ValidateTargetColums", "Collecting all the templates", ex.Message)
            End Try
        End If
    End Sub

    Private Sub columnMappingCombo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles columnMappingCombo.KeyDown
        CollectTemplates()
    End Sub

    Private Sub columnMappingCombo_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles columnMappingCombo.MouseClick
        CollectTemplates()


    End Sub

    ''' <summary>
    ''' Handles the two named steps and ignores any other name. UpdateColumnMapping rebuilds the
    ''' rows for the template name carried in ProcessStartInfo, and LoadAllColumns refills the
    ''' template list. The list starts with the default template, then Default2, then the other
    ''' folders. If Default2 is not found, it is created with a file-name row and two path rows,
    ''' saved, and inserted at position 0.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        Select Case e.ProcessName
            Case "UpdateColumnMapping"
                ' Invoke runs the rebuild on the control's thread and waits for it to finish.
                MyBase.Invoke(Sub() ClearColumnMappingControls(e.ProcessStartInfo))
                Return
            Case "LoadAllColumns"
            Case Else
                Return

        End Select
        Try
            processStatusUpdater.OnProcessStatusUpdate("Loading Column Mapping Template...")
            processStatusUpdater.MarqueeStyle = True

            'Add the column mapping template names to the template combo box
            'together with the default template
            Me.columnMappingCombo.Items.Clear()
            Me.columnMappingCombo.Items.Add(TaskManager.DEFAULT_TEMPLATE)
            If IO.Directory.Exists(TaskManager.ColumnMappingFolderPath) Then
                Dim columnMappingTemplates As String() = IO.Directory.GetDirectories(TaskManager.ConfigFolderPath + TaskManager.COLUMN_MAPPING_TEMPLATE_FOLDER_NAME)
                If columnMappingTemplates.Length > 0 Then
                    For Each template As String In columnMappingTemplates
                        Dim dirInfo As New System.IO.FileInfo(template)
                        ' "Default2" is placed directly after the default template, and other
                        ' folders follow in directory order. Names are listed whole, so a folder
                        ' named "Site.Docs" is listed as "Site.Docs".
                        If String.Equals(dirInfo.Name, "Default2", StringComparison.InvariantCultureIgnoreCase) Then
                            Me.columnMappingCombo.Items.Insert(1, dirInfo.Name)
                        Else
                            Me.columnMappingCombo.Items.Add(dirInfo.Name)
                        End If
                    Next
                End If
            End If

            Dim exists As Boolean = False
            For Each item As Object In Me.columnMappingCombo.Items
                If String.Equals(item.ToString(), "Default2", StringComparison.InvariantCultureIgnoreCase) Then
                    exists = True

                End If
            Next
            ' Example: with the folder present but no Default2 folder, the template is created and
            ' the list then reads Default2 followed by the default template.
            If Not IO.Directory.Exists(TaskManager.ColumnMappingFolderPath) Or Not exists Then
                Try
                    If Not Me.columnMappingCombo.Items.Contains("Default2") Then
                        _mappingSettings = MappingSettings.CreateInstance("Default2", False)
                        _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.Default
                        _mappingSettings.MetadataSettings.FileName = FileProperties.FileName
                        _mappingSettings.MetadataSettings.AlternateFolderName = ""
                        _mappingSettings.MetadataSettings.AlternateFileName = ""
                        _mappingSettings.ColumnMapping.Columns.Add(New MappingColumns(GroupingCombobox.DefaultColumn.FILE_DIRECTORY_PATH, FILE_PROPERTIES, FileProperties.File_Location, ""))
                        _mappingSettings.ColumnMapping.Columns.Add(New MappingColumns(GroupingCombobox.DefaultColumn.FULL_PATH, FILE_PROPERTIES, FileProperties.FileUrn, ""))
                        _mappingSettings.Save()
                        Me.columnMappingCombo.Items.Insert(0, "Default2")
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "LoadAllColumns", ex.Message)
                End Try
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Starting the column mapping template", ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub
#End Region

#Region "OnEvent Trigger functions"

    ''' <summary>
    ''' Source-combo counterpart of OnContenttypeSelectionChanged, with the same function-builder
    ''' flow. The sender is found by its ControlPanel position. LoadAllComboColumns rebinds every
    ''' other row combo, and the sender's own selection is set afterwards with its handler detached.
    ''' </summary>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If Me._OffWindowUpdate And Not Me._isTemplatSelection Then
                Dim col As GroupingColumns
                col = New GroupingColumns

                Dim combo As GroupingCombobox = DirectCast(sender, GroupingCombobox)
                Dim column As GroupingColumns
                ' The position is kept as Object and used late-bound to index ControlPanel.
                Dim controlindex As Object = Me.ControlPanel.Controls.IndexOf(combo)
                If combo IsNot Nothing AndAlso combo.SelectedItem IsNot Nothing Then
                    Dim actualColumn As GroupingColumns = DirectCast(combo.SelectedItem, GroupingColumns)
                    If actualColumn IsNot Nothing And String.Equals(actualColumn.Group, USE_FUNCTION, StringComparison.InvariantCultureIgnoreCase) Then

                        Dim formulaBuilder As FunctionBuilder
                        Dim tempFormula As String = DirectCast(Me.ControlPanel.Controls(controlindex), ComboBox).Text
                        tempFormula = IIf(tempFormula IsNot Nothing And Not String.Equals(tempFormula, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase), tempFormula, "")
                        Dim value As String = String.Empty
                        formulaBuilder = New FunctionBuilder(tempFormula, value)
                        If formulaBuilder.ShowDialog(Me) = DialogResult.OK Then
                            If Not String.Equals(actualColumn.Display, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase) Then
                                column = (From filterCol In _columnCollection _
                                             Where filterCol.Group = USE_FUNCTION And String.Equals(filterCol.Display, formulaBuilder.Formula.TrimStart("=")) _
                                             Select filterCol).ToList().FirstOrDefault()
                                If column IsNot Nothing Then
                                    col = column
                                Else
                                    Dim result As GroupingColumns = (From filterCol In _columnCollection _
                                              Where filterCol.Group = USE_FUNCTION And filterCol.Value = actualColumn.Value _
                                              Select filterCol).FirstOrDefault()
                                    result.Display = formulaBuilder.Formula.TrimStart("=")
                                    col = actualColumn
                                End If
                            Else

                                Dim column1 As GroupingColumns = (From filterCol In _columnCollection _
                                             Where filterCol.Group = USE_FUNCTION And String.Equals(filterCol.Display, formulaBuilder.Formula.TrimStart("=")) _
                                             Select filterCol).ToList().FirstOrDefault()
                                If column1 IsNot Nothing Then
                                    col = column1
                                Else
                                    col = SetGroupingColumns(USE_FUNCTION, formulaBuilder.Formula.TrimStart("="))
                                    _columnCollection.Add(col)
                                End If
                            End If
                            'Show Source columns info in Target combobox
                            LoadAllComboColumns(controlindex)
                            Try
                                RemoveHandler DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedItem = col
                                DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).HighlightIndex = DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).Items.IndexOf(col)


                            Catch ex As Exception
                            Finally
                                AddHandler DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                            End Try
                        Else

                            Try
                                RemoveHandler DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                If Not String.IsNullOrEmpty(actualColumn.Display) And Not String.Equals(actualColumn.Display, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase) Then
                                    DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedItem = actualColumn
                                    DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).HighlightIndex = DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).Items.IndexOf(actualColumn)
                                Else
                                    DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedItem = (From column1 In _columnCollection _
                                         Where column1.Display = String.Empty And column1.Group = String.Empty _
                                         Select column1).FirstOrDefault()
                                End If


                            Catch
                            Finally
                                AddHandler DirectCast(Me.ControlPanel.Controls(controlindex), GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                            End Try


                        End If

                    End If
                End If
                _isColumnMappingTemplateEdited = True
                _isTemplateEditedAndDropDownSelected = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "SelectedIndexChanged hanlder for source column.", ex.Message)
        Finally
            Me.IsDirty = True

        End Try

    End Sub
    ''' <summary>
    ''' Adds an item for a row source missing from _columnCollection, under the group that matches
    ''' its origin. It then rebinds the row combos, restoring all but the one at index. Default and
    ''' specific sources add nothing and return at once. Every path returns True.
    ''' </summary>
    Private Function AddColumnCollectionAndUpdate(ByVal information As ColumnInfo, ByVal index As Integer) As Boolean

        If information.From = ColumnFrom.SPDefault Then
            Return True
        ElseIf information.From = ColumnFrom.UseFunction Then
            _columnCollection.Add(SetGroupingColumns(USE_FUNCTION, information.SourceName))

        ElseIf information.From = ColumnFrom.FileProperties Then
            _columnCollection.Add(SetGroupingColumns(FILE_PROPERTIES, information.SourceName))


        ElseIf information.From = ColumnFrom.CustomProperties Then
            _columnCollection.Add(SetGroupingColumns(CUSTOM_PROPERTIES, information.SourceName))


        ElseIf information.From = ColumnFrom.MetadataFile Then
            _columnCollection.Add(SetGroupingColumns(METADATA_FILE, information.SourceName))

        ElseIf information.From = ColumnFrom.[Specific] Then
            Return True
        End If

        LoadAllComboColumns(index)
        Return True
    End Function

    ''' <summary>
    ''' Text edits in a source or content-type combo mark the mapping edited once Load is done.
    ''' While a template is being applied only _isColumnMappingTemplateEdited is set, so Save writes
    ''' the rows but keeps the template name.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me._OffWindowUpdate Then
                Me._isColumnMappingTemplateEdited = True
                If Not Me._isTemplatSelection Then
                    Me._isTemplateEditedAndDropDownSelected = True
                End If
                ' Resets the highlight to the first item on every text change.
                DirectCast(sender, GroupingCombobox).HighlightIndex = 0

                Me.IsDirty = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Text change event of a control", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Same edit marking for target combos. The drop-down is closed on each text change.
    ''' </summary>
    Private Sub OnTargetPropertyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me._OffWindowUpdate Then
                DirectCast(sender, ComboBox).DroppedDown = False
                Me._isColumnMappingTemplateEdited = True
                If Not Me._isTemplatSelection Then
                    Me._isTemplateEditedAndDropDownSelected = True
                End If

                Me.IsDirty = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Text changed handler", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Focusing an empty target copies the text of the source combo just before it in ControlPanel.
    ''' The copy is skipped when that text is empty or the function placeholder. Example: a source
    ''' showing "Author" fills its empty target with "Author".
    ''' </summary>
    Private Sub OnTargetFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._OffWindowUpdate Then
            Try
                Dim combo As ComboBox = DirectCast(sender, ComboBox)
                If String.IsNullOrEmpty(combo.Text) And combo.SelectedItem Is Nothing Then
                    Dim index As Object = Me.ControlPanel.Controls.IndexOf(combo)
                    Dim previousTargetValue As String = DirectCast(Me.ControlPanel.Controls(index - 1), GroupingCombobox).Text
                    DirectCast(Me.ControlPanel.Controls(index), ComboBox).Text = If(previousTargetValue IsNot Nothing And Not String.Equals(previousTargetValue, NEW_FUNCTION, StringComparison.InvariantCultureIgnoreCase) And Not String.Equals(previousTargetValue, "", StringComparison.InvariantCultureIgnoreCase), previousTargetValue, "")
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "On target focus event.", ex.Message)
            End Try
        End If
    End Sub

    Private Sub OnAlternateValueFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._OffWindowUpdate Then
            Try
                Dim alternateControl As TextBox = DirectCast(sender, TextBox)
                If String.IsNullOrEmpty(alternateControl.Text) And alternateControl.Text Is Nothing Then
                    alternateControl.Text = String.Empty
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping", "Focus event handler for alternate value.", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Alternate-text edits mark the mapping edited, like the other change handlers.
    ''' </summary>
    Private Sub OnAlternatetextChanges(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me._OffWindowUpdate Then
            Try
                _isColumnMappingTemplateEdited = True
                If Not Me._isTemplatSelection Then
                    Me._isTemplateEditedAndDropDownSelected = True
                End If
                Me.IsDirty = True
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Image 0 is the add button of the trailing row and image 1 a remove button. Add validates the
    ''' newest row's target, turns that row's button into a remove button, colours its target and
    ''' alternate text navy, and calls AddRow with the clicked button's Tag. Remove deletes the four
    ''' controls that end at the clicked button.
    ''' </summary>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        btnPerformed = True
        Try
            Dim btnFunction As Button = DirectCast(sender, Button)
            Dim isValidated As Boolean = True
            If Me._OffWindowUpdate Then
                _isColumnMappingTemplateEdited = True
                If Not Me._isTemplatSelection Then
                    Me._isTemplateEditedAndDropDownSelected = True
                End If
            End If
            If btnFunction.ImageIndex = 0 Then
                isValidated = ValidateControlsRow()
            End If

            If isValidated Then
                If btnFunction.ImageIndex = 1 Then


                    'On Remove button click
                    If Me._OffWindowUpdate Then
                        GridView.LockWindowUpdate(Me.ColumnMappingContainer.Handle)
                    End If
                    Dim Removeindex As Object = Me.ControlPanel.Controls.IndexOf(btnFunction)
                    ' 7 is the button position of row 1, so row 0 at positions 0–3 can never be
                    ' removed. Removing from the button backwards keeps the lower positions valid.
                    If Removeindex >= 7 Then
                        ' counter is decreased here, but AddRow skips any suffix that is still in
                        ' use.
                        counter = counter - 1
                        Me.ControlPanel.Controls.RemoveAt(Removeindex)
                        Me.ControlPanel.Controls.RemoveAt(Removeindex - 1)
                        Me.ControlPanel.Controls.RemoveAt(Removeindex - 2)
                        Me.ControlPanel.Controls.RemoveAt(Removeindex - 3)
                    End If

                    If Me._OffWindowUpdate Then
                        GridView.LockWindowUpdate(IntPtr.Zero)

                    End If

                Else
                    'Add&& Update Button action.
                    'And creating next level dynamically
                    counter = counter + 1
                    btnUpdater.ImageIndex = 1

                    cboTargetColumns.ForeColor = Color.Navy
                    txtAlternateValue.ForeColor = Color.Navy
                    Dim targetPropertyValue As String = ""

                    If Not btnFunction.Tag Is Nothing Then
                        targetPropertyValue = btnFunction.Tag.ToString
                    Else
                        targetPropertyValue = ""
                    End If

                    Me.AddRow(targetPropertyValue)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMapping.OnButtonClick", "Validating the target and source combo control before proceed.", ex.Message)
        Finally
            Me.IsDirty = True

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the highlight on the item the user committed to.
    ''' </summary>
    Private Sub OnSelecttonCommited(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim combo As GroupingCombobox = DirectCast(sender, GroupingCombobox)
        combo.HighlightIndex = combo.SelectedIndex

    End Sub

#End Region

End Class
End Namespace
