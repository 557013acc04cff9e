' Wizard page that maps source values to destination columns for a task, using either a saved
' mapping template or the mapping already stored in the task. Load fills the template list and the
' shared choice collection. A "Load Column Mapping" process event then rebuilds the grid:
' LoadMapping turns template or task entries into ColumnDefinition rows, and CreateGrid turns each
' row into four controls in ControlPanel. The controls of a row sit at indexes 4k to 4k+3 (mapping
' combo, target combo, default-value text box, add/remove button), and the validation and save
' code find them by position, with row 0 always being the name row. Save copies the grid into the
' task when it was edited, while the save-template button writes it to a named template through
' CollectSettings.
Imports System.IO
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.Controls
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList.UIManagement.Wizards.UpdateViews
Imports App.CredentialPrompts
Imports TaskWizard
Imports ActivityLogExport

Namespace App.FieldMapping
Partial Public Class ColumnMappingView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Task being edited; Load replaces it with the settings held by the navigator host, so the
    ''' constructor's value only matters until Load runs. Save writes the template name, options and
    ''' mapping rows into it.
    ''' </summary>
    Private TaskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
    ''' <summary>
    ''' Template last read through MappingSettings.LoadSettings by LoadMapping, CollectSettings or
    ''' the default-template creation in LoadMapList; set to Nothing for the none template, which
    ''' sends LoadMapping to LoadNewMapping.
    ''' </summary>
    Dim columnMapping As MappingSettings
    ''' <summary>
    ''' StartProcess on this updater raises ProcessStart, handled by
    ''' processStatusUpdater_ProcessStart, which is how the template list is filled and the grid
    ''' rebuilt.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private defaultMapping As MappingSettings
    ''' <summary>
    ''' Column list of the template being written by CollectSettings; grid rows are appended through
    ''' it before the template is saved.
    ''' </summary>
    Private mappingColumns As List(Of MappingColumns) = New List(Of MappingColumns)()
    ''' <summary>
    ''' Row definitions built by LoadRow and turned into controls by CreateGrid in list order;
    ''' cleared before every rebuild so rows of the previous template do not carry over.
    ''' </summary>
    Private columns As List(Of ColumnDefinition) = New List(Of ColumnDefinition)()
    ''' <summary>
    ''' One choice list shared by every mapping combo, each through its own BindingSource, with
    ''' items told apart by their Group string. Any add, remove or rename must be followed by
    ''' refreshAllComboBoxes so every row sees the change and keeps its selection.
    ''' </summary>
    Private comboBoxItemCollection As Collections.ObjectModel.ObservableCollection(Of ChoiceItem) = New Collections.ObjectModel.ObservableCollection(Of ChoiceItem)
    ''' <summary>
    ''' Fixed target names that CreateGrid adds, together with functionCols, to the target combo of
    ''' each row it builds.
    ''' </summary>
    Private spDefaultColumnList As List(Of String) = New List(Of String)({ColumnNames.ModifiedBy, ColumnNames.ParentID, ColumnNames.Edit, ColumnNames.DocIcon, ColumnNames.Created, ColumnNames.Editor, ColumnNames.CheckoutUser})
    ''' <summary>
    ''' Target names that need a source: ValidateGUIEntries rejects a row whose mapping combo is
    ''' empty when its target matches one of these, ignoring case.
    ''' </summary>
    Private metaDataColumnList As List(Of String) = New List(Of String)({ColumnNames.Name, ColumnNames.ContentType, ColumnNames.ComplianceAssetId, ColumnNames.ModifiedBy, ColumnNames.ParentID, ColumnNames.Edit, ColumnNames.DocIcon, ColumnNames.Created})

    ''' <summary>
    ''' The task's selected metadata columns, filled in Load; offered as the metadata file group in
    ''' the choices and as target combo entries.
    ''' </summary>
    Private functionCols As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Fixed names offered as the file properties group; filled once in the constructor and also
    ''' checked by AddDefaultValueToSelectList so a typed name is not offered twice.
    ''' </summary>
    Private desCols As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Custom property names: those stored in the column manager settings plus values typed into
    ''' mapping combos when the grid is copied to the task; Save stores the new ones back into the
    ''' column manager settings.
    ''' </summary>
    Private panelControls As List(Of String) = New List(Of String)

    ''' <summary>
    ''' True while a template is reloaded from the template combo or the restore button. It makes
    ''' LoadMapping read the template file instead of the task's stored mapping, stops the mapping
    ''' combo handler, and keeps the edit handlers from setting dirtyCreateMapTemplate.
    ''' </summary>
    Private DoNotReloadColCombo As Boolean = False
    Private dirtyFormState As Boolean
    ''' <summary>
    ''' Set by any edit after Load and set from IsNewConfig at the end of Load; when True, Save
    ''' rewrites the task's mapping rows and the column manager settings.
    ''' </summary>
    Private dirtyColChangedState As Boolean = False
    ''' <summary>
    ''' Set by edits made outside a template reload; Save then clears the task's template name
    ''' because the grid no longer matches the template.
    ''' </summary>
    Private dirtyCreateMapTemplate As Boolean = False
    Private dirtyMapChangedState As Boolean = False
    ''' <summary>
    ''' Read again from the wizard host before each load, because LoadMapping uses the task's stored
    ''' mapping only for an existing task.
    ''' </summary>
    Private IsNewConfig As Boolean = False
    Private IsCreatingGrid As Boolean = False
    ''' <summary>
    ''' False only while Load runs. Row handlers, the template combo handler, redraw locking and
    ''' GetMappingCombolist act only when it is True.
    ''' </summary>
    Private IsLoadingForm As Boolean = True
    ''' <summary>
    ''' Set by btnEdit_Click so CreateGrid can tell whether PerformClick reached the handler.
    ''' </summary>
    Private EditEvent As Boolean = False
    Private IsLoadingComplete As Boolean = True

    ''' <summary>
    ''' These group names serve both as the Group of choice items and as the type strings stored in
    ''' templates and task mappings, so changing a value would stop existing mappings from matching.
    ''' </summary>
    Private Const metadataFile As String = "Metadata File"
    Private Const fileProperties As String = "File Properties"
    Private Const customProperties As String = "Custom Properties"
    ''' <summary>
    ''' A stored default value equal to this, in any case, is shown by LoadRow as an empty text box.
    ''' </summary>
    Private Const userOrDateBlank As String = "None"
    Private Const blank As String = "None"
    Private Const useFunction As String = "Use Function"
    Private Const functionBuilder As String = "Function Builder"
    Private Const newFunction As String = "<new function>"

    ''' <summary>
    ''' Controls of the most recently created row. After CreateGrid they point at the trailing empty
    ''' row, whose button still adds a row.
    ''' </summary>
    Dim UseFunctionColumnTarget As ComboBox
    Dim UseFunctionColumnSource As TextBox
    Dim UseFunctionColumnEdit As Button
    ''' <summary>
    ''' Suffix for control names; reset to 0 before each grid build and only increased by adding
    ''' rows, so names stay distinct within one grid, which ValidateDestDuplicates uses to skip the
    ''' combo being checked.
    ''' </summary>
    Dim rowIndex As Integer = 0

    ''' <summary>
    ''' Column manager settings loaded in Load; source of panelControls and the place where Save
    ''' stores new custom names.
    ''' </summary>
    Private fManagerSettings As ColumnManagerSettings

    ''' <summary>
    ''' Keeps the given task and fills the fixed file properties names; Load replaces the task
    ''' again.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal settings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        MyBase.New(title)
        TaskSettings = settings
        InitializeComponent()

        desCols.AddRange({ColumnNames.ID, ColumnNames.Name, ColumnNames.ColumnStyle, ColumnNames.NumberOfLines, ColumnNames.ContainsLinks, ColumnNames.ComplianceFlags, ColumnNames.ComplianceTag,
                          ColumnNames.LabelMetadata, ColumnNames.HoldTags, ColumnNames.RecordDeclarationID, ColumnNames.UiVersion, ColumnNames.Attachments,
                          ColumnNames.Title, ColName.ContentType, ColName.ComplianceAssetId, ColumnNames.Description, ColumnNames.PublishingPageLayout, ColumnNames.VariationString, ColumnNames.PublishingPageImage,
                          ColumnNames.PublishingIsFurlPage, ColumnNames.FromAddress, ColumnNames.BccAddress, ColumnNames.MimeVersion, ColumnNames.CcAddress, _
                          ColumnNames.Priority, ColumnNames.ReplyTo, ColumnNames.ExpirationTime, ColumnNames.SendTime, ColumnNames.ToAddress, ColumnNames.Subject,
                          ColumnNames.FileSizeDisplay, ColumnNames.Author, ColumnNames.SharedWithUsers, ColumnNames.Modified})
    End Sub

    ''' <summary>
    ''' Reloads the grid from the template just picked, but not during Load. DoNotReloadColCombo is
    ''' raised so LoadMapping reads the template file rather than the task's stored mapping; the
    ''' selection is passed as an object and converted with CStr by the process handler.
    ''' </summary>
    Private Sub columnMappingCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles columnMappingCombo.SelectedIndexChanged
        Try
            If IsLoadingComplete And IsLoadingForm Then
                DoNotReloadColCombo = True

                processStatusUpdater.StartProcess(Me, "Load Column Mapping", columnMappingCombo.SelectedItem)
                IsDirty = True

                DoNotReloadColCombo = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "columnMappingCombo_SelectedIndexChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the grid, asks for a template name, then writes the grid to that template through
    ''' CollectSettings and lists the name if it is new.
    ''' </summary>
    Private Sub btnSaveNewColumnTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveNewColumnTemplate.Click
        Dim isNewSelected As Boolean = False
        Dim ColMapName As String = String.Empty
        Try
            If ValidateMapping() Then

                isNewSelected = False
                ColMapName = String.Empty
                Dim itemList As New List(Of String)
                For Each item In Me.columnMappingCombo.Items
                    itemList.Add(item.ToString)
                Next
                ' The current template names are passed to the dialog; DestinationName is read
                ' only when the dialog returns OK.
                Dim tempWindow As New MappingDestinationDialog("", itemList, True)
                Dim result As DialogResult = tempWindow.ShowDialog(Me)
                If result = System.Windows.Forms.DialogResult.OK Then
                    isNewSelected = True
                    ColMapName = tempWindow.DestinationName
                Else : isNewSelected = False
                End If

                If isNewSelected Then
                    ' GUI entries are checked again after the dialog closes, before anything is
                    ' written.
                    If Not ValidateGUIEntries() Then
                        Return
                    End If

                    If Not columnMappingCombo.Items.Contains(ColMapName) Then
                        columnMappingCombo.Items.Add(ColMapName)
                    End If

                    Cursor.Current = Cursors.WaitCursor
                    ' CollectSettings reads the template of that name through
                    ' MappingSettings.LoadSettings, replaces its columns with the grid rows and
                    ' saves it.
                    CollectSettings(ColMapName)

                    MessageBox.Show("Mapping settings is saved as" & ColMapName & "template.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Cursor.Current = Cursors.Default
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "btnSaveNewColumnTemplate_Click", ex.Message)
        Finally
            IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Discards grid edits by reloading the selected template from its file; DoNotReloadColCombo
    ''' keeps LoadMapping from using the task's stored mapping instead. With no selection ToString
    ''' throws and the error is only logged.
    ''' </summary>
    Private Sub btnRestoreMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreMapping.Click
        Try
            DoNotReloadColCombo = True

            processStatusUpdater.StartProcess(Me, "Load Column Mapping", columnMappingCombo.SelectedItem.ToString)

            DoNotReloadColCombo = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "btnRestoreMapping_Click", ex.Message)
        End Try
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Back is offered only when the navigator has a previous view.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return If(Me.Navigator.PreviousViewName = String.Empty, False, True)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered on the last view, or on any view when the host form is not a new-task
    ''' form.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return If(Me.Navigator.NextViewName = String.Empty, True, False) Or If(Not WizardBase.IsNewTaskForm(Me.ParentForm), True, False)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return If(Me.Navigator.NextViewName = String.Empty, False, True)
        End Get
    End Property

    ''' <summary>
    ''' Going back does not run Validate, so incomplete rows can be left in place.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' IsLoadingForm is held False while lists and grid are built, so the change handlers neither
    ''' mark edits nor open dialogs during that time. Order matters: functionCols and panelControls
    ''' are filled before GetComboBoxItemList copies them into the shared choices, and the choices
    ''' exist before LoadColMapping builds the grid.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        Try
            Application.EnableVisualStyles()
            ' The navigator host's task settings replace those given to the constructor.
            TaskSettings = DirectCast(Navigator, NavigatorHost).TaskSettings
            IsNewConfig = DirectCast(Me.ParentForm, WizardHost).WizardBaseObject.IsNewTask
            IsLoadingForm = False
            fManagerSettings = ColumnManagerSettings.LoadSettings()
            ' Both lists are cleared before refilling so repeated loads do not add duplicates.
            functionCols.Clear()
            functionCols.AddRange(GetColumnMapCols())
            panelControls.Clear()
            panelControls.AddRange(GetColumnManagerCols())
            GetComboBoxItemList()
            LoadColMapping()
            IsLoadingForm = True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "Load", ex.Message)
        Finally
            IsDirty = True
            ' A new task counts as changed, so its first Save writes the grid into the task even
            ' if the user edited nothing.
            dirtyColChangedState = IsNewConfig
            IsDirty = True
        End Try

    End Sub

    ''' <summary>
    ''' Base validation runs first, then ValidateMapping, which shows at most one message. An
    ''' exception is logged and fails validation.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Try
            If Not MyBase.Validate() Then Return False

            If ValidateMapping() Then Return True Else Return False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "Validate", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Custom property names not yet among the column manager's file property columns, using a
    ''' case-sensitive invariant-culture comparison, with empty names skipped. The query is returned
    ''' unevaluated, so it reads the settings only when Save enumerates it.
    ''' </summary>
    Private Function GetSelectedColumnList() As IEnumerable(Of String)
        Dim enumColList = (From fileCol In panelControls Where Not fManagerSettings.ColumnManager.FilePropertyColumns.Contains(fileCol, StringComparer.InvariantCulture) And Not String.IsNullOrEmpty(fileCol) Select fileCol)
        Return enumColList
    End Function

    ''' <summary>
    ''' Writes the template name and options into the task; when rows changed, it also rewrites the
    ''' task's mapping rows and stores new custom names. MyBase.Save is in Finally, so it runs even
    ''' if this part fails.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            TaskSettings.Lookup.MappingOption = Pelvera.DocKIT.AllList.Updating.Model.MappingOptions.UseTemplate
            TaskSettings.Lookup.MetadataOption = MetadataOptions.ColumnMapping

            Dim ColMappingName As String = String.Empty
            ' With no selected template, ToString throws, the rest is skipped and only MyBase.Save
            ' runs.
            ColMappingName = (columnMappingCombo.SelectedItem.ToString)

            TaskSettings.Lookup.TemplateName = ColMappingName

            ' An edited grid keeps its rows in the task but loses the template name once
            ' dirtyCreateMapTemplate is set.
            If dirtyColChangedState Then
                If dirtyCreateMapTemplate Then
                    TaskSettings.Lookup.TemplateName = ""
                End If

                ' UpdateMappingSetting runs inside this call and may add typed values to
                ' panelControls, so it has to come before the custom names are merged below.
                SaveMappingSettingsToFile()

                fManagerSettings.ColumnManager.FilePropertyColumns.AddRange(GetSelectedColumnList())
                ' New custom names are merged into the column manager settings and saved, so they
                ' are offered as custom properties on later loads.
                fManagerSettings.SaveSettings()
                dirtyColChangedState = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ColumnMappingView).Name, "Save", ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the shared choices in a fixed order: one empty ungrouped item, custom properties,
    ''' file properties, the function builder entry, then the metadata file columns. Each item's
    ''' Value is the collection size at creation, e.g. the empty item gets 0 and the first custom
    ''' property 1.
    ''' </summary>
    Private Function GetComboBoxItemList() As Object
        comboBoxItemCollection.Clear()

        comboBoxItemCollection.Add(createComboBoxItem("", ""))

        For Each sourceColList As String In panelControls
            comboBoxItemCollection.Add(createComboBoxItem(customProperties, sourceColList))
        Next

        For Each spDefaultCols As String In desCols
            comboBoxItemCollection.Add(createComboBoxItem(fileProperties, spDefaultCols))
        Next

        comboBoxItemCollection.Add(createComboBoxItem(msgUserDef, functionBuilder))

        For Each sourceFileList As String In functionCols
            comboBoxItemCollection.Add(createComboBoxItem(metadataFile, sourceFileList))
        Next
    End Function

    ''' <summary>
    ''' Fills the template list, selects the task's template and builds the grid for it.
    ''' </summary>
    Private Sub LoadColMapping()
        Dim selectedIndex As Integer
        Try
            ' LoadMapList clears and refills the template combo, creating the default template
            ' when it is absent.
            processStatusUpdater.StartProcess(Me, "LoadMapList", Nothing)
            ColumnMappingPanel.Enabled = True
            ' The task's template is selected, or the first entry when it is not listed. The template
            ' combo's handler ignores this because IsLoadingForm is still False.
            selectedIndex = Math.Max(0, columnMappingCombo.Items.IndexOf(If(TaskSettings.Lookup.TemplateName, String.Empty)))
            columnMappingCombo.SelectedIndex = selectedIndex
            ' The grid is built from the task's TemplateName, not from the combo's selection, so a
            ' name that is not listed still reaches LoadMapping; a null or empty name becomes the
            ' none template there.
            processStatusUpdater.StartProcess(Me, "Load Column Mapping", TaskSettings.Lookup.TemplateName)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "LoadColMapping", ex.Message)
        End Try
    End Sub

    Private Function GetColumnMapCols() As List(Of String)
        Dim selectedCols As New List(Of String)
        If TaskSettings.Lookup.Columns IsNot Nothing AndAlso TaskSettings.Metadata.selectedColumns IsNot Nothing Then
            ' Returns an empty list when Lookup.Columns or the selected columns are Nothing.
            selectedCols.AddRange(TaskSettings.Metadata.selectedColumns.Select(Function(z) z).ToArray)
        End If
        Return selectedCols
    End Function

    ''' <summary>
    ''' Returns a copy of the column manager's file property columns, or an empty list when no
    ''' settings are loaded.
    ''' </summary>
    Private Function GetColumnManagerCols() As List(Of String)
        'File properties cols added to source collection
        Dim selectedCols As New List(Of String)
        If fManagerSettings IsNot Nothing Then selectedCols.AddRange(fManagerSettings.ColumnManager.FilePropertyColumns)
        Return selectedCols
    End Function

    ''' <summary>
    ''' Rebuilds the grid: disposes the old row controls, refills columns through LoadMapping, then
    ''' creates controls through CreateGrid. A null or empty name loads the none template.
    ''' </summary>
    Private Sub PreviouslyUsedConfiguration(ByVal mappingName As String)
        Try
            IsNewConfig = DirectCast(Me.ParentForm, WizardHost).WizardBaseObject.IsNewTask
            ' Redraw of the container is locked only after Load and released in Finally, even when
            ' loading fails.
            If (IsLoadingForm) Then
                AppUtilities.ComHandles.LockWindowUpdate(ColumnMappingContainer.Handle)
            End If

            ' A copy of the collection is iterated because disposing a child control removes it
            ' from ControlPanel.Controls.
            For Each oldControl As Control In ControlPanel.Controls.Cast(Of Control)().ToList()
                oldControl.Dispose()
            Next
            ControlPanel.Controls.Clear()
            columns.Clear()
            If (mappingName Is Nothing) Or (String.IsNullOrEmpty(mappingName)) Then
                LoadMapping(My.Resources.none_Template)
            Else
                LoadMapping(mappingName) 'create a screen
            End If
            ' Control names restart at 0 for the new grid.
            rowIndex = 0
            CreateGrid()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "PreviouslyUsedConfiguration", ex.Message)
        Finally
            If (IsLoadingForm) Then
                AppUtilities.ComHandles.LockWindowUpdate(IntPtr.Zero)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The task's stored mapping is used only for an existing task that has stored rows, and only
    ''' when the load is not a template reload. Otherwise the named template is read, or
    ''' LoadNewMapping is used for the none template. Every selected metadata column is then
    ''' appended as a row, unless the stored mapping was used or the template is the default one.
    ''' </summary>
    Private Sub LoadMapping(ByVal mappingName As String)

        Dim isMappingSaved As Boolean = False

        Try
            IsNewConfig = DirectCast(Me.ParentForm, WizardHost).WizardBaseObject.IsNewTask

            If Not IsNewConfig And TaskSettings.Metadata.columnMapping.Count > 0 And Not DoNotReloadColCombo Then
                isMappingSaved = ReadColumnMappingFromSettingsFile()
            Else
                If mappingName <> My.Resources.none_Template Then
                    columnMapping = MappingSettings.LoadSettings(mappingName)
                    ' When the loaded template reports itself as an existing saved one, it is
                    ' copied into the task settings and the task is saved at once.
                    If Not String.IsNullOrEmpty(mappingName) And MappingSettings.IsSavedExistingTemplate Then
                        TaskSettings.CreateTemplate(columnMapping)
                        TaskSettings.Save()
                    End If
                Else : columnMapping = Nothing
                End If

                If columnMapping IsNot Nothing Then
                    Dim folderName As String = String.Empty
                    ' An alternate name stored as DefaultBlank, in any case, is shown as an empty
                    ' text box.
                    folderName = IIf(String.Equals(columnMapping.MetadataSettings.AlternateFileName, "DefaultBlank", StringComparison.InvariantCultureIgnoreCase), "", columnMapping.MetadataSettings.AlternateFileName)
                    ' The template's file name settings become row 0. GetOption turns the name
                    ' option into a group; for example FileProperties becomes the file properties
                    ' group and Custom becomes "Blank".
                    LoadRow(ColumnNames.Name, columnMapping.MetadataSettings.FileName, folderName, GetOption(columnMapping.MetadataSettings.FileNameOption, 0), True)

                    For Each column As MappingColumns In columnMapping.ColumnMapping.Columns
                        Try
                            Dim typeofcolumn As String = String.Empty
                            ' Known type strings pass through unchanged; any other type leaves an
                            ' empty string, which LoadRow maps to the SPDefault group.
                            Select Case column.type
                                Case "Blank"
                                    typeofcolumn = "Blank"
                                Case metadataFile
                                    typeofcolumn = metadataFile
                                Case fileProperties
                                    typeofcolumn = fileProperties
                                Case customProperties
                                    typeofcolumn = customProperties
                                Case useFunction
                                    typeofcolumn = useFunction
                                Case "Blank"
                                    typeofcolumn = "Blank"
                            End Select
                            LoadRow(column.Destination, column.Source, column.DefaultValue, typeofcolumn, False)

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "LoadMapping-if", ex.Message)
                        End Try
                    Next
                Else
                    LoadNewMapping()
                End If
            End If

            ' ReadColumnMappingFromSettingsFile returns True whenever it saw a stored row, so
            ' metadata columns are appended only on the template and none paths.
            If Not isMappingSaved AndAlso Not String.Equals(mappingName, My.Resources.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Then
                FileManagerFilePropertyColumns()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "LoadMapping-General", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a row definition to the list of columns to be shown in the grid.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRow(ByVal dest As String, ByVal source As String, ByVal value As String, ByVal type As String, ByVal spDefault As Boolean)
        Try
            Dim typeOfColumn As ColumnType
            Dim typeOfGroup As ColumnFrom
            ' spDefault picks between the two column types, and the group is derived from the type
            ' string, starting from SPDefault. For example "Metadata File" gives MetadataFile,
            ' while "Blank", an empty string or any unknown string leaves SPDefault.
            typeOfColumn = IIf(spDefault, ColumnType.SharePointDefaultColumns, ColumnType.UserDefinedColumns)
            typeOfGroup = ColumnFrom.SPDefault

            Select Case type
                Case "Blank"
                    typeOfGroup = ColumnFrom.SPDefault

                Case metadataFile
                    typeOfGroup = ColumnFrom.MetadataFile

                Case fileProperties
                    typeOfGroup = ColumnFrom.FileProperties

                Case customProperties
                    typeOfGroup = ColumnFrom.CustomProperties

                Case useFunction
                    typeOfGroup = ColumnFrom.UseFunction

                Case "Blank"
                    typeOfGroup = ColumnFrom.Specific
            End Select
            ' A default value of "None", in any case, is stored as empty.
            If String.Equals(value, userOrDateBlank, StringComparison.InvariantCultureIgnoreCase) Then
                value = ""
            End If
            ' Errors are logged and only this row is dropped, so one bad entry does not stop the
            ' rest of the mapping from loading.
            columns.Add(New ColumnDefinition(source, dest, value, typeOfColumn, typeOfGroup))

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "LoadRow", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Turns the task's stored entries into rows in stored order. Entries with an empty target are
    ''' skipped, and metadata file entries are kept only while their source is still among the
    ''' task's selected columns, so deselecting a metadata column drops its mapping. Returns True
    ''' when any entry existed, even if all were skipped; exceptions propagate to LoadMapping's
    ''' handler.
    ''' </summary>
    Private Function ReadColumnMappingFromSettingsFile() As Boolean
        Dim isMappingSaved As Boolean = False
        For Each colMap As Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping In TaskSettings.Metadata.columnMapping
            isMappingSaved = True
            If Not String.IsNullOrEmpty(colMap.Target) Then
                Dim default1 As Boolean
                ' Ten target names get the spDefault type, compared case-insensitively.
                default1 = IIf(colMap.Target.Equals(ColumnNames.Name, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.ContentType, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.ModifiedBy, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.ComplianceAssetId, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.ParentID, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.Edit, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.DocIcon, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.Created, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.Editor, StringComparison.InvariantCultureIgnoreCase) Or colMap.Target.Equals(ColumnNames.CheckoutUser, StringComparison.InvariantCultureIgnoreCase), True, False)
                If String.Equals(colMap.Type, metadataFile, StringComparison.InvariantCultureIgnoreCase) Then
                    If TaskSettings.Metadata.selectedColumns.Contains(colMap.Source) Then
                        LoadRow(colMap.Target, colMap.Source, colMap.Default, colMap.Type, default1)
                    End If
                Else
                    LoadRow(colMap.Target, colMap.Source, colMap.Default, colMap.Type, default1)
                End If

            End If
        Next
        Return isMappingSaved
    End Function

    ''' <summary>
    ''' The first row's controls come from CreateRow. For each definition the current last-row
    ''' controls are filled, then the row button's add action commits that row and creates the next
    ''' empty one, so the panel always ends with one trailing empty row. Afterwards, controls that
    ''' must not change are disabled.
    ''' </summary>
    Private Sub CreateGrid()
        Try
            ' rowNumber ends equal to columns.Count + 1, which is also the number of control rows
            ' including the trailing empty one.
            Dim rowNumber As Integer = 1
            createDestinationcolumn()
            For Each selectedRow As ColumnDefinition In columns
                If rowNumber = 1 Then
                    CreateRow(selectedRow.ColumnTitle)
                End If
                Dim valueType As String
                valueType = "Blank"
                If selectedRow.ColumnSource = ColumnFrom.SPDefault Then
                    valueType = "Blank"
                ElseIf selectedRow.ColumnSource = ColumnFrom.MetadataFile Then
                    valueType = metadataFile
                ElseIf selectedRow.ColumnSource = ColumnFrom.FileProperties Then
                    valueType = fileProperties
                ElseIf selectedRow.ColumnSource = ColumnFrom.CustomProperties Then
                    valueType = customProperties
                ElseIf selectedRow.ColumnSource = ColumnFrom.UseFunction Then
                    valueType = msgUserDef
                ElseIf selectedRow.ColumnSource = ColumnFrom.Specific Then
                    valueType = "Blank"
                End If

                ' Target entries are rebuilt for each loaded row with the fixed names plus the
                ' metadata columns; rows added later by the button get only the metadata columns
                ' from CreateRow.
                UseFunctionColumnTarget.Items.Clear()
                UseFunctionColumnTarget.Items.AddRange(spDefaultColumnList.ToArray)
                UseFunctionColumnTarget.Items.AddRange(functionCols.ToArray)

                UseFunctionColumnTarget.Text = selectedRow.ColumnTitle

                UseFunctionColumnSource.Text = selectedRow.ColumnDescription

                Try
                    ' The mapping combo is matched on group and display. A file properties row
                    ' whose source is a desCols name matches at once. A custom property not yet
                    ' offered fails here: ValidateRowData adds it to its group and the second
                    ' query finds it. If it is still unmatched, the source is shown as free text.
                    Dim matches As IEnumerable(Of ChoiceItem) = (From z In comboBoxItemCollection Where z.Group = valueType And z.Display = selectedRow.ColumnName Select z).ToList

                    If matches.Count > 0 Then
                        UseFunctionColumnMapping.SelectedItem = matches.FirstOrDefault
                        UseFunctionColumnMapping.SetIndex(UseFunctionColumnMapping.Items.IndexOf(matches.FirstOrDefault))
                    Else
                        'This means serialized value is either column name or a function

                        ValidateRowData(selectedRow, -1)

                        Dim itemMatch As IEnumerable(Of ChoiceItem) = (From z In comboBoxItemCollection Where z.Group = valueType And z.Display = selectedRow.ColumnName Select z).ToList

                        If itemMatch.Count > 0 Then
                            UseFunctionColumnMapping.SelectedItem = itemMatch.FirstOrDefault
                            UseFunctionColumnMapping.SetIndex(UseFunctionColumnMapping.Items.IndexOf(itemMatch.FirstOrDefault))
                        Else

                            UseFunctionColumnMapping.SelectedItem = Nothing
                            UseFunctionColumnMapping.Text = selectedRow.ColumnName
                        End If

                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "CreateGrid", ex.Message)
                End Try
                ' The next row's target is put in the button's Tag, which btnEdit_Click passes on
                ' to CreateRow.
                Dim currentRowIndex As Integer = Me.columns.IndexOf(selectedRow)
                If currentRowIndex < Me.columns.Count - 1 Then
                    Dim nextRow As ColumnDefinition = Me.columns.Item(currentRowIndex + 1)
                    Me.UseFunctionColumnEdit.Tag = nextRow.ColumnTitle
                End If
                ' PerformClick does not always raise Click, for example before the button can be
                ' selected. EditEvent shows whether the handler ran; if not, it is called directly
                ' so each row is committed once.
                UseFunctionColumnEdit.PerformClick()
                If Not Me.EditEvent Then
                    Me.btnEdit_Click(UseFunctionColumnEdit, Nothing)
                    Me.EditEvent = False
                Else : Me.EditEvent = False
                End If

                rowNumber = rowNumber + 1
            Next

            ' Two or more rows means at least twelve controls, so indexes up to 11 exist. For the
            ' default template the mapping combo, target combo and button of its first three rows
            ' are locked; for any other template only row 0's target and button are. Both paths
            ' return, so the none-template check below runs only for grids with fewer than two
            ' rows.
            If rowNumber >= 3 Then
                Try
                    If columnMappingCombo.SelectedItem.ToString() = My.Resources.DefaultMappingName Then

                        DirectCast(ControlPanel.Controls.Item(3), System.Windows.Forms.Button).Enabled = False
                        DirectCast(ControlPanel.Controls.Item(7), System.Windows.Forms.Button).Enabled = False
                        DirectCast(ControlPanel.Controls.Item(11), System.Windows.Forms.Button).Enabled = False

                        DirectCast(ControlPanel.Controls.Item(0), System.Windows.Forms.ComboBox).Enabled = False
                        DirectCast(ControlPanel.Controls.Item(4), System.Windows.Forms.ComboBox).Enabled = False
                        DirectCast(ControlPanel.Controls.Item(8), System.Windows.Forms.ComboBox).Enabled = False

                        DirectCast(ControlPanel.Controls.Item(1), System.Windows.Forms.ComboBox).Enabled = False
                        DirectCast(ControlPanel.Controls.Item(5), System.Windows.Forms.ComboBox).Enabled = False
                        DirectCast(ControlPanel.Controls.Item(9), System.Windows.Forms.ComboBox).Enabled = False
                        Return
                    End If

                    DirectCast(ControlPanel.Controls.Item(1), System.Windows.Forms.ComboBox).Enabled = False
                    DirectCast(ControlPanel.Controls.Item(3), System.Windows.Forms.Button).Enabled = False
                    Return
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(ColumnMappingView).Name, "CreateGrid : Disabling UI controls", "Exception", ex.Message)
                    Return
                End Try

            End If

            ' For the none template, row 0's target and button are locked so the name row's target
            ' cannot change.
            If rowNumber >= 1 Then
                If columnMappingCombo.SelectedItem.ToString() = My.Resources.none_Template Then
                    DirectCast(ControlPanel.Controls.Item(1), System.Windows.Forms.ComboBox).Enabled = False
                    DirectCast(ControlPanel.Controls.Item(3), System.Windows.Forms.Button).Enabled = False
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "CreateGrid", ex.Message)
        Finally
            IsCreatingGrid = False
        End Try
    End Sub

    ''' <summary>
    ''' Replaces columns with three spDefault rows for name, content type and compliance asset id.
    ''' The type argument is a ColumnType value, not a group name, so it matches no group and
    ''' LoadRow leaves the rows in SPDefault.
    ''' </summary>
    Private Sub LoadDefaultMapping()
        columns.Clear()
        LoadRow(ColumnNames.Name, ColumnNames.Name, "", ColumnType.SharePointDefaultColumns, True)
        LoadRow(ColumnNames.ContentType, ColName.ContentType, "", ColumnType.SharePointDefaultColumns, True)
        LoadRow(ColumnNames.ComplianceAssetId, ColName.ComplianceAssetId, "", ColumnType.SharePointDefaultColumns, True)
    End Sub

    ''' <summary>
    ''' Row 0 for the none template is the name column mapped from itself; LoadMapping then appends
    ''' the metadata columns after it.
    ''' </summary>
    Private Sub LoadNewMapping()
        columns.Clear()
        LoadRow(ColumnNames.Name, ColumnNames.Name, "", ColumnType.SharePointDefaultColumns, True)
    End Sub

    ''' <summary>
    ''' Adds one row per selected metadata column, mapping the column to itself from the metadata
    ''' file group; a column named X gets target X and source X. The ten listed names get the
    ''' spDefault type. A failing column is logged and skipped.
    ''' </summary>
    Private Sub FileManagerFilePropertyColumns()
        If TaskSettings.Metadata.selectedColumns IsNot Nothing Then
            For Each column As String In TaskSettings.Metadata.selectedColumns
                Try
                    Dim spDefault As Boolean
                    spDefault = IIf(column.Equals(ColumnNames.Name, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.ContentType, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.ComplianceAssetId, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.ModifiedBy, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.ParentID, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.Edit, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.DocIcon, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.Created, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.Editor, StringComparison.InvariantCultureIgnoreCase) Or column.Equals(ColumnNames.CheckoutUser, StringComparison.InvariantCultureIgnoreCase), True, False)
                    LoadRow(column, column, "", metadataFile, spDefault)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "FileManagerFilePropertyColumns", ex.Message)
                End Try
            Next
        End If
    End Sub

#Region "Validate"

    ''' <summary>
    ''' GUI checks come first and the duplicate check runs only when they pass, so the user sees at
    ''' most one message per attempt.
    ''' </summary>
    Private Function ValidateMapping() As Boolean
        Dim validate As Boolean = True
        If Not ValidateGUIEntries() Then
            validate = False
        End If

        If validate Then
            If ValidateMappingDataConsistency() Then
                validate = True
            Else : validate = False
            End If
        End If

        Return validate
    End Function

    ''' <summary>
    ''' Looks for another row whose target equals cmbDestinationText, ignoring case. Only target
    ''' combos are compared, the combo named comboName is skipped, and a target counts if it has
    ''' text or a selection. Example: row 0's target "Name" and a later row typed "name" give the
    ''' warning. Returns False on a duplicate, and also when an exception leaves result unset.
    ''' </summary>
    Private Function ValidateDestDuplicates(ByVal comboName As String, ByVal cmbDestinationText As String) As Boolean
        Dim result As Boolean

        Try

            Dim hasError As Boolean = False

            For Each ctl As Object In ControlPanel.Controls

                Dim index As Integer = ControlPanel.Controls.IndexOf(CType(ctl, Control))
                ' (index + 1) Mod 4 gives the position within a row: 1 mapping combo, 2 target
                ' combo, 3 text box, 0 button.
                Dim fieldGroup As Integer = (index + 1) Mod 4
                If Not fieldGroup = 0 And TypeOf ctl Is ComboBox Then
                    Dim destinationCombo As ComboBox = CType(ctl, ComboBox)
                    If Not String.IsNullOrEmpty(destinationCombo.Text) Or Not destinationCombo.SelectedItem Is Nothing Then
                        Select Case fieldGroup
                            Case 2
                                If comboName <> destinationCombo.Name Then
                                    If destinationCombo.Text.ToLower.Equals(cmbDestinationText.ToLower()) Or (destinationCombo.SelectedItem IsNot Nothing AndAlso destinationCombo.SelectedItem.ToString.ToLower.Equals(cmbDestinationText.ToLower())) Then
                                        MessageBox.Show("Destination column '" & cmbDestinationText & "' is already added to column map.", my_applicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        hasError = True
                                        destinationCombo.Focus()
                                        Exit For
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next

            result = IIf(hasError, False, True)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "ValidateDestDuplicates", ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Checks only the latest row's target, held in UseFunctionColumnTarget: an enabled target with
    ''' no text and no selection blocks adding a new row.
    ''' </summary>
    Private Function ValidateBuildFunctionEmptyFields() As Boolean
        Dim result As Boolean = True
        Try
            If UseFunctionColumnTarget.Enabled And String.IsNullOrEmpty(UseFunctionColumnTarget.Text) And UseFunctionColumnTarget.SelectedItem Is Nothing And result Then
                MessageBox.Show(My.Resources.error_enter_destination, my_applicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                result = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "ValidateBuildFunctionEmptyFields", ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Walks the mapping and target combos of every row and stops at the first problem. An empty
    ''' target fails unless its row's button is still the add button, which only the trailing empty
    ''' row has, and the walk ends there. An empty mapping combo fails when its row's target is in
    ''' metaDataColumnList.
    ''' </summary>
    Private Function ValidateGUIEntries() As Boolean
        Dim validationSuccess As Boolean = True
        Try
            For Each ctl As Object In ControlPanel.Controls
                Dim ctlIndex As Integer = ControlPanel.Controls.IndexOf(CType(ctl, Control))
                Dim ctlGroup As Integer = ((ctlIndex + 1) Mod 4)

                'skip edit buttons
                If Not ctlGroup = 0 And Not ctlGroup = 3 Then
                    Dim combo As ComboBox = CType(ctl, ComboBox)

                    If combo.Enabled And String.IsNullOrEmpty(combo.Text) Then
                        If combo.Enabled And String.IsNullOrEmpty(combo.Text) Then
                            If combo.SelectedItem Is Nothing Or (DirectCast(combo.SelectedItem, ChoiceItem) IsNot Nothing AndAlso String.IsNullOrEmpty(DirectCast(combo.SelectedItem, ChoiceItem).Group)) Then
                                If ctlGroup = 2 Then
                                    ' For a target at 4k+1, the row's button is at 4k+3.
                                    Dim editButton As Button = CType(ControlPanel.Controls.Item(ctlIndex + 2), Button)
                                    If editButton.ImageIndex = 0 Then
                                        Exit For
                                    End If
                                    MessageBox.Show(My.Resources.error_enter_destination, my_applicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    combo.Focus()
                                    validationSuccess = False
                                    Exit For
                                ElseIf ctlGroup = 1 Then
                                    ' For a mapping combo at 4k, the row's target is at 4k+1.
                                    Dim combocolumn As ComboBox = CType(ControlPanel.Controls.Item(ctlIndex + 1), ComboBox)
                                    If metaDataColumnList.Contains(combocolumn.Text, StringComparer.InvariantCultureIgnoreCase) Then
                                        MessageBox.Show(My.Resources.error_enter_destination _
                                                            & Environment.NewLine & String.Format(My.Resources.error_duplicate_column, String.Join(",", metaDataColumnList)).Trim.TrimEnd(New Char() {","c}), my_applicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        combo.Focus()
                                        validationSuccess = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "ValidateGUIEntries", ex.Message)
        End Try

        Return validationSuccess
    End Function

    ''' <summary>
    ''' Runs the duplicate check for each enabled target combo and stops at the first duplicate.
    ''' Disabled targets, such as row 0's, are not checked themselves but are still compared against
    ''' by ValidateDestDuplicates.
    ''' </summary>
    Private Function ValidateMappingDataConsistency() As Boolean
        Dim validationSuccess As Boolean = True
        Try

            For Each ctl As Object In ControlPanel.Controls

                Dim ctlIndex As Integer = ControlPanel.Controls.IndexOf(CType(ctl, Control))
                Dim ctlGroup As Integer = ((ctlIndex + 1) Mod 4)

                'skip edit buttons
                If Not ctlGroup = 0 And TypeOf ctl Is ComboBox Then
                    Dim combo As ComboBox = Nothing
                    combo = CType(ctl, ComboBox)
                    If combo.Enabled Then
                        Select Case ctlGroup
                            Case 2
                                validationSuccess = ValidateDestDuplicates(combo.Name, combo.Text.Trim)
                                If Not validationSuccess Then
                                    Return False
                                End If
                        End Select
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "ValidateMappingDataConsistency", ex.Message)
        End Try

        Return True
    End Function

#End Region

#Region "Mapping"

    ''' <summary>
    ''' Copies the grid into the task's mapping rows; errors are logged rather than raised, so Save
    ''' carries on.
    ''' </summary>
    Private Sub SaveMappingSettingsToFile()
        Try
            UpdateMappingSetting()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "SaveMappingSettingsToFile", ex.Message)
        Finally
            IsDirty = True
        End Try

    End Sub

#End Region

#Region "Generate Rows"

    ''' <summary>
    ''' Method to create controls like combobox,textbox,button etc and add it to the control panel.
    ''' </summary>
    ''' <param name="txtColSource">txtColSource</param>
    ''' <remarks></remarks>
    Private Sub CreateRow(ByVal txtColSource As String)
        Try
            ' From here the UseFunction fields refer to the new row; the previous row's controls
            ' stay in ControlPanel.
            UseFunctionColumnMapping = New MappingComboBox
            UseFunctionColumnTarget = New System.Windows.Forms.ComboBox()
            UseFunctionColumnSource = New System.Windows.Forms.TextBox()
            UseFunctionColumnEdit = New System.Windows.Forms.Button()

            ' Names end with rowIndex, so ValidateDestDuplicates can tell each row's target combo
            ' apart by name.
            UseFunctionColumnMapping.Name = ("UseFunctionColumnMapping" & CStr(rowIndex))
            UseFunctionColumnTarget.Name = ("UseFunctionColumnTarget" & CStr(rowIndex))
            UseFunctionColumnSource.Name = ("UseFunctionColumnSource" & CStr(rowIndex))
            UseFunctionColumnEdit.Name = ("UseFunctionColumnEdit" & CStr(rowIndex))

            UseFunctionColumnMapping.DropDownStyle = ComboBoxStyle.DropDown
            UseFunctionColumnTarget.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            UseFunctionColumnTarget.AutoCompleteSource = AutoCompleteSource.ListItems

            ' Add all of the event hooks
            AddHandler UseFunctionColumnMapping.SelectedIndexChanged, New EventHandler(AddressOf Me.UseFunctionColumnMapping_SelectedIndexChanged)
            AddHandler UseFunctionColumnMapping.SelectionChangeCommitted, New EventHandler(AddressOf Me.UseFunctionColumnMapping_SelectionChangeCommitted)
            AddHandler UseFunctionColumnMapping.TextChanged, New EventHandler(AddressOf Me.UseFunctionColumnMapping_TextChanged)
            AddHandler UseFunctionColumnTarget.TextChanged, New EventHandler(AddressOf Me.UseFunctionColumnTarget_TextChanged)
            AddHandler UseFunctionColumnTarget.GotFocus, New EventHandler(AddressOf Me.UseFunctionColumnTarget_GotFocus)
            AddHandler UseFunctionColumnSource.GotFocus, New EventHandler(AddressOf Me.UseFunctionColumnSource_GotFocus)
            AddHandler UseFunctionColumnSource.TextChanged, New EventHandler(AddressOf Me.UseFunctionColumnSource_TextChanged)
            ' Every row button uses btnEdit_Click; its ImageIndex decides whether it adds or
            ' removes a row.
            AddHandler UseFunctionColumnEdit.Click, New EventHandler(AddressOf Me.btnEdit_Click)

            UseFunctionColumnMapping.Width = 200
            UseFunctionColumnTarget.Width = 190
            UseFunctionColumnSource.Width = 150
            UseFunctionColumnEdit.Width = 23

            UseFunctionColumnMapping.DropDownStyle = ComboBoxStyle.DropDown
            UseFunctionColumnMapping.IntegralHeight = False
            UseFunctionColumnTarget.IntegralHeight = False

            UseFunctionColumnMapping.MaxDropDownItems = 10
            UseFunctionColumnTarget.MaxDropDownItems = 8

            'Set flat style
            UseFunctionColumnMapping.FlatStyle = System.Windows.Forms.FlatStyle.Standard
            UseFunctionColumnTarget.FlatStyle = System.Windows.Forms.FlatStyle.Standard
            UseFunctionColumnEdit.FlatStyle = System.Windows.Forms.FlatStyle.Standard

            'Set item source
            UseFunctionColumnMapping.ValueMember = ComboValue
            UseFunctionColumnMapping.DisplayMember = ComboBoxDisplay
            UseFunctionColumnMapping.SetGroupMember(ComboBoxGroup)
            ' Each combo gets its own BindingSource over the shared collection.
            UseFunctionColumnMapping.BindObservableCollection(New BindingSource(comboBoxItemCollection, String.Empty))

            UseFunctionColumnTarget.Items.Clear()
            UseFunctionColumnTarget.Items.AddRange(functionCols.ToArray)

            UseFunctionColumnEdit.ImageList = ilButtonImages
            ' ImageIndex 0 marks an add button; btnEdit_Click switches it to 1 (remove) when the
            ' row is committed.
            UseFunctionColumnEdit.ImageIndex = 0
            UseFunctionColumnEdit.UseVisualStyleBackColor = True

            ' This add order fixes the 4k to 4k+3 positions that validation and saving read.
            ControlPanel.Controls.Add(UseFunctionColumnMapping)
            ControlPanel.Controls.Add(UseFunctionColumnTarget)
            ControlPanel.Controls.Add(UseFunctionColumnSource)
            ControlPanel.Controls.Add(UseFunctionColumnEdit)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "CreateRow", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Method is to add item in the destination combobox when add a new row.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub createDestinationcolumn()
        Try
            If columns.Count > 0 Then
                Dim s As Integer = 0
                Dim rowCount As Integer = 0
                rowCount = comboBoxItemCollection.Count

                ' Function items from the previous grid are removed, keeping only the function
                ' builder entry; walking backwards keeps RemoveAt from skipping the item after
                ' each removal.
                For s = rowCount - 1 To 0 Step -1
                    Try
                        If comboBoxItemCollection.Item(s).Group = msgUserDef And Not String.Equals(comboBoxItemCollection.Item(s).Display, functionBuilder, StringComparison.InvariantCultureIgnoreCase) Then
                            comboBoxItemCollection.RemoveAt(s)
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "createDestinationcolumn-loop", ex.Message)
                    End Try
                Next

                'For the UserDefin Destination values
                For Each item As ColumnDefinition In columns

                    Try
                        ' Each function source of the new rows is offered once, compared
                        ' case-insensitively; two rows using the same formula add a single item.
                        If item.ColumnSource = ColumnFrom.UseFunction AndAlso (From z In comboBoxItemCollection Where z.Group = msgUserDef And String.Equals(z.Display, item.ColumnName, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 Then
                            comboBoxItemCollection.Add(createComboBoxItem(msgUserDef, item.ColumnName))
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "createDestinationcolumn-internal loop", ex.Message)
                    End Try

                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "createDestinationcolumn-General", ex.Message)
        End Try
    End Sub

#End Region

#Region "Mapping"

    ''' <summary>
    ''' Writes the grid to the named template file. Row 0 becomes the template's file and folder
    ''' name settings: its mapping combo gives option and value, and its text box gives both
    ''' alternate names. Rows from index 4 on become template columns; rows with an empty target,
    ''' such as the trailing empty row, are skipped.
    ''' </summary>
    Private Sub CollectSettings(ByVal templateName As String)
        Try
            columnMapping = MappingSettings.LoadSettings(templateName)
            DirectCast(columnMapping, Pelvera.DocKIT.MappingBase).SetMappingName(templateName)
            ' Rows are written through mappingColumns, the column list read from the loaded
            ' template, after clearing it.
            mappingColumns = columnMapping.ColumnMapping.Columns
            mappingColumns.Clear()
            Dim itemCollection As ChoiceItem = DirectCast(DirectCast(ControlPanel.Controls(0), MappingComboBox).SelectedItem, ChoiceItem)
            If itemCollection IsNot Nothing Then
                ' An ungrouped selection is either the empty item, which blanks both names, or a
                ' custom value shown in the combo text.
                If itemCollection.Group = "" Then

                    If itemCollection.Display = "" Then
                        columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.DefaultBlank
                        columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.DefaultBlank

                        columnMapping.MetadataSettings.FolderName = ""
                        columnMapping.MetadataSettings.FileName = ""
                    Else
                        columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.Custom
                        columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.Custom
                        columnMapping.MetadataSettings.FolderName = DirectCast(ControlPanel.Controls(0), ComboBox).Text
                        columnMapping.MetadataSettings.FileName = DirectCast(ControlPanel.Controls(0), ComboBox).Text

                    End If
                ElseIf itemCollection.Group = metadataFile Then
                    columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.MetadataFile
                    columnMapping.MetadataSettings.FolderName = itemCollection.Display
                    columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.MetadataFile
                    columnMapping.MetadataSettings.FileName = itemCollection.Display
                ElseIf itemCollection.Group = fileProperties Then
                    columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.FileProperties
                    columnMapping.MetadataSettings.FolderName = itemCollection.Display
                    columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.FileProperties
                    columnMapping.MetadataSettings.FileName = itemCollection.Display
                ElseIf itemCollection.Group = customProperties Then
                    columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                    columnMapping.MetadataSettings.FolderName = itemCollection.Display
                    columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties
                    columnMapping.MetadataSettings.FileName = itemCollection.Display
                ElseIf itemCollection.Group = msgUserDef Then
                    columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.Function
                    columnMapping.MetadataSettings.FolderName = itemCollection.Display
                    columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.Function
                    columnMapping.MetadataSettings.FileName = itemCollection.Display

                End If
            Else
                ' With nothing selected, typed text is stored as a custom properties name.
                If String.IsNullOrEmpty(DirectCast(ControlPanel.Controls(0), ComboBox).Text) Then
                    columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.DefaultBlank
                    columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.DefaultBlank

                    columnMapping.MetadataSettings.FolderName = ""
                    columnMapping.MetadataSettings.FileName = ""

                Else
                    columnMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                    columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties
                    columnMapping.MetadataSettings.FolderName = DirectCast(ControlPanel.Controls(0), ComboBox).Text
                    columnMapping.MetadataSettings.FileName = DirectCast(ControlPanel.Controls(0), ComboBox).Text
                End If

            End If

            ' Row 0's text box feeds both alternate names; LoadMapping reads AlternateFileName
            ' back into that box.
            columnMapping.MetadataSettings.AlternateFolderName = CType(ControlPanel.Controls(2), TextBox).Text
            columnMapping.MetadataSettings.AlternateFileName = CType(ControlPanel.Controls(2), TextBox).Text

            ' Steps one row at a time from row 1; with n control rows the last start index is 4n -
            ' 4, the trailing empty row.
            For imCtlIndex As Integer = 4 To ControlPanel.Controls.Count - 4 Step 4
                Dim item As ChoiceItem = DirectCast(DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).SelectedItem, ChoiceItem)
                Try
                    Dim filter As String = String.Empty
                    Dim group As String = String.Empty

                    If item IsNot Nothing Then
                        If item.Group = "" Then
                            filter = "Blank"
                        ElseIf item.Group = metadataFile Then
                            filter = metadataFile
                        ElseIf item.Group = fileProperties Then
                            filter = fileProperties
                        ElseIf item.Group = customProperties Then
                            filter = customProperties
                        ElseIf item.Group = msgUserDef Then
                            filter = useFunction
                        End If
                        group = IIf(item.Display = "", "", item.Display)
                    Else
                        ' With nothing selected, empty text means blank; otherwise the typed text
                        ' is a custom properties source.
                        If String.IsNullOrEmpty(DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).Text) Then
                            filter = "Blank"
                        Else
                            filter = customProperties
                            group = DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).Text
                        End If
                    End If

                    Dim sourceco As String = CType(ControlPanel.Controls(imCtlIndex + 1), ComboBox).Text
                    Dim des As String = CType(ControlPanel.Controls(imCtlIndex + 2), TextBox).Text
                    If Not String.IsNullOrEmpty(filter) And Not String.IsNullOrEmpty(sourceco) Then
                        mappingColumns.Add(New MappingColumns(sourceco, filter, group, des))
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "CollectSettings", ex.Message)
                End Try
            Next
            columnMapping.SaveSettings()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "CollectSettings", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the task's mapping entries from the grid, clearing them first so the stored list
    ''' mirrors the rows. Row 0 becomes an entry targeting the name column with row 0's text box as
    ''' its default. Other rows add entries from group, source, target text and text box; typed
    ''' sources with no selection are stored as custom properties.
    ''' </summary>
    Private Sub UpdateMappingSetting()
        Try

            TaskSettings.Metadata.columnMapping.Clear()

            Dim itemCollection As ChoiceItem = DirectCast(DirectCast(ControlPanel.Controls(0), MappingComboBox).SelectedItem, ChoiceItem)
            If itemCollection IsNot Nothing Then
                If itemCollection.Group = "" Then
                    If itemCollection.Display = "" Then
                        TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping("Blank", "", ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                    Else
                        TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(customProperties, DirectCast(ControlPanel.Controls(0), ComboBox).Text, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                    End If
                ElseIf itemCollection.Group = metadataFile Then
                    TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(metadataFile, itemCollection.Display, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                ElseIf itemCollection.Group = fileProperties Then
                    TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(fileProperties, itemCollection.Display, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                ElseIf itemCollection.Group = customProperties Then
                    TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(customProperties, itemCollection.Display, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                ElseIf itemCollection.Group = msgUserDef Then
                    TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(useFunction, itemCollection.Display, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                End If
            Else
                If String.IsNullOrEmpty(DirectCast(ControlPanel.Controls(0), ComboBox).Text) Then
                    TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping("Blank", DirectCast(ControlPanel.Controls(0), ComboBox).Text, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))

                Else
                    TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(customProperties, DirectCast(ControlPanel.Controls(0), ComboBox).Text, ColumnNames.Name, DirectCast(ControlPanel.Controls(2), TextBox).Text))
                    ' Typed names become custom properties in panelControls; Save later stores
                    ' them in the column manager settings.
                    AddDefaultValueToSelectList(DirectCast(ControlPanel.Controls(0), ComboBox).Text)
                End If
            End If

            ' Same row walk as in CollectSettings, from row 1 up to the trailing empty row.
            For imCtlIndex As Integer = 4 To ControlPanel.Controls.Count - 4 Step 4
                Try
                    Dim defaultVal As String
                    Dim item As ChoiceItem = DirectCast(DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).SelectedItem, ChoiceItem)
                    Dim sourceCo As String
                    Dim desCo As String
                    Dim filterCo As String = String.Empty
                    desCo = String.Empty
                    If item IsNot Nothing Then
                        If item.Group = "" Then
                            filterCo = "Blank"
                        ElseIf item.Group = "" Then
                            filterCo = "Blank"
                        ElseIf item.Group = metadataFile Then
                            filterCo = metadataFile
                        ElseIf item.Group = fileProperties Then
                            filterCo = fileProperties
                        ElseIf item.Group = customProperties Then
                            filterCo = customProperties
                        ElseIf item.Group = msgUserDef Then
                            filterCo = useFunction
                        End If
                        desCo = item.Display
                    Else
                        If String.IsNullOrEmpty(DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).Text) Then
                            filterCo = "Blank"
                        Else
                            filterCo = customProperties
                            desCo = DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).Text
                            AddDefaultValueToSelectList(DirectCast(ControlPanel.Controls(imCtlIndex), MappingComboBox).Text)
                        End If

                    End If
                    sourceCo = CType(ControlPanel.Controls(imCtlIndex + 1), ComboBox).Text
                    defaultVal = CType(ControlPanel.Controls(imCtlIndex + 2), TextBox).Text
                    ' Rows without a target, such as the trailing empty row, are skipped.
                    If Not String.IsNullOrEmpty(filterCo) And Not String.IsNullOrEmpty(sourceCo) Then
                        TaskSettings.Metadata.columnMapping.Add(New Pelvera.DocKIT.AllList.Updating.Model.ColumnMapping(filterCo, desCo, sourceCo, defaultVal))
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UpdateMappingSetting", ex.Message)
                End Try
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UpdateMappingSetting", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a typed value to panelControls unless it is empty or already present, ignoring case, in
    ''' panelControls, the column manager's list or desCols. Typing "Region" in two rows adds it
    ''' once.
    ''' </summary>
    Private Sub AddDefaultValueToSelectList(ByVal item As String)
        If Not String.IsNullOrEmpty(item) And (From z In panelControls Where z.Equals(item, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 And (From z In fManagerSettings.ColumnManager.FilePropertyColumns Where z.Equals(item, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 And (From z In desCols Where z.Equals(item, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 Then
            panelControls.Add(item)
        End If
    End Sub

    ''' <summary>
    ''' Turns a stored option enum into the group string used for rows; type chooses which options
    ''' enum enumOption is read as (0 to 4). Blank, DefaultBlank and Custom give "Blank", as does a
    ''' value not defined in the chosen enum or an unknown type. LoadMapping calls it with type 0.
    ''' </summary>
    Private Function GetOption(ByVal enumOption As Object, ByVal type As Integer) As String
        Dim result As String = "Blank"

        Try
            If type = 0 AndAlso [Enum].IsDefined(GetType(MetadataNameOptions), enumOption) Then
                Select Case CType(enumOption, MetadataNameOptions)
                    Case MetadataNameOptions.DefaultBlank, MetadataNameOptions.Custom
                        result = "Blank"
                    Case MetadataNameOptions.MetadataFile
                        result = metadataFile
                    Case MetadataNameOptions.FileProperties
                        result = fileProperties
                    Case MetadataNameOptions.CustomProperties
                        result = customProperties
                    Case MetadataNameOptions.Function
                        result = useFunction
                End Select
            ElseIf type = 1 AndAlso [Enum].IsDefined(GetType(MetadataSystemDateUpdateOptions), enumOption) Then
                Select Case CType(enumOption, MetadataSystemDateUpdateOptions)
                    Case MetadataSystemDateUpdateOptions.Blank, MetadataSystemDateUpdateOptions.DefaultBlank
                        result = "Blank"
                    Case MetadataSystemDateUpdateOptions.MetadataFile
                        result = metadataFile
                    Case MetadataSystemDateUpdateOptions.FileProperties
                        result = fileProperties
                    Case MetadataSystemDateUpdateOptions.CustomProperties
                        result = customProperties
                    Case MetadataSystemDateUpdateOptions.Function
                        result = useFunction
                End Select
            ElseIf type = 2 AndAlso [Enum].IsDefined(GetType(MetadataSystemUserUpdateOptions), enumOption) Then
                Select Case CType(enumOption, MetadataSystemUserUpdateOptions)
                    Case MetadataSystemUserUpdateOptions.Blank, MetadataSystemUserUpdateOptions.DefaultBlank
                        result = "Blank"
                    Case MetadataSystemUserUpdateOptions.MetadataFile
                        result = metadataFile
                    Case MetadataSystemUserUpdateOptions.FileProperties
                        result = fileProperties
                    Case MetadataSystemUserUpdateOptions.CustomProperties
                        result = customProperties
                    Case MetadataSystemUserUpdateOptions.Function
                        result = useFunction
                End Select
            ElseIf type = 3 AndAlso [Enum].IsDefined(GetType(MetadataContentTypeOptions), enumOption) Then
                Select Case CType(enumOption, MetadataContentTypeOptions)
                    Case MetadataContentTypeOptions.Blank, MetadataContentTypeOptions.DefaultBlank
                        result = "Blank"
                    Case MetadataContentTypeOptions.MetadataFile
                        result = metadataFile
                    Case MetadataContentTypeOptions.FileProperties
                        result = fileProperties
                    Case MetadataContentTypeOptions.CustomProperties
                        result = customProperties
                    Case MetadataContentTypeOptions.Function
                        result = useFunction
                End Select
            ElseIf type = 4 AndAlso [Enum].IsDefined(GetType(MetadataCheckInCommentOptions), enumOption) Then
                Select Case CType(enumOption, MetadataCheckInCommentOptions)
                    Case MetadataCheckInCommentOptions.Blank, MetadataCheckInCommentOptions.DefaultBlank
                        result = "Blank"
                    Case MetadataCheckInCommentOptions.MetadataFile
                        result = metadataFile
                    Case MetadataCheckInCommentOptions.FileProperties
                        result = fileProperties
                    Case MetadataCheckInCommentOptions.CustomProperties
                        result = customProperties
                    Case MetadataCheckInCommentOptions.Function
                        result = useFunction
                End Select
            Else
                result = "Blank"
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "GetOption", ex.Message)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Value is the collection's count when the item is made, so it matches the item's position
    ''' only until items are removed; after createDestinationcolumn removes items, two items can
    ''' share a Value, and the lookup by Value in the function handler takes the first.
    ''' </summary>
    Private Function createComboBoxItem(ByVal group As String, ByVal item As String) As ChoiceItem
        Dim comboItem As New ChoiceItem
        comboItem.Display = item
        comboItem.Group = group
        comboItem.Value = comboBoxItemCollection.Count
        Return comboItem
    End Function

#End Region

    ''' <summary>
    ''' Rebinds every mapping combo to the shared collection so new or renamed items appear, then
    ''' restores each combo's previous selection. The combo at senderIndex is left for the caller to
    ''' set, and -1 restores all. The selection handler is detached while restoring so the function
    ''' dialog is not opened again.
    ''' </summary>
    Private Sub refreshAllComboBoxes(ByVal senderIndex As Integer)
        For Each ctl As Control In ControlPanel.Controls
            Try
                If TypeOf ctl Is MappingComboBox Then
                    Dim combo As MappingComboBox = CType(ctl, MappingComboBox)
                    Dim item As ChoiceItem = CType(combo.SelectedItem, ChoiceItem)

                    'Set combobox data source each time there are updates to collection there by refreshing the combobox items during runtime
                    combo.ValueMember = ComboValue
                    combo.DisplayMember = ComboBoxDisplay
                    combo.SetGroupMember(ComboBoxGroup)
                    combo.BindObservableCollection(New BindingSource(comboBoxItemCollection, String.Empty))
                    Dim index As Object = ControlPanel.Controls.IndexOf(ctl)
                    If index <> senderIndex Then
                        RemoveHandler combo.SelectedIndexChanged, AddressOf UseFunctionColumnMapping_SelectedIndexChanged
                        combo.SelectedItem = item
                        combo.SetIndex(combo.Items.IndexOf(item))
                        AddHandler combo.SelectedIndexChanged, AddressOf UseFunctionColumnMapping_SelectedIndexChanged 'Disable and enable event
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "refreshAllComboBoxes-loop", ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Brings the template combo in line with the template folders when the user clicks or types in
    ''' it after Load. Folder names not yet listed are added, and listed names without a folder are
    ''' removed, except the none template. Both lists are taken before Items change. Nothing is
    ''' removed when no folder exists, and a missing mapping folder throws and is only logged.
    ''' </summary>
    Private Sub GetMappingCombolist()
        If IsLoadingForm And Directory.Exists(AppDataPaths.GetTemplateRootPath()) Then
            Try
                Dim folders As String() = Directory.GetDirectories(AppDataPaths.GetTemplateFolderPath() & FolderNames.metaDataMapping)
                If folders.Length > 0 Then
                    Dim fileEntries As String() = (From z In folders Where Not columnMappingCombo.Items.Contains(New FileInfo(z).Name) Select New FileInfo(z).Name).ToArray
                    Dim itemsToRemove As Object = (From values As String In columnMappingCombo.Items
                                                   Let collection = (From r In folders Where columnMappingCombo.Items.Contains(New FileInfo(r).Name) Select New FileInfo(r).Name).ToArray
                                                   Where Not collection.Contains(values)
                                                   Select values).ToArray
                    If fileEntries.Count > 0 Then
                        columnMappingCombo.Items.AddRange(fileEntries)
                    End If
                    If itemsToRemove IsNot Nothing Then
                        For Each itemStr As String In itemsToRemove
                            If itemStr <> My.Resources.none_Template Then
                                columnMappingCombo.Items.Remove(itemStr)
                            End If
                            columnMappingCombo.Refresh()
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "GetMappingCombolist", ex.Message)
            End Try
        End If
    End Sub

    Private Sub columnMappingCombo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles columnMappingCombo.KeyDown
        GetMappingCombolist()
    End Sub

    Private Sub columnMappingCombo_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles columnMappingCombo.MouseClick
        GetMappingCombolist()
    End Sub

    ''' <summary>
    ''' "Load Column Mapping" rebuilds the grid with the start info as template name. "LoadMapList"
    ''' refills the template combo: the none template first, then one entry per template folder,
    ''' with the default template at position 1.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal args As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case args.ProcessName
            Case "Load Column Mapping"
                ' Invoke runs the rebuild on the control's thread and waits until it finishes.
                Me.Invoke(New UiInvokeDelegate(Sub() PreviouslyUsedConfiguration(CStr(args.ProcessStartInfo))))
                Exit Select

            Case "LoadMapList"

                Try
                    processStatusUpdater.OnProcessStatusUpdate("Loading Fileset")
                    processStatusUpdater.MarqueeStyle = True
                    columnMappingCombo.Items.Clear()
                    columnMappingCombo.Items.Add(My.Resources.none_Template)

                    If Directory.Exists(AppDataPaths.GetTemplateRootPath()) Then
                        ' Each folder under the mapping folder is one template, and its folder
                        ' name is the combo entry.
                        Dim fileEntries As String() = Directory.GetDirectories(AppDataPaths.GetTemplateFolderPath() & FolderNames.metaDataMapping)
                        If fileEntries.Length > 0 Then
                            For Each fileName As String In fileEntries
                                Dim fileinfo As New FileInfo(fileName)
                                Dim file As String = fileinfo.Name
                                If String.Equals(file, My.Resources.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Then

                                    ' The default template is placed right after the none
                                    ' template.
                                    columnMappingCombo.Items.Insert(1, file)
                                Else

                                    columnMappingCombo.Items.Add(file)
                                End If
                            Next
                        End If
                    End If

                    Dim col As Boolean = False
                    For Each item In columnMappingCombo.Items
                        If String.Equals(item.ToString, My.Resources.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Then
                            col = True
                        End If
                    Next

                    ' When the default template is not listed, it is created with its file name
                    ' taken from the name column in the file properties group and two file
                    ' properties columns, content type and compliance asset id, then listed first,
                    ' before the none template.
                    If Not Directory.Exists(AppDataPaths.GetTemplateRootPath()) Or Not col Then
                        Try

                            If Not columnMappingCombo.Items.Contains(My.Resources.DefaultMappingName) Then

                                columnMapping = MappingSettings.LoadSettings(My.Resources.DefaultMappingName)
                                columnMapping.MetadataSettings.FileNameOption = MetadataNameOptions.FileProperties
                                columnMapping.MetadataSettings.FileName = ColumnNames.Name
                                columnMapping.MetadataSettings.AlternateFolderName = ""
                                columnMapping.MetadataSettings.AlternateFileName = ""
                                columnMapping.ColumnMapping.Columns.Add(New MappingColumns(ColumnNames.ContentType, fileProperties, ColName.ContentType, ""))
                                columnMapping.ColumnMapping.Columns.Add(New MappingColumns(ColumnNames.ComplianceAssetId, fileProperties, ColName.ComplianceAssetId, ""))
                                columnMapping.SaveSettings()
                                columnMappingCombo.Items.Insert(0, My.Resources.DefaultMappingName)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "LoadMapList", ex.Message)
                        End Try
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "LoadMapList-Try", ex.Message)
                Finally
                    processStatusUpdater.MarqueeStyle = False
                End Try
                Exit Select
        End Select

    End Sub

#Region "Events"

    ''' <summary>
    ''' Acts only after Load and outside template reloads. Choosing a function entry opens the
    ''' formula dialog. On OK, the formula without its leading "=" is selected: an existing item
    ''' with that text is reused; otherwise the chosen function item is renamed in place, or for the
    ''' builder entry a new item is added. On cancel, the previous function stays selected.
    ''' </summary>
    Private Sub UseFunctionColumnMapping_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If IsLoadingForm And Not DoNotReloadColCombo Then
                Dim comboItem As New ChoiceItem
                Dim mappingCombo As MappingComboBox = CType(sender, MappingComboBox)
                Dim index As Object = ControlPanel.Controls.IndexOf(mappingCombo)
                If mappingCombo IsNot Nothing AndAlso mappingCombo.SelectedItem IsNot Nothing Then
                    Dim selectedItem As ChoiceItem = CType(mappingCombo.SelectedItem, ChoiceItem)
                    If Not selectedItem Is Nothing And String.Equals(selectedItem.Group, msgUserDef, StringComparison.InvariantCultureIgnoreCase) Then

                        Dim filterItem As String

                        Dim updatedText As String = CType(ControlPanel.Controls.Item(index), ComboBox).Text

                        filterItem = updatedText
                        ' The builder entry is not itself a formula, so the dialog starts empty
                        ' for it.
                        filterItem = IIf(Not filterItem Is Nothing And Not String.Equals(filterItem, functionBuilder, StringComparison.InvariantCultureIgnoreCase), filterItem, "")

                        Dim groupRegexPattern As String = ""

                        Dim newFunctionResult As New FormulaDialog(filterItem, groupRegexPattern)

                        If newFunctionResult.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                            If Not String.Equals(selectedItem.Display, functionBuilder, StringComparison.InvariantCultureIgnoreCase) Then
                                Dim boundItem As IEnumerable(Of ChoiceItem)

                                boundItem = From z As ChoiceItem In comboBoxItemCollection Where z.Group = msgUserDef And String.Equals(z.Display, newFunctionResult.Formula.TrimStart(New Char() {"="c})) Select z

                                If boundItem.Count > 0 Then

                                    comboItem = boundItem.FirstOrDefault
                                Else

                                    ' The item is found by Value and renamed; the new text shows
                                    ' in every combo sharing the collection.
                                    Dim boundSelectedFunctionBaseItem As ChoiceItem = (From z As ChoiceItem In comboBoxItemCollection Where z.Group = msgUserDef And z.Value = selectedItem.Value Select z).FirstOrDefault
                                    boundSelectedFunctionBaseItem.Display = newFunctionResult.Formula.TrimStart(New Char() {"="c})

                                    comboItem = selectedItem

                                End If
                            Else

                                Dim selectBuildFunctionItemList As IEnumerable(Of ChoiceItem) = From z As ChoiceItem In comboBoxItemCollection Where z.Group = msgUserDef And String.Equals(z.Display, newFunctionResult.Formula.TrimStart(New Char() {"="c})) Select z
                                If selectBuildFunctionItemList.Count > 0 Then
                                    comboItem = selectBuildFunctionItemList.FirstOrDefault
                                Else
                                    comboItem = Me.createComboBoxItem(msgUserDef, newFunctionResult.Formula.TrimStart(New Char() {"="c}))
                                    comboBoxItemCollection.Add(comboItem)
                                End If

                            End If
                            ' Other combos are refreshed first, then this one is set with its
                            ' handler detached so the assignment does not reopen the dialog.
                            refreshAllComboBoxes(index)
                            RemoveHandler CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedIndexChanged, AddressOf UseFunctionColumnMapping_SelectedIndexChanged
                            CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedItem = comboItem
                            CType(ControlPanel.Controls.Item(index), MappingComboBox).SetIndex(CType(ControlPanel.Controls.Item(index), MappingComboBox).Items.IndexOf(comboItem))
                            AddHandler CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedIndexChanged, AddressOf UseFunctionColumnMapping_SelectedIndexChanged 'Disable and enable event

                        Else

                            RemoveHandler CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedIndexChanged, AddressOf UseFunctionColumnMapping_SelectedIndexChanged

                            If Not String.IsNullOrEmpty(selectedItem.Display) And Not String.Equals(selectedItem.Display, functionBuilder, StringComparison.InvariantCultureIgnoreCase) Then

                                CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedItem = selectedItem

                                CType(ControlPanel.Controls.Item(index), MappingComboBox).SetIndex(CType(ControlPanel.Controls.Item(index), MappingComboBox).Items.IndexOf(selectedItem))
                            Else
                                ' On cancel with the builder or an empty entry, the ungrouped item
                                ' displaying ColName.Name is chosen, or nothing if there is none.
                                CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedItem = (From IItem In comboBoxItemCollection Where IItem.Display = ColName.Name And IItem.Group = "" Select IItem).FirstOrDefault
                            End If

                            AddHandler CType(ControlPanel.Controls.Item(index), MappingComboBox).SelectedIndexChanged, AddressOf UseFunctionColumnMapping_SelectedIndexChanged 'Disable and enable event

                        End If
                    End If

                End If

                ' Set for any selection change, function or not, so Save rewrites the task rows
                ' and drops the template name.
                dirtyColChangedState = True
                dirtyCreateMapTemplate = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UseFunctionColumnMapping_SelectedIndexChanged", ex.Message)
        Finally
            IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Adds a choice item for a row whose source was not found, in the group matching its
    ''' ColumnFrom, then refreshes every combo; the -1 passed by CreateGrid means none is skipped.
    ''' SPDefault and Specific rows add nothing. Every path returns True.
    ''' </summary>
    Private Function ValidateRowData(ByVal item As ColumnDefinition, ByVal index As Integer) As Boolean
        If item.ColumnSource = ColumnFrom.SPDefault Then
            Return True
        End If

        If item.ColumnSource = ColumnFrom.UseFunction Then
            comboBoxItemCollection.Add(createComboBoxItem(msgUserDef, item.ColumnName)) 'destination column added to collection since it could be same as function or hand entered
        ElseIf item.ColumnSource = ColumnFrom.FileProperties Then
            comboBoxItemCollection.Add(createComboBoxItem(fileProperties, item.ColumnName))
        ElseIf item.ColumnSource = ColumnFrom.CustomProperties Then
            comboBoxItemCollection.Add(createComboBoxItem(customProperties, item.ColumnName))
        ElseIf item.ColumnSource = ColumnFrom.MetadataFile Then
            comboBoxItemCollection.Add(createComboBoxItem(metadataFile, item.ColumnName))
        ElseIf item.ColumnSource = ColumnFrom.Specific Then
            Return True
        End If

        refreshAllComboBoxes(index)
        Return True
    End Function

    ''' <summary>
    ''' Typing in a mapping combo after Load marks the grid edited; outside a template reload it
    ''' also breaks the template link.
    ''' </summary>
    Private Sub UseFunctionColumnMapping_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If IsLoadingForm Then
                dirtyColChangedState = True
                If Not DoNotReloadColCombo Then
                    dirtyCreateMapTemplate = True
                End If
                Dim mappingCombo As MappingComboBox = CType(sender, MappingComboBox)
                mappingCombo.SetIndex(0)
                IsDirty = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UseFunctionColumnMapping_TextChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the target's drop-down while typing and marks the grid edited the same way.
    ''' </summary>
    Private Sub UseFunctionColumnTarget_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If IsLoadingForm Then
                Dim targetCombo As ComboBox = CType(sender, ComboBox)
                targetCombo.DroppedDown = False
                dirtyColChangedState = True
                If Not DoNotReloadColCombo Then
                    dirtyCreateMapTemplate = True
                End If
                IsDirty = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UseFunctionColumnTarget_TextChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When an empty target gets focus it is prefilled from the same row's mapping combo at index -
    ''' 1, so "Region" there gives target "Region"; the function builder entry and empty text give
    ''' an empty target.
    ''' </summary>
    Private Sub UseFunctionColumnTarget_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsLoadingForm Then
            Try
                Dim targetCombo As ComboBox = CType(sender, ComboBox)
                If String.IsNullOrEmpty(targetCombo.Text) And targetCombo.SelectedItem Is Nothing Then
                    Dim index As Object = ControlPanel.Controls.IndexOf(targetCombo)
                    Dim parentColName As String = CType(ControlPanel.Controls.Item(index - 1), MappingComboBox).Text
                    CType(ControlPanel.Controls.Item(index), ComboBox).Text = If(Not parentColName Is Nothing And Not String.Equals(parentColName, functionBuilder, StringComparison.InvariantCultureIgnoreCase) And Not String.Equals(parentColName, "", StringComparison.InvariantCultureIgnoreCase), parentColName, "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UseFunctionColumnMapping_GotFocus", ex.Message)
            End Try
        End If
    End Sub

    Private Sub UseFunctionColumnSource_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsLoadingForm Then
            Try
                Dim sourceTextBox As TextBox = CType(sender, TextBox)
                If String.IsNullOrEmpty(sourceTextBox.Text) And sourceTextBox.Text Is Nothing Then

                    sourceTextBox.Text = ""
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnMappingView", "UseFunctionColumnSource_GotFocus", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Editing a default value marks the grid edited; errors here are ignored.
    ''' </summary>
    Private Sub UseFunctionColumnSource_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsLoadingForm Then
            Try

                dirtyColChangedState = True
                If Not DoNotReloadColCombo Then
                    dirtyCreateMapTemplate = True
                End If
                IsDirty = True

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' ImageIndex 1 removes the button's row. ImageIndex 0 commits the last row after
    ''' ValidateBuildFunctionEmptyFields passes, turns its button into a remove button and creates a
    ''' new empty row. Any click after Load marks the grid edited.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EditEvent = True
        Try
            Dim editButton As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
            Dim errorCheck As Boolean
            Dim rowPosition As Integer = 0
            errorCheck = True

            If IsLoadingForm Then
                dirtyColChangedState = True
                If Not DoNotReloadColCombo Then
                    dirtyCreateMapTemplate = True
                End If
            End If

            If editButton.ImageIndex = 0 Then
                errorCheck = ValidateBuildFunctionEmptyFields()
            End If

            If errorCheck Then
                If (editButton.ImageIndex = 1) Then 'EditEvent of the remove button
                    If (IsLoadingForm) Then
                        AppUtilities.ComHandles.LockWindowUpdate(ColumnMappingContainer.Handle)
                    End If
                    Dim index As Object = ControlPanel.Controls.IndexOf(editButton)
                    ' Row 0's button is at index 3, so only buttons at 7 or later remove rows and
                    ' the name row cannot be removed.
                    If index >= 7 Then

                        ' Removing from the button downwards keeps the lower indexes valid:
                        ' button, text box, target, then mapping combo.
                        ControlPanel.Controls.RemoveAt(index)
                        ControlPanel.Controls.RemoveAt(index - 1)
                        ControlPanel.Controls.RemoveAt(index - 2)
                        ControlPanel.Controls.RemoveAt(index - 3)
                    End If

                    If (IsLoadingForm) Then
                        AppUtilities.ComHandles.LockWindowUpdate(IntPtr.Zero)
                    End If
                Else

                    ' The UseFunction fields still point at the last row, which is the row being
                    ' committed.
                    rowIndex = rowIndex + 1
                    UseFunctionColumnEdit.ImageIndex = 1 'btnremoveBackColor as remove
                    UseFunctionColumnTarget.ForeColor = Color.Navy
                    UseFunctionColumnSource.ForeColor = Color.Navy

                    Dim tagValue As String = ("")
                    If editButton.Tag IsNot Nothing Then
                        tagValue = editButton.Tag.ToString
                    Else
                        tagValue = ""
                    End If
                    CreateRow(tagValue)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Column Mapping", "btnEdit_Click", ex.Message)
        Finally
            IsDirty = True
        End Try

    End Sub

    Private Sub UseFunctionColumnMapping_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim mappingCombo As MappingComboBox = DirectCast(sender, MappingComboBox)
        mappingCombo.SetIndex(mappingCombo.SelectedIndex)

    End Sub

#End Region

End Class
End Namespace
