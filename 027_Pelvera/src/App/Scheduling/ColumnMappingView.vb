' Lets the user map a source (a custom property, a built-in file property, a metadata file field,
' a custom function, or nothing) to each destination column, as rows in a panel. Each row is four
' controls: source combobox, destination combobox, default value textbox and add/remove button.
' Load reads the task and column manager settings, builds one shared list of source choices, then
' runs two processes through statusUpdater: one fills the template list from folders, the other
' rebuilds the rows from the task, a named template or the default mapping. The rows are read back
' in steps of four, into the task on Save or into a new template from the save button. The flags
' isViewLoaded and LookupListSelectedMappingMode keep changes made by code during loading from
' counting as user edits.
Imports System.IO
Imports System.Collections.ObjectModel
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls
Imports Pelvera.DocKIT.Importing.Model
Imports Pelvera.DocKIT.UIManagement.Wizard.Pages
Imports Pelvera.SharePoint.Remoting
Imports TaskWizard

Namespace App.Scheduling

    ''' <summary>
    ''' Wizard page for column mapping. Through IWizardViewTransition the page tells the wizard
    ''' which of Back, Next, Cancel and Finish it supports, and whether Back must validate.
    ''' </summary>
    Public Class ColumnMappingView

        Implements IWizardViewTransition

#Region " Properties "
        ''' <summary>
        ''' The column mapping template currently loaded or saved.
        ''' </summary>
        Dim metadataMapping As MappingSettings

        ''' <summary>
        ''' ProcessStart events of this updater are handled by ProcessStatusUpdater_ProcessStart.
        ''' Each StartProcess call in this class therefore runs one loading step, chosen by process
        ''' name: either the template list or the mapping rows.
        ''' </summary>
        Private WithEvents statusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False)

        Dim savedMapping As MappingSettings

        ''' <summary>
        ''' Set in Load. Its ColumnManager.FilePropertyColumns supply the Custom Properties choices.
        ''' Save appends newly typed property names to it and saves it, so later tasks also offer
        ''' those names.
        ''' </summary>
        Dim colManagerSettings As ColumnManagerSettings

        ''' <summary>
        ''' ProcessColumnMapping points this at the Columns list of the template being saved, so the
        ''' rows it adds go into that template.
        ''' </summary>
        Dim mappingColumnList As List(Of MappingColumns) = New List(Of MappingColumns)()

        ''' <summary>
        ''' The rows to display, one ColumnSpec per row, filled by AddToColumnTypeCollection and
        ''' consumed by LoadControlPanel. LoadColumnMapping clears it before each load, so rows from
        ''' different templates never mix.
        ''' </summary>
        Dim columnSpecList As List(Of ColumnSpec) = New List(Of ColumnSpec)()

        ''' <summary>
        ''' True while a column mapping template is being reloaded from the template list.
        ''' </summary>
        Dim LookupListSelectedMappingMode As Boolean = False
        Dim BoolControlPanel As Boolean
        ''' <summary>
        ''' Determine that there is any change happens there or not
        ''' </summary>
        Dim IsSettingsChanged As Boolean = False
        ''' <summary>
        ''' Determine that the user changed the mapping of the selected template.
        ''' </summary>
        Dim BoolDefaultColumnMapping As Boolean = False
        Dim BoolUserChangeColMap As Boolean = False
        ''' <summary>
        ''' Flag determine that the Workflow Editor Wizard is in new task mode or not. 
        ''' If yes then true otherwise false.
        ''' </summary>
        Dim BoolWorkflowEditorWizard As Boolean = False
        Dim boolMeatadataMappingLoaded As Boolean = False
        ''' <summary>
        ''' Determine that the page has finished loading.
        ''' </summary>
        Dim isViewLoaded As Boolean = True
        ''' <summary>
        ''' Set True at the start of AddButton_Click. LoadControlPanel reads it to find out whether
        ''' PerformClick actually ran the Click handler, and if not, calls the handler directly.
        ''' </summary>
        Dim isAddButtonClicked As Boolean = False
        ''' <summary>
        ''' A template choice in columnMappingCombo reloads the rows only when this and isViewLoaded
        ''' are both True.
        ''' </summary>
        Dim BoolCheckDefault As Boolean = True

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const constTextMetadataFile = "Metadata File"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const constTxtNone = "None"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const constTextNone = "None"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const FileProperties = "File Properties"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const constTxtUseFunc = "Use Function"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const FunctionBuilderText = "Function Builder"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const ConstTextNewFunc = "<new function>"

        ''' <summary>
        ''' Constant text file properties.
        ''' </summary>
        Const CustomProperties = "Custom Properties"

        ''' <summary>
        ''' Gets the file property column names.
        ''' </summary>
        Dim filePropertyColumnNames As List(Of String) = New List(Of String)()

        ''' <summary>
        ''' Gets the Available MetadataFile Columns collection.
        ''' </summary>
        Dim availableMetaDataFileColumns As List(Of String) = New List(Of String)()

        ''' <summary>
        ''' Gets the Custom FilePropertyColumns collection.
        ''' </summary>
        Dim customFilePropertyColumns As List(Of String) = New List(Of String)()

        ''' <summary>
        ''' Gets the DestinationName collection.
        ''' </summary>
        Dim destinationNames As List(Of String) = New List(Of String)()

        ''' <summary>
        ''' Destination combobox of the last added row.
        ''' </summary>
        Dim destinationComboBox As ComboBox

        ''' <summary>
        ''' Default value textbox of the last added row.
        ''' </summary>
        Dim defaultValueTextBox As TextBox

        ''' <summary>
        ''' Add or remove button of the last added row.
        ''' </summary>
        Dim addButton As Button

        ''' <summary>
        ''' Gets the integerValue.
        ''' </summary>
        Dim integerValue As Integer = 0

        ''' <summary>
        ''' Gets the source choices shown in the source comboboxes.
        ''' </summary>
        Dim ColumnTypeCollectionList As ObservableCollection(Of ChoiceItem) = New ObservableCollection(Of ChoiceItem)()

        ''' <summary>
        ''' Gets the SharePoint default column names.
        ''' </summary>
        Dim SharePointColumnList As List(Of String) = New List(Of String)(New String() {ResourceStrings.SharePointColumn1, ResourceStrings.SharePointColumn2, ResourceStrings.SharePointColumn3, ResourceStrings.SharePointColumn4, ResourceStrings.SharePointColumn5, ResourceStrings.SharePointColumn6, ResourceStrings.SharePointColumn7, ResourceStrings.SharePointColumn8, ResourceStrings.SharePointColumn9})

        ''' <summary>
        ''' Gets the destination columns that need a source.
        ''' </summary>
        Dim FileColumnCollection As List(Of String) = New List(Of String)(New String() {ResourceStrings.MetadataFileNameColumn, ResourceStrings.SharePointColumn1, ResourceStrings.SharePointColumn2, ResourceStrings.SharePointColumn3, ResourceStrings.SharePointColumn4, ResourceStrings.SharePointColumn5, ResourceStrings.SharePointColumn6, ResourceStrings.SharePointColumn7})

        ''' <summary>
        ''' Gets the task settings.
        ''' </summary>
        Dim dkTasksettings As App2.TaskSettings2

        ''' <summary>
        ''' Source combobox of the last added row.
        ''' </summary>
        Dim sourceComboBox As Controls2.MappingComboBox

#End Region

        ''' <summary>
        ''' Stores the given settings and creates the designer controls. Then it fills the built-in
        ''' file property names, which SharePointcomboBoxSetting later turns into the File
        ''' Properties choices. Load replaces dkTasksettings with the navigator's settings object,
        ''' so the value stored here is only used until the page loads.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal DocKittasksettings As App2.TaskSettings2)

            MyBase.New(name)
            dkTasksettings = DocKittasksettings
            InitializeComponent()
            ' The order of this array is the order of the File Properties choices.
            ' InsertCustomFilePropertyCollection also checks typed names against this list, so a
            ' built-in name is never saved as a custom property.
            filePropertyColumnNames.AddRange(New String() {ResourceStrings.FilePropertyName00, ResourceStrings.MetadataFileNameColumn, ResourceStrings.FilePropertyName02, ResourceStrings.FilePropertyName03, ResourceStrings.FilePropertyName04, ResourceStrings.FilePropertyName05, ResourceStrings.FilePropertyName06, ResourceStrings.FilePropertyName07, ResourceStrings.FilePropertyName08, ResourceStrings.FilePropertyName09, ResourceStrings.FilePropertyName10, ResourceStrings.FilePropertyName11, ResourceStrings.FilePropertyName12, ResourceStrings.FilePropertyName13, ResourceStrings.FilePropertyName14, ResourceStrings.FilePropertyName15, ResourceStrings.FilePropertyName16, ResourceStrings.FilePropertyName17, ResourceStrings.FilePropertyName18, ResourceStrings.FilePropertyName19, ResourceStrings.FilePropertyName20, ResourceStrings.FilePropertyName21, ResourceStrings.FilePropertyName22, ResourceStrings.FilePropertyName23, ResourceStrings.FilePropertyName24, ResourceStrings.FilePropertyName25, ResourceStrings.FilePropertyName26, ResourceStrings.FilePropertyName27, ResourceStrings.FilePropertyName28, ResourceStrings.FilePropertyName29, ResourceStrings.FilePropertyName30, ResourceStrings.FilePropertyName31, ResourceStrings.FilePropertyName32, ResourceStrings.FilePropertyName33})

        End Sub


        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                ' Back is offered only when the navigator has a previous page name; the first page
                ' gets an empty name and hides Back.
                Return (Navigator.PreviousViewName <> String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get

                ' Finish is offered on the last page, or whenever the parent form is not a wizard
                ' host, so the page can be saved when shown on its own. Or is not short-circuit,
                ' so both sides are evaluated.
                Return ((Navigator.NextViewName = String.Empty) Or Not WizardForm.IsWizardHost(Me.ParentForm))

            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get

                ' Next is offered only when a following page name exists.
                Return (Navigator.NextViewName <> String.Empty)

            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get

                ' Going back never runs Validate, so the user can leave an incomplete or duplicate
                ' mapping by pressing Back.
                Return False

            End Get
        End Property

        ''' <summary>
        ''' Loads the column mapping view.
        ''' </summary>
        Public Overrides Sub Load()

            ' The base Load runs first, before this page reads the navigator and parent form it
            ' depends on.
            MyBase.Load()

            Try
                Application.EnableVisualStyles()
                ' From here on, every edit and Save goes to the navigator's TaskSettings2 object,
                ' not the one passed to the constructor.
                dkTasksettings = CType(Navigator, App2.TaskNavigator).Tasksettings
                ' For a new task, the saved rows in the task table are ignored and the template is
                ' loaded instead. For the same reason Save writes the mapping even if nothing was
                ' edited.
                BoolWorkflowEditorWizard = CType(Me.ParentForm, WizardForm).WizardBaseObject.ISNewTask
                ' While isViewLoaded is False, every change handler returns without marking edits.
                ' That covers the text and selection changes raised as controls are built and
                ' filled below.
                isViewLoaded = False
                ' The order matters. colManagerSettings must exist before
                ' GetMetadataFilePropertyAvailableColumn reads it, and both column lists must be
                ' filled before SharePointcomboBoxSetting builds the source choices from them.
                colManagerSettings = ColumnManagerSettings.ColumnManagerDetails()
                availableMetaDataFileColumns.Clear()
                availableMetaDataFileColumns.AddRange(GetMetadataAvailableColumn())
                customFilePropertyColumns.Clear()
                customFilePropertyColumns.AddRange(GetMetadataFilePropertyAvailableColumn())
                ' Rebuilds ColumnTypeCollectionList. The rows created next bind their source
                ' comboboxes to it, so it must be complete first.
                SharePointcomboBoxSetting()
                ' Fills the template list and the rows from the task's saved mapping name. That
                ' name is then selected below without a second reload.
                LoadDocKitTemplateMatadataMapping()
                ' FindStringExact matches the whole name, ignoring case. It gives -1 when none does,
                ' leaving no template selected. An empty stored name keeps FindString, which
                ' selects the first entry, the default one. Because isViewLoaded is still False,
                ' this does not reload the rows.
                If String.IsNullOrEmpty(dkTasksettings.ColumnMappingSettings.MappingName) Then
                    columnMappingCombo.SelectedIndex = columnMappingCombo.FindString(dkTasksettings.ColumnMappingSettings.MappingName)
                Else
                    columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact(dkTasksettings.ColumnMappingSettings.MappingName)
                End If
                ' Change handlers count user edits only from this point on.
                isViewLoaded = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadColumnMappingError, ex.Message)
            Finally
                ' A new task starts as changed, so Save writes its mapping even if the user edits
                ' nothing. An existing task starts unchanged and is written only after an edit.
                Me.IsSettingsChanged = BoolWorkflowEditorWizard
                IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Validates the child controls that have the CausesValidation flag set. 
        ''' </summary>
        ''' <returns>true if validation is successful; 
        ''' otherwise, false.</returns>
        Public Overrides Function Validate() As Boolean
            ' The base validation runs first. After that CheckDefaultValidation checks required
            ' sources and destinations, then duplicate destinations; either failure keeps the
            ' wizard on this page.
            Try
                If Not MyBase.Validate Then Return False
                If CheckDefaultValidation() Then Return True
                Return False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.ValidateColumnMappingError, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns the custom property names not yet stored in the column manager, leaving out
        ''' empty ones.
        ''' </summary>
        Private Function GetFilePropertyCollection() As IEnumerable(Of String)
            Dim controlPanelList As IEnumerable(Of String)
            ' Contains with StringComparer.InvariantCulture is case-sensitive, so a name differing
            ' only in case from a stored one counts as new. The query is deferred and runs when
            ' Save passes it to AddRange.
            controlPanelList = From fileCol In customFilePropertyColumns Where Not colManagerSettings.ColumnManager.FilePropertyColumns.Contains(fileCol, StringComparer.InvariantCulture) And Not String.IsNullOrEmpty(fileCol) Select fileCol
            Return controlPanelList
        End Function

        ''' <summary>
        ''' Save the values to the settings object model
        ''' </summary>
        Public Overrides Sub Save()
            ' Saves the selected template name with the task, then writes the rows if anything
            ' changed. MyBase.Save is outside the Try, so it runs even when writing the mapping
            ' fails and is logged.
            Try
                Dim selectedColMap As String = String.Empty
                ' If no template is selected, SelectedItem is Nothing and this throws. The
                ' exception is logged and none of the mapping is written.
                selectedColMap = columnMappingCombo.SelectedItem.ToString
                Me.dkTasksettings.ColumnMappingSettings.MappingName = selectedColMap
                If Me.IsSettingsChanged Then
                    ' Once the rows have been edited by hand, they no longer match the named
                    ' template. The stored name is cleared so the task is not tied to a template
                    ' it differs from.
                    If Me.BoolDefaultColumnMapping Then
                        dkTasksettings.ColumnMappingSettings.MappingName = ""
                    End If
                    Save_Settings()
                    ' Typed source names collected during Save_Settings are added to the shared
                    ' column manager list here, after Save_Settings has run.
                    colManagerSettings.ColumnManager.FilePropertyColumns.AddRange(GetFilePropertyCollection())
                    colManagerSettings.Save()
                    ' Reset so that a second Save with no further edits does not rewrite the
                    ' mapping.
                    Me.IsSettingsChanged = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SaveColumnMappingSource, ResourceStrings.SaveColumnMappingError, ex.Message)
            End Try
            MyBase.Save()
        End Sub

        ''' <summary>
        ''' Prompts the specified Control with the specified Error Message.
        ''' </summary>
        ''' <param name="Control">Gets the sender User Control.</param>
        ''' <param name="ErrorMessage">Gets the sender Error Message.</param>
        Protected Sub Prompt(ByVal [Control] As Control, ByVal ErrorMessage As String)
            ' The error icon is placed to the right of the control, and the same text is shown at
            ' once in a message box titled with the form's caption.
            ErrorProvider1.SetIconAlignment([Control], ErrorIconAlignment.MiddleRight)
            ErrorProvider1.SetError([Control], ErrorMessage)
            MessageBox.Show(ErrorMessage, [Control].FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Sub

        ''' <summary>
        ''' Hides the Error Message for the dedicated controls.
        ''' </summary>
        ''' <param name="Control">Gets the sender control.</param>
        Protected Sub HideError(ByVal [Control] As Control)
            ' ErrorProvider removes the icon when the error text is empty.
            ErrorProvider1.SetError([Control], "")
        End Sub

        ''' <summary>
        ''' Gets the error text of the control.
        ''' </summary>
        ''' <param name="Control">Gets the sender control.</param>
        ''' <returns>Returns the error text of the control.</returns>
        Protected Function IsErrorExists([Control] As Control) As String
            ' Returns the current error text; it is empty when no error is set on the control.
            Return ErrorProvider1.GetError([Control])
        End Function

        ''' <summary>
        ''' Clears all errors.
        ''' </summary>
        Protected Sub ClearErrors()
            ErrorProvider1.Clear()
        End Sub

        ''' <summary>
        ''' Runs the started process: loads the mapping rows or the template list.
        ''' </summary>
        ''' <param name="sender">Gets the sender control.</param>
        ''' <param name="e">Gets the ProcessStartEventArgs object to e.</param>
        Private Sub ProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
            ' Process names come from resource strings. LoadColumnsProcess carries the template
            ' name in ProcessStartInfo; LoadTemplatesProcess carries nothing.
            Select Case e.ProcessName
                Case ResourceStrings.LoadColumnsProcess
                    ' The event may arrive on another thread. In that case the row rebuild is
                    ' marshalled to the UI thread, because it creates and disposes controls.
                    If InvokeRequired Then
                        Invoke(New RefreshDelegate(Sub() LoadColumnMapping(CStr(e.ProcessStartInfo))))
                    Else
                        LoadColumnMapping(CStr(e.ProcessStartInfo))
                    End If
                Case ResourceStrings.LoadTemplatesProcess
                    Try
                        Me.statusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingColumnMappingStatus)
                        Me.statusUpdater.MarqueeStyle = True
                        ' The template list is rebuilt from scratch, and the default mapping entry
                        ' always comes first at index 0.
                        columnMappingCombo.Items.Clear()
                        columnMappingCombo.Items.Add(ResourceStrings.DefaultColumnMappingName)

                        'Loading Column Mapping Templates

                        If Directory.Exists(Contracts.AppPaths.GetColumnMappingTemplateFolder()) Then
                            Dim folders() As String = Directory.GetDirectories(Contracts.AppPaths.GetCommonFolderPath() & ResourceStrings.ColumnMappingFolder)
                            If folders.Length > 0 Then
                                ' Each subfolder of the template folder is one template, named
                                ' after the folder.
                                For Each folder As String In folders
                                    Dim dir As System.IO.FileInfo = New System.IO.FileInfo(folder)
                                    Dim name As String = dir.Name
                                    If String.Equals(name, ResourceStrings.MetadataFileTemplateName, StringComparison.InvariantCultureIgnoreCase) Then
                                        ' The metadata file template is inserted at index 1, right
                                        ' after the default entry. GetFileNameWithoutExtension
                                        ' cuts text after the last dot, so a folder named Sales.v2
                                        ' is listed as Sales.
                                        columnMappingCombo.Items.Insert(1, Path.GetFileNameWithoutExtension(name))
                                    Else
                                        columnMappingCombo.Items.Add(Path.GetFileNameWithoutExtension(name))
                                    End If
                                Next
                            End If
                        End If
                        ' Case-insensitive check for whether the metadata file template is already
                        ' listed.
                        Dim IsMetadataMapped As Boolean = False
                        For Each obj As Object In columnMappingCombo.Items
                            If String.Equals(obj.ToString, ResourceStrings.MetadataFileTemplateName, StringComparison.InvariantCultureIgnoreCase) Then
                                IsMetadataMapped = True
                            End If
                        Next
                        ' Or is not short-circuit, so both parts are evaluated. When the folder is
                        ' missing or the metadata template is not listed, the built-in metadata
                        ' template is created.
                        If Not Directory.Exists(Contracts.AppPaths.GetColumnMappingTemplateFolder()) Or Not IsMetadataMapped Then
                            Try

                                ' Items.Contains uses exact equality, unlike the case-insensitive
                                ' scan above.
                                If Not columnMappingCombo.Items.Contains(ResourceStrings.MetadataFileTemplateName) Then
                                    ' Builds the built-in template. The file name comes from the
                                    ' metadata file name column as a file property, with empty
                                    ' alternate folder and file names, plus two rows mapping
                                    ' SharePoint columns 1 and 2 from file properties 13 and 14
                                    ' with no default. It is saved to disk before being listed.
                                    metadataMapping = MappingSettings.Create(ResourceStrings.MetadataFileTemplateName)
                                    metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.FileProperties
                                    metadataMapping.MetadataSettings.FileName = ResourceStrings.MetadataFileNameColumn
                                    metadataMapping.MetadataSettings.AlternateFolderName = ""
                                    metadataMapping.MetadataSettings.AlternateFileName = ""
                                    metadataMapping.ColumnMapping.Columns.Add(New MappingColumns(ResourceStrings.SharePointColumn1, ResourceStrings.FilePropertiesGroup, ResourceStrings.FilePropertyName13, ""))
                                    metadataMapping.ColumnMapping.Columns.Add(New MappingColumns(ResourceStrings.SharePointColumn2, ResourceStrings.FilePropertiesGroup, ResourceStrings.FilePropertyName14, ""))
                                    metadataMapping.Save()
                                    columnMappingCombo.Items.Insert(1, ResourceStrings.MetadataFileTemplateName)
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadTemplatesProcess, ex.Message)
                            End Try
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.ProcessStartError, ex.Message)
                    Finally
                        ' The marquee is stopped in Finally, so a failed load never leaves the
                        ' progress indicator running.
                        Me.statusUpdater.MarqueeStyle = False
                    End Try
            End Select
        End Sub

        ''' <summary>
        ''' Opens the function builder when a custom function is selected 
        ''' in a source combobox and selects the resulting function.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub ChangeColumnMapping_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Try
                If isViewLoaded And Not LookupListSelectedMappingMode Then
                    Dim mapping As ChoiceItem = New ChoiceItem()
                    Dim txt As Controls2.MappingComboBox = CType(sender, Controls2.MappingComboBox)
                    ' IndexOf gives the source combobox's position in the panel; the later casts
                    ' reach the same control through this index.
                    Dim oldIndex As Object = ControlPanel.Controls.IndexOf(txt)

                    If txt IsNot Nothing AndAlso txt.SelectedItem IsNot Nothing Then
                        Dim selection As ChoiceItem = CType(txt.SelectedItem, ChoiceItem)
                        If Not selection Is Nothing And String.Equals(selection.Group, ResourceStrings.CustomFunctionGroup, StringComparison.InvariantCultureIgnoreCase) Then
                            Dim formula As String = CType(ControlPanel.Controls(oldIndex), ComboBox).Text
                            ' For the new-function entry the dialog starts with an empty formula.
                            ' Otherwise it starts with the text the combobox currently shows.
                            formula = CStr(IIf(formula IsNot Nothing And Not String.Equals(formula, ResourceStrings.NewFunctionText, StringComparison.InvariantCultureIgnoreCase), formula, ""))
                            Dim name As String = ""
                            Dim dialog As FormulaDialog = New FormulaDialog(formula, name)

                            If dialog.ShowDialog(Me) = DialogResult.OK Then
                                ' An existing function was edited. If another choice already shows
                                ' the new formula, that choice is selected.
                                If Not String.Equals(selection.Display, ResourceStrings.NewFunctionText, StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim targetGroup As IEnumerable(Of ChoiceItem) = From z In ColumnTypeCollectionList Where z.Group = ResourceStrings.CustomFunctionGroup And String.Equals(z.Display, dialog.Formula.TrimStart("="c)) Select z
                                    If targetGroup.Count > 0 Then
                                        mapping = targetGroup.FirstOrDefault
                                    Else
                                        ' Otherwise the edited choice, found by its Value, is
                                        ' renamed in place, so every row that uses it shows the
                                        ' new text. For example, editing CONCAT(A,B) to
                                        ' =CONCAT(A,C) gives the display CONCAT(A,C), because the
                                        ' leading = is trimmed.
                                        Dim newMapping As ChoiceItem = (From z In ColumnTypeCollectionList Where z.Group = ResourceStrings.CustomFunctionGroup And z.Value = selection.Value Select z).FirstOrDefault
                                        newMapping.Display = dialog.Formula.TrimStart("="c)
                                        mapping = selection
                                    End If
                                Else
                                    ' Entered from the new-function entry. An existing choice with
                                    ' the same formula text is reused; otherwise a new choice is
                                    ' appended with Value equal to the list count. String.Equals
                                    ' here is case-sensitive.
                                    Dim targetGroup As IEnumerable(Of ChoiceItem) = From z In ColumnTypeCollectionList Where z.Group = ResourceStrings.CustomFunctionGroup And String.Equals(z.Display, dialog.Formula.TrimStart("="c)) Select z
                                    If targetGroup.Count > 0 Then
                                        mapping = targetGroup.FirstOrDefault
                                    Else
                                        mapping = AddToCollection(ResourceStrings.CustomFunctionGroup, dialog.Formula.TrimStart("="c))
                                        ColumnTypeCollectionList.Add(mapping)
                                    End If
                                End If
                                ' Rebinds every source combobox so all of them see the new or
                                ' renamed function, keeping their selections. This combobox is
                                ' skipped because its selection is set right after.
                                UpdateComboBoxItemList(CInt(oldIndex))
                                ' The handler is detached while the selection is set in code.
                                ' Otherwise the assignment would raise SelectedIndexChanged again
                                ' and reopen the dialog.
                                RemoveHandler CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                                CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedItem = mapping
                                CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SetSelectedIndex(CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).Items.IndexOf(mapping))
                                AddHandler CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                            Else
                                ' Dialog cancelled. A real function stays selected. For the
                                ' new-function entry or an empty display, the blank choice is
                                ' selected instead; SharePointcomboBoxSetting puts it first, with
                                ' empty group and display.
                                RemoveHandler CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                                If Not String.IsNullOrEmpty(selection.Display) And Not String.Equals(selection.Display, ResourceStrings.NewFunctionText, StringComparison.InvariantCultureIgnoreCase) Then
                                    CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedItem = selection
                                    CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SetSelectedIndex(CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).Items.IndexOf(selection))
                                Else
                                    CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedItem = (From z In ColumnTypeCollectionList Where z.Display = "" And z.Group = "" Select z).FirstOrDefault
                                End If
                                AddHandler CType(ControlPanel.Controls(oldIndex), Controls2.MappingComboBox).SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                            End If
                        End If
                    End If

                    ' Any handled change marks the settings as changed and user-edited, which
                    ' makes Save clear the stored template name.
                    IsSettingsChanged = True
                    BoolDefaultColumnMapping = True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.FunctionBuilderError, ex.Message)
            Finally
                IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Rebinds every source combobox to the source choices and keeps their selection,
        ''' except the one at the given index.
        ''' </summary>
        ''' <param name="oldIndex">Index of the combobox that keeps its own selection.</param>
        Private Sub UpdateComboBoxItemList(ByVal oldIndex As Integer)
            Dim cbomapping As Controls2.MappingComboBox
            Dim controlIndex As Object
            Dim mapping As ChoiceItem
            For Each findcombo As Control In Me.ControlPanel.Controls
                Try
                    If TypeOf findcombo Is Controls2.MappingComboBox Then
                        cbomapping = CType(findcombo, Controls2.MappingComboBox)
                        mapping = CType(cbomapping.SelectedItem, ChoiceItem)
                        cbomapping.ValueMember = ResourceStrings.ValueMemberName
                        cbomapping.DisplayMember = ResourceStrings.DisplayMemberName
                        cbomapping.SetGroupMember(ResourceStrings.GroupMemberName)
                        ' Each combobox gets its own BindingSource, so it has its own current
                        ' position, and choosing in one row does not move the others.
                        cbomapping.SetDataSource(New BindingSource(ColumnTypeCollectionList, String.Empty))
                        controlIndex = ControlPanel.Controls.IndexOf(findcombo)
                        If controlIndex <> oldIndex Then
                            ' The handler is detached during the restore so the function dialog is
                            ' not reopened for every row.
                            RemoveHandler cbomapping.SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                            cbomapping.SelectedItem = mapping
                            cbomapping.SetSelectedIndex(cbomapping.Items.IndexOf(mapping))
                            AddHandler cbomapping.SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.UpdateItemListError, ex.Message)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Resets the selection of a source combobox when its text is changed.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub ColumnMapping_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Try
                If isViewLoaded Then
                    IsSettingsChanged = True
                    If Not LookupListSelectedMappingMode Then
                        BoolDefaultColumnMapping = True
                    End If
                    Dim column_Selectedindex As Controls2.MappingComboBox = CType(sender, Controls2.MappingComboBox)
                    column_Selectedindex.SetSelectedIndex(0)
                    IsDirty = True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.SourceTextChangedError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Hides the Drop down if combobox's Value is Changed 
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub ColumnMapping_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If isViewLoaded Then
                Try
                    Dim column_SelectionChangeCommitted As ComboBox = CType(sender, ComboBox)
                    column_SelectionChangeCommitted.DroppedDown = False
                    IsSettingsChanged = True
                    If Not LookupListSelectedMappingMode Then
                        BoolDefaultColumnMapping = True
                    End If
                    IsDirty = True
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.DestinationTextChangedError, ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Fills an empty destination combobox with the text of its source combobox.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub columnMapping_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If isViewLoaded Then
                Try
                    Dim column_GotFocus As ComboBox = CType(sender, ComboBox)
                    If String.IsNullOrEmpty(column_GotFocus.Text) And column_GotFocus.SelectedItem Is Nothing Then
                        Dim id As Object = ControlPanel.Controls.IndexOf(column_GotFocus)
                        Dim cvalue As String = CType(ControlPanel.Controls(id - 1), Controls2.MappingComboBox).Text
                        ' Setting Text raises TextChanged, so the prefill also marks the mapping
                        ' as changed through ColumnMapping_SelectionChangeCommitted.
                        CType(ControlPanel.Controls(id), ComboBox).Text = If(cvalue IsNot Nothing And Not String.Equals(cvalue, ResourceStrings.NewFunctionText, StringComparison.InvariantCultureIgnoreCase) And Not String.Equals(cvalue, "", StringComparison.InvariantCultureIgnoreCase), cvalue, "")
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.DestinationGotFocusError, ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Sets the value of TextBox if its value is empty.
        ''' </summary>
        ''' <param name="sender">Gets the sender textbox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub columnMapping_GotDefaultValueFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If isViewLoaded Then
                Try
                    Dim column_DefaultValueFocus As TextBox = CType(sender, TextBox)
                    If String.IsNullOrEmpty(column_DefaultValueFocus.Text) And column_DefaultValueFocus.Text Is Nothing Then column_DefaultValueFocus.Text = String.Empty
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.DefaultValueGotFocusError, ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Control Panel Default textbox Text Changed Event Handler.
        ''' </summary>
        ''' <param name="sender">Gets the sender textbox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub DefaultValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If isViewLoaded Then
                Try
                    IsSettingsChanged = True
                    If Not LookupListSelectedMappingMode Then
                        BoolDefaultColumnMapping = True
                    End If
                    IsDirty = True
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Checks that the destination of the last row has a value.
        ''' </summary>
        ''' <returns>True if the destination has a value otherwise False.</returns>
        Private Function ValidateSource() As Boolean
            Dim _ret As Boolean = True
            Try
                ' _ret is still True here, so only the first three conditions decide. A
                ' destination fails only when it is enabled, blank or whitespace, and has no
                ' selected item.
                If destinationComboBox.Enabled And String.IsNullOrWhiteSpace(destinationComboBox.Text) And destinationComboBox.SelectedItem Is Nothing And _ret Then
                    MessageBox.Show(ResourceStrings.SourceRequiredMessage, ResourceStrings.ValidationMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    _ret = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.ValidateSourceError, ex.Message)
            End Try
            Return _ret
        End Function

#Region "Custom Properties"
        ''' <summary>
        ''' Adds a row of source combobox, destination combobox, default value textbox and button to the control panel.
        ''' </summary>
        ''' <param name="metadataLabel"></param>
        ''' <remarks></remarks>
        Private Sub AddControlToControlPanel(ByVal metadataLabel As String)
            Try
                sourceComboBox = New Controls2.MappingComboBox()
                destinationComboBox = New ComboBox()
                defaultValueTextBox = New TextBox()
                addButton = New Button()
                ' Controls in one row share the integerValue suffix. AddButton_Click raises
                ' integerValue before each new row and LoadColumnMapping resets it to 0, so the
                ' first row's controls end in 0.
                sourceComboBox.Name = ResourceStrings.SourceKey & CStr(integerValue)
                destinationComboBox.Name = ResourceStrings.DestinationKey & CStr(integerValue)
                defaultValueTextBox.Name = ResourceStrings.DefaultValueKey & CStr(integerValue)
                addButton.Name = ResourceStrings.AddButtonKey & CStr(integerValue)
                sourceComboBox.DropDownStyle = ComboBoxStyle.DropDown
                destinationComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                destinationComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
                AddHandler sourceComboBox.SelectedIndexChanged, AddressOf ChangeColumnMapping_Load
                AddHandler sourceComboBox.SelectionChangeCommitted, AddressOf SourceCombo_SelectionChangeCommitted
                ' The events are cross-wired: source TextChanged goes to
                ' ColumnMapping_SelectedIndexChanged, and destination TextChanged goes to
                ' ColumnMapping_SelectionChangeCommitted.
                AddHandler sourceComboBox.TextChanged, AddressOf ColumnMapping_SelectedIndexChanged
                AddHandler destinationComboBox.TextChanged, AddressOf ColumnMapping_SelectionChangeCommitted
                AddHandler destinationComboBox.GotFocus, AddressOf columnMapping_GotFocus
                AddHandler defaultValueTextBox.GotFocus, AddressOf columnMapping_GotDefaultValueFocus
                AddHandler defaultValueTextBox.TextChanged, AddressOf DefaultValue_TextChanged
                AddHandler addButton.Click, AddressOf AddButton_Click
                sourceComboBox.Width = 200
                destinationComboBox.Width = 190
                defaultValueTextBox.Width = 150
                addButton.Width = 23
                sourceComboBox.DropDownStyle = ComboBoxStyle.DropDown
                sourceComboBox.IntegralHeight = False
                destinationComboBox.IntegralHeight = False
                sourceComboBox.MaxDropDownItems = 10
                destinationComboBox.MaxDropDownItems = 8
                sourceComboBox.FlatStyle = FlatStyle.Standard
                destinationComboBox.FlatStyle = FlatStyle.Standard
                addButton.FlatStyle = FlatStyle.Standard
                sourceComboBox.ValueMember = ResourceStrings.ValueMemberName
                sourceComboBox.DisplayMember = ResourceStrings.DisplayMemberName
                sourceComboBox.SetGroupMember(ResourceStrings.GroupMemberName)
                ' The source choices are bound through a new BindingSource, for the same reason as
                ' in UpdateComboBoxItemList: separate positions per row.
                sourceComboBox.SetDataSource(New BindingSource(ColumnTypeCollectionList, String.Empty))
                destinationComboBox.Items.Clear()
                ' Destination choices are the SharePoint default columns first, then each metadata
                ' file field not already among them. The comparison ignores case, so a field equal
                ' to one of those names apart from case is not listed twice.
                destinationComboBox.Items.AddRange(SharePointColumnList.ToArray())
                For Each metadataList As String In availableMetaDataFileColumns
                    If Not SharePointColumnList.Contains(metadataList, StringComparer.InvariantCultureIgnoreCase) Then
                        destinationComboBox.Items.Add(metadataList)
                    End If
                Next
                addButton.ImageList = ilButtonImages
                ' ImageIndex 0 marks the add button of the last row. AddButton_Click switches a
                ' committed row's button to 1, which it treats as remove.
                addButton.ImageIndex = 0
                addButton.UseVisualStyleBackColor = True
                ' The order of these four adds defines the row layout used everywhere else: row r
                ' uses indices 4r for source, 4r+1 for destination, 4r+2 for default and 4r+3 for
                ' the button. The rest of the class relies on that layout.
                ControlPanel.Controls.Add(sourceComboBox)
                ControlPanel.Controls.Add(destinationComboBox)
                ControlPanel.Controls.Add(defaultValueTextBox)
                ControlPanel.Controls.Add(addButton)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.AddControlPanelRowError, ex.Message)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Adds a new row or removes the row of the clicked button.
        ''' </summary>
        ''' <param name="sender">Gets the sender button.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            isAddButtonClicked = True
            Try
                Dim rowButton As Button = CType(sender, Button)
                Dim isValid As Boolean
                isValid = True
                If isViewLoaded Then
                    IsSettingsChanged = True
                    If Not LookupListSelectedMappingMode Then
                        BoolDefaultColumnMapping = True
                    End If
                End If
                ' Only adding validates; removing a row never checks anything.
                If rowButton.ImageIndex = 0 Then
                    isValid = ValidateSource()
                End If
                If isValid Then
                    If rowButton.ImageIndex = 1 Then
                        If isViewLoaded Then
                            ' Window updates are locked while the four controls go away, so the
                            ' panel does not repaint between removals. They are locked only after
                            ' loading, matching LoadColumnMapping.
                            Contracts.GridHelper.LockWindowUpdate(ColumnMappingContainer.Handle)
                        End If
                        Dim index As Object = ControlPanel.Controls.IndexOf(rowButton)
                        ' The first row's button is at index 3 and the second row's at 7.
                        ' Requiring 7 or more means the first row, the metadata file name row, can
                        ' never be removed.
                        If index >= 7 Then
                            integerValue = integerValue - 1
                            ' Controls are removed from the button back to the source, so the
                            ' lower indices stay valid after each removal. For the second row that
                            ' is 7, 6, 5, then 4.
                            ControlPanel.Controls.RemoveAt(CInt(index))
                            ControlPanel.Controls.RemoveAt(CInt(index - 1))
                            ControlPanel.Controls.RemoveAt(CInt(index - 2))
                            ControlPanel.Controls.RemoveAt(CInt(index - 3))
                        End If
                        If isViewLoaded Then
                            Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
                        End If
                    Else
                        integerValue = integerValue + 1
                        ' Changes the last row's button, held in the addButton field, not
                        ' rowButton. From the UI only the last row shows the add image, so the two
                        ' are the same button. The Navy text marks the committed row.
                        addButton.ImageIndex = 1
                        destinationComboBox.ForeColor = Color.Navy
                        defaultValueTextBox.ForeColor = Color.Navy
                        Dim nextDestination As String = ""
                        If rowButton.Tag IsNot Nothing Then
                            nextDestination = rowButton.Tag.ToString()
                        Else
                            nextDestination = ""
                        End If
                        ' The new row's controls become the targets of the destinationComboBox,
                        ' defaultValueTextBox and addButton fields.
                        AddControlToControlPanel(nextDestination)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingLogSource, ResourceStrings.AddButtonClickError, ex.Message)
            Finally
                IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Reloads the custom function choices from the loaded column mapping.
        ''' </summary>
        Private Sub LoadFunctionItems()
            Try
                If columnSpecList.Count > 0 Then
                    Dim index As Integer = 0
                    Dim count As Integer = 0
                    count = ColumnTypeCollectionList.Count
                    ' The loop walks backwards, so RemoveAt never shifts an item that has not been
                    ' visited yet.
                    For index = count - 1 To 0 Step -1
                        Try
                            If ColumnTypeCollectionList(index).Group = ResourceStrings.CustomFunctionGroup And Not String.Equals(ColumnTypeCollectionList(index).Display, ResourceStrings.NewFunctionText, StringComparison.InvariantCultureIgnoreCase) Then
                                ColumnTypeCollectionList.RemoveAt(index)
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.RemoveFunctionItemError, ex.Message)
                        End Try
                    Next
                    For Each columnSpec As ColumnSpec In columnSpecList
                        Try
                            If columnSpec.Origin = ColumnFrom.UseFunction AndAlso (From z In ColumnTypeCollectionList Where z.Group = ResourceStrings.CustomFunctionGroup And String.Equals(z.Display, columnSpec.Name, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 Then
                                ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.CustomFunctionGroup, columnSpec.Name))
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.AddFunctionItemError, ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadFunctionItemsError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Loads the control panel rows from the loaded column mapping.
        ''' </summary>
        Private Sub LoadControlPanel()
            Try
                Dim rowNumber, specIndex As Integer
                rowNumber = 1
                ' Function choices must exist before rows are filled, so that UseFunction specs
                ' can find their choice in the search below.
                LoadFunctionItems()
                For Each columnSpec As ColumnSpec In columnSpecList
                    If rowNumber = 1 Then
                        ' Only the first row is created here; every later row comes from the add
                        ' click at the end of the previous pass.
                        AddControlToControlPanel(columnSpec.Title)
                    End If
                    ' Turns the spec's origin into the group name used by the source choices.
                    ' SPDefault and Specific both map to the none group, and UseFunction maps to
                    ' the custom function group.
                    Dim groupName As String = ResourceStrings.NoneGroup
                    If columnSpec.Origin = ColumnFrom.SPDefault Then
                        groupName = ResourceStrings.NoneGroup
                    ElseIf columnSpec.Origin = ColumnFrom.MetadataFile Then
                        groupName = ResourceStrings.MetadataFileGroup
                    ElseIf columnSpec.Origin = ColumnFrom.FileProperties Then
                        groupName = ResourceStrings.FilePropertiesGroup
                    ElseIf columnSpec.Origin = ColumnFrom.UseFunction Then
                        groupName = ResourceStrings.CustomFunctionGroup
                    ElseIf columnSpec.Origin = ColumnFrom.Specific Then
                        groupName = ResourceStrings.NoneGroup
                    ElseIf columnSpec.Origin = ColumnFrom.CustomProperties Then
                        groupName = ResourceStrings.CustomPropertiesGroup
                    End If
                    ' The destination list is refilled the same way AddControlToControlPanel fills
                    ' it for each new row.
                    destinationComboBox.Items.Clear()
                    destinationComboBox.Items.AddRange(SharePointColumnList.ToArray())
                    For Each metadataColumn As String In availableMetaDataFileColumns
                        If Not SharePointColumnList.Contains(metadataColumn, StringComparer.InvariantCultureIgnoreCase) Then
                            destinationComboBox.Items.Add(metadataColumn)
                        End If
                    Next
                    ' Text is set directly, so a destination missing from the dropdown still
                    ' shows.
                    destinationComboBox.Text = columnSpec.Title
                    defaultValueTextBox.Text = columnSpec.Description
                    Try
                        ' A source already among the choices, with the same group and display, is
                        ' selected at once, and Exit Try skips adding a new choice.
                        Dim matches As IEnumerable(Of ChoiceItem) = (From item In ColumnTypeCollectionList Where item.Group = groupName And item.Display = columnSpec.Name Select item).ToList()
                        If matches.Count > 0 Then
                            sourceComboBox.SelectedItem = matches.FirstOrDefault
                            sourceComboBox.SetSelectedIndex(sourceComboBox.Items.IndexOf(matches.FirstOrDefault))
                            Exit Try
                        End If
                        ' Otherwise the source is added as a choice and every source combobox is
                        ' rebound. InsertToControlPanel adds nothing for SPDefault and Specific,
                        ' so for those the second search can only find an existing choice. If it
                        ' finds nothing, the name is shown as plain text with no selection.
                        InsertToControlPanel(columnSpec, -1)
                        Dim addedMatches As IEnumerable(Of ChoiceItem) = (From item In ColumnTypeCollectionList Where item.Group = groupName And item.Display = columnSpec.Name Select item).ToList()
                        If addedMatches.Count > 0 Then
                            sourceComboBox.SelectedItem = addedMatches.FirstOrDefault
                            sourceComboBox.SetSelectedIndex(sourceComboBox.Items.IndexOf(addedMatches.FirstOrDefault))
                        Else
                            sourceComboBox.SelectedItem = Nothing
                            sourceComboBox.Text = columnSpec.Name
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadControlPanelRowError, ex.Message)
                    End Try
                    specIndex = columnSpecList.IndexOf(columnSpec)
                    If specIndex < columnSpecList.Count - 1 Then
                        Dim nextSpec As ColumnSpec = columnSpecList(specIndex + 1)
                        ' The add button's Tag holds the next spec's destination title; the last
                        ' spec leaves the Tag unset.
                        addButton.Tag = nextSpec.Title
                    End If
                    ' PerformClick raises Click only when the button can be selected. If the
                    ' handler did not run, isAddButtonClicked is still False and the handler is
                    ' called directly, so the next row is always created.
                    addButton.PerformClick()
                    If Not isAddButtonClicked Then
                        AddButton_Click(addButton, Nothing)
                        isAddButtonClicked = False
                    Else
                        isAddButtonClicked = False
                    End If
                    rowNumber = rowNumber + 1
                Next
                ' rowNumber ends at the number of specs plus one, so this branch means at least
                ' two specs. For the metadata file template, source, destination and button are
                ' disabled in the first three rows. Otherwise only the first row's destination and
                ' button are disabled.
                If rowNumber >= 3 Then
                    Try
                        ' For example, with exactly two specs there are twelve controls. Indices
                        ' 8, 9 and 11 then belong to the empty third row, which is locked as well.
                        If columnMappingCombo.SelectedItem.ToString() = ResourceStrings.MetadataFileTemplateName Then
                            CType(ControlPanel.Controls(0), ComboBox).Enabled = False
                            CType(ControlPanel.Controls(4), ComboBox).Enabled = False
                            CType(ControlPanel.Controls(8), ComboBox).Enabled = False
                            CType(ControlPanel.Controls(3), Button).Enabled = False
                            CType(ControlPanel.Controls(7), Button).Enabled = False
                            CType(ControlPanel.Controls(11), Button).Enabled = False
                            CType(ControlPanel.Controls(1), ComboBox).Enabled = False
                            CType(ControlPanel.Controls(5), ComboBox).Enabled = False
                            CType(ControlPanel.Controls(9), ComboBox).Enabled = False
                            Return
                        End If
                        CType(ControlPanel.Controls(1), ComboBox).Enabled = False
                        CType(ControlPanel.Controls(3), Button).Enabled = False
                        Return
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadControlPanelRowError, ResourceStrings.DisableControlsText, ex.Message)
                        Return
                    End Try
                End If
                ' rowNumber is at least 1 here, so with fewer than two specs the first row's
                ' destination and button are locked for every template except the metadata file
                ' template.
                If rowNumber >= 1 AndAlso columnMappingCombo.SelectedItem.ToString() <> ResourceStrings.MetadataFileTemplateName Then
                    CType(ControlPanel.Controls(1), ComboBox).Enabled = False
                    CType(ControlPanel.Controls(3), Button).Enabled = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadControlPanelError, ex.Message)
            Finally
                boolMeatadataMappingLoaded = False
            End Try
        End Sub

        ''' <summary>
        ''' Returns the source group name of the given metadata option.
        ''' </summary>
        ''' <param name="value">The option value.</param>
        ''' <param name="optionKind">The kind of metadata option.</param>
        Private Function GetSourceType(ByVal value As Object, ByVal optionKind As Integer) As String
            Dim sourceType As String = ResourceStrings.NoneGroup
            Try
                If optionKind = 0 AndAlso [Enum].IsDefined(GetType(MetadataNameOptions), value) Then
                    Select Case CInt(value)
                        Case 0, 4
                            sourceType = ResourceStrings.NoneGroup
                        Case 2
                            sourceType = ResourceStrings.MetadataFileGroup
                        Case 1
                            sourceType = ResourceStrings.FilePropertiesGroup
                        Case 3
                            ' This returns UseFunctionGroup, not CustomFunctionGroup.
                            ' AddToColumnTypeCollection turns it into the UseFunction origin, and
                            ' LoadControlPanel maps that back to the custom function choices.
                            sourceType = ResourceStrings.UseFunctionGroup
                        Case 5
                            sourceType = ResourceStrings.CustomPropertiesGroup
                    End Select
                ElseIf optionKind = 1 AndAlso [Enum].IsDefined(GetType(MetadataSystemDateUpdateOptions), value) Then
                    Select Case CInt(value)
                        Case 0, 4
                            sourceType = ResourceStrings.NoneGroup
                        Case 2
                            sourceType = ResourceStrings.MetadataFileGroup
                        Case 1
                            sourceType = ResourceStrings.FilePropertiesGroup
                        Case 3
                            sourceType = ResourceStrings.UseFunctionGroup
                        Case 5
                            sourceType = ResourceStrings.CustomPropertiesGroup
                    End Select
                ElseIf optionKind = 2 AndAlso [Enum].IsDefined(GetType(MetadataSystemUserUpdateOptions), value) Then
                    Select Case CInt(value)
                        Case 0, 4
                            sourceType = ResourceStrings.NoneGroup
                        Case 2
                            sourceType = ResourceStrings.MetadataFileGroup
                        Case 1
                            sourceType = ResourceStrings.FilePropertiesGroup
                        Case 3
                            sourceType = ResourceStrings.UseFunctionGroup
                        Case 5
                            sourceType = ResourceStrings.CustomPropertiesGroup
                    End Select
                ElseIf optionKind = 3 AndAlso [Enum].IsDefined(GetType(MetadataContentTypeOptions), value) Then
                    Select Case CInt(value)
                        Case 0, 4
                            sourceType = ResourceStrings.NoneGroup
                        Case 2
                            sourceType = ResourceStrings.MetadataFileGroup
                        Case 1
                            sourceType = ResourceStrings.FilePropertiesGroup
                        Case 3
                            sourceType = ResourceStrings.UseFunctionGroup
                        Case 5
                            sourceType = ResourceStrings.CustomPropertiesGroup
                    End Select
                ElseIf optionKind = 4 AndAlso [Enum].IsDefined(GetType(MetadataCheckInCommentOptions), value) Then
                    Select Case CInt(value)
                        Case 0, 4
                            sourceType = ResourceStrings.NoneGroup
                        Case 2
                            sourceType = ResourceStrings.MetadataFileGroup
                        Case 1
                            sourceType = ResourceStrings.FilePropertiesGroup
                        Case 3
                            sourceType = ResourceStrings.UseFunctionGroup
                        Case 5
                            sourceType = ResourceStrings.CustomPropertiesGroup
                    End Select
                Else
                    sourceType = ""
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingTemplateSource, ResourceStrings.GetSourceTypeError, ex.Message)
            End Try
            Return sourceType
        End Function

        ''' <summary>
        ''' Loads the default mapping with the metadata file name column only.
        ''' </summary>
        Private Sub LoadDefaultMapping()
            ' The default mapping is a single spec: the metadata file name column as both
            ' destination and source, with no default value. It is flagged as a SharePoint default
            ' column.
            columnSpecList.Clear()
            AddToColumnTypeCollection(ResourceStrings.MetadataFileNameColumn, ResourceStrings.MetadataFileNameColumn, "", CStr(1), True)
        End Sub

        ''' <summary>
        ''' Loads the column mapping stored in the task.
        ''' </summary>
        ''' <returns>True if the task holds any mapping rows.</returns>
        Private Function LoadMappingFromTask() As Boolean
            Dim isLoaded As Boolean = False
            Dim isDefaultColumn As Boolean
            For Each row As DataRow In dkTasksettings.ColumnMappingSettings.FunctionTableObject.MappingRows
                isLoaded = True
                ' Rows without a destination column are skipped.
                If row.Table.Columns.Contains(ResourceStrings.DestinationKey) Then
                    ' A row is a default column when its destination equals the metadata file name
                    ' column or one of the nine SharePoint columns. Equals on the cell value
                    ' compares exactly, including case.
                    isDefaultColumn = CBool(IIf(row(ResourceStrings.DestinationKey).Equals(ResourceStrings.MetadataFileNameColumn) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn1) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn3) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn2) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn4) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn5) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn6) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn7) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn8) Or row(ResourceStrings.DestinationKey).Equals(ResourceStrings.SharePointColumn9), True, False))
                    If String.Equals(row(ResourceStrings.SourceTypeKey).ToString(), ResourceStrings.MetadataFileGroup, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Metadata file rows are kept only if their field still exists in the
                        ' current metadata file. A field removed from the file drops out of the
                        ' mapping.
                        If dkTasksettings.ColumnMappingSettings.MetadataFileInfo.FieldNames.Contains(row(ResourceStrings.SourceKey).ToString()) Then
                            AddToColumnTypeCollection(row(ResourceStrings.DestinationKey).ToString(), row(ResourceStrings.SourceKey).ToString(), row(ResourceStrings.DefaultValueKey).ToString(), row(ResourceStrings.SourceTypeKey).ToString(), isDefaultColumn)
                        End If
                    Else
                        AddToColumnTypeCollection(row(ResourceStrings.DestinationKey).ToString(), row(ResourceStrings.SourceKey).ToString(), row(ResourceStrings.DefaultValueKey).ToString(), row(ResourceStrings.SourceTypeKey).ToString(), isDefaultColumn)
                    End If
                End If
            Next
            Return isLoaded
        End Function

        ''' <summary>
        ''' Loads the column specifications of the given template.
        ''' </summary>
        ''' <param name="templateName">Name of the column mapping template.</param>
        Private Sub LoadColumnMappingTemplate(ByVal templateName As String)
            Dim isLoadedFromTask As Boolean = False
            Dim alternateName As String
            Dim sourceType As String
            Try
                ' Read again, because this can run from a template selection after Load.
                BoolWorkflowEditorWizard = CType(Me.ParentForm, WizardForm).WizardBaseObject.ISNewTask
                ' And is not short-circuit, so the row count is read even for a new task.
                ' LookupListSelectedMappingMode is True only while a template choice or restore is
                ' reloading, which forces the template path.
                If Not BoolWorkflowEditorWizard And dkTasksettings.ColumnMappingSettings.FunctionTableObject.MappingRows.Count > 0 And Not LookupListSelectedMappingMode Then
                    isLoadedFromTask = LoadMappingFromTask()
                Else
                    If templateName <> ResourceStrings.DefaultColumnMappingName Then
                        metadataMapping = MappingSettings.Create(templateName)
                        ' A saved template is also applied to the task and the task is saved, so
                        ' the task keeps that mapping even if this page is not saved afterwards.
                        If Not String.IsNullOrEmpty(templateName) And MappingSettings.IsSavedExistingTemplate Then
                            dkTasksettings.ApplyMapping(metadataMapping)
                            dkTasksettings.Save()
                        End If
                    Else
                        metadataMapping = Nothing
                    End If
                    If metadataMapping IsNot Nothing Then
                        alternateName = String.Empty
                        ' An alternate file name equal to the None text, ignoring case, is treated
                        ' as empty.
                        alternateName = CStr(IIf(String.Equals(metadataMapping.MetadataSettings.AlternateFileName, ResourceStrings.NoneText, StringComparison.InvariantCultureIgnoreCase), "", metadataMapping.MetadataSettings.AlternateFileName))
                        ' The first spec is always the file name row. Its source comes from the
                        ' template's file name setting, its group from GetSourceType with kind 0,
                        ' and its alternate file name becomes the default value.
                        AddToColumnTypeCollection(ResourceStrings.MetadataFileNameColumn, metadataMapping.MetadataSettings.FileName, alternateName, GetSourceType(metadataMapping.MetadataSettings.FileNameOption, 0), True)
                        For Each mappingColumn As MappingColumns In metadataMapping.ColumnMapping.Columns
                            Try
                                sourceType = String.Empty
                                ' The stored type text passes through unchanged when it matches a
                                ' known group. Any other text is passed on as an empty group.
                                Select Case mappingColumn.type
                                    Case ResourceStrings.NoneGroup
                                        sourceType = ResourceStrings.NoneGroup
                                    Case ResourceStrings.MetadataFileGroup
                                        sourceType = ResourceStrings.MetadataFileGroup
                                    Case ResourceStrings.FilePropertiesGroup
                                        sourceType = ResourceStrings.FilePropertiesGroup
                                    Case ResourceStrings.CustomPropertiesGroup
                                        sourceType = ResourceStrings.CustomPropertiesGroup
                                    Case ResourceStrings.UseFunctionGroup
                                        sourceType = ResourceStrings.UseFunctionGroup
                                    Case ResourceStrings.NoneGroup
                                        sourceType = ResourceStrings.NoneGroup
                                End Select
                                AddToColumnTypeCollection(mappingColumn.Destination, mappingColumn.Source, mappingColumn.DefaultValue, sourceType, False)
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingTemplateSource, ResourceStrings.LoadTemplateColumnError, ex.Message)
                            End Try
                        Next
                    Else
                        LoadDefaultMapping()
                    End If
                End If
                ' For example, choosing a user template whose metadata file has the fields Amount
                ' and Date adds the template's rows, then Amount to Amount and Date to Date as
                ' metadata file rows.
                If Not isLoadedFromTask AndAlso Not String.Equals(templateName, ResourceStrings.MetadataFileTemplateName, StringComparison.InvariantCultureIgnoreCase) Then
                    LoadMetaDataTemplateMetaDataFileMapping()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingTemplateSource, ResourceStrings.LoadTemplateError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Clears the control panel and loads the rows of the given template.
        ''' </summary>
        ''' <param name="templateName">Name of the column mapping template.</param>
        Private Sub LoadColumnMapping(ByVal templateName As String)
            Try
                BoolWorkflowEditorWizard = CType(Me.ParentForm, WizardForm).WizardBaseObject.ISNewTask
                If isViewLoaded Then
                    Contracts.GridHelper.LockWindowUpdate(ColumnMappingContainer.Handle)
                End If
                ' Controls are disposed from a copied list. Disposing a child control removes it
                ' from its parent's Controls, which would change the collection while it is being
                ' enumerated.
                For Each oldControl As Control In ControlPanel.Controls.Cast(Of Control)().ToList()
                    oldControl.Dispose()
                Next
                ControlPanel.Controls.Clear()
                columnSpecList.Clear()
                ' A missing or empty name loads the default mapping.
                If templateName Is Nothing Or String.IsNullOrEmpty(templateName) Then
                    LoadColumnMappingTemplate(ResourceStrings.DefaultColumnMappingName)
                Else
                    LoadColumnMappingTemplate(templateName)
                End If
                ' Restarts the row name suffixes at 0 for the new rows.
                integerValue = 0
                LoadControlPanel()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingTemplateSource, ResourceStrings.LoadColumnMappingRowsError, ex.Message)
            Finally
                If isViewLoaded Then
                    Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Adds every metadata file field as a column specification.
        ''' </summary>
        Private Sub LoadMetaDataTemplateMetaDataFileMapping()
            Dim MetadataParams As String
            Dim boolMappedColumn As Boolean
            If dkTasksettings.MetadataTable.Columns IsNot Nothing Then
                For Each MetadataParams In dkTasksettings.ColumnMappingSettings.MetadataFileInfo.FieldNames
                    Try
                        ' A field counts as a mapped SharePoint column when it equals the metadata
                        ' file name column or one of the nine SharePoint columns. Equals is exact
                        ' and case-sensitive.
                        boolMappedColumn = CBool(IIf(MetadataParams.Equals(ResourceStrings.MetadataFileNameColumn) Or MetadataParams.Equals(ResourceStrings.SharePointColumn1) Or MetadataParams.Equals(ResourceStrings.SharePointColumn2) Or MetadataParams.Equals(ResourceStrings.SharePointColumn3) Or MetadataParams.Equals(ResourceStrings.SharePointColumn4) Or MetadataParams.Equals(ResourceStrings.SharePointColumn5) Or MetadataParams.Equals(ResourceStrings.SharePointColumn6) Or MetadataParams.Equals(ResourceStrings.SharePointColumn7) Or MetadataParams.Equals(ResourceStrings.SharePointColumn8) Or MetadataParams.Equals(ResourceStrings.SharePointColumn9), True, False))
                        AddToColumnTypeCollection(MetadataParams, MetadataParams, "", ResourceStrings.MetadataFileGroup, boolMappedColumn)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingTemplateSource, ResourceStrings.LoadMetadataColumnError, ex.Message)
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the Metadata available column list collection.
        ''' </summary>
        ''' <returns>Returns the Metadata available column list collection.</returns>
        Private Function GetMetadataAvailableColumn() As List(Of String)
            ' Returns a copy of the metadata file field names, or an empty list when the metadata
            ' table has no Columns collection. Load fills availableMetaDataFileColumns from it.
            Dim metadataavailablecolumlist As List(Of String) = New List(Of String)()
            If dkTasksettings.MetadataTable.Columns IsNot Nothing Then
                metadataavailablecolumlist.AddRange(dkTasksettings.ColumnMappingSettings.MetadataFileInfo.FieldNames)
            End If
            Return metadataavailablecolumlist
        End Function

        ''' <summary>
        ''' Returns the custom file property column list collection.
        ''' </summary>
        ''' <returns>Returns the custom file property column list collection.</returns>
        Private Function GetMetadataFilePropertyAvailableColumn() As List(Of String)
            ' Returns a copy of the column manager's custom property names, or an empty list
            ' before colManagerSettings is set.
            Dim metadataFilePropertyAvailableColumlist As List(Of String) = New List(Of String)()
            If colManagerSettings IsNot Nothing Then
                metadataFilePropertyAvailableColumlist.AddRange(colManagerSettings.ColumnManager.FilePropertyColumns)
            End If
            Return metadataFilePropertyAvailableColumlist
        End Function

        ''' <summary>
        ''' Fills the source choices with custom properties, file properties, the new function entry and metadata file columns.
        ''' </summary>
        Private Function SharePointcomboBoxSetting() As Object
            ColumnTypeCollectionList.Clear()
            ColumnTypeCollectionList.Add(AddToCollection("", ""))
            For Each filePropterycolumns As String In customFilePropertyColumns
                ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.CustomPropertiesGroup, filePropterycolumns))
            Next
            For Each fileEntires As String In filePropertyColumnNames
                ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.FilePropertiesGroup, fileEntires))
            Next
            ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.CustomFunctionGroup, ResourceStrings.NewFunctionText))
            For Each metadataFilentry As String In availableMetaDataFileColumns
                ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.MetadataFileGroup, metadataFilentry))
            Next
        End Function


        ''' <summary>
        ''' Creates a choice but does not add it to the list. Its Value is the list's count at the
        ''' moment of the call, so a choice added right away gets its own index as Value. For
        ''' example, a list of 38 items gives Value 38.
        ''' </summary>
        Private Function AddToCollection(group As String, columnMapping As String) As ChoiceItem
            Dim collection As New ChoiceItem
            collection.Display = columnMapping
            collection.Group = group
            collection.Value = ColumnTypeCollectionList.Count
            Return collection
        End Function

        ''' <summary>
        ''' Adds the source of the column specification to the source choices.
        ''' </summary>
        ''' <param name="SelectedcolumnTypes">The column specification.</param>
        ''' <param name="selectedIndex">The index of the combobox that keeps its own selection.</param>
        Private Function InsertToControlPanel(SelectedcolumnTypes As ColumnSpec, selectedIndex As Integer) As Boolean
            If SelectedcolumnTypes.Origin = ColumnFrom.SPDefault Then
                Return True
            Else
                If SelectedcolumnTypes.Origin = ColumnFrom.UseFunction Then
                    ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.CustomFunctionGroup, SelectedcolumnTypes.Name))
                ElseIf SelectedcolumnTypes.Origin = ColumnFrom.FileProperties Then
                    ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.FilePropertiesGroup, SelectedcolumnTypes.Name))
                ElseIf SelectedcolumnTypes.Origin = ColumnFrom.CustomProperties Then
                    ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.CustomPropertiesGroup, SelectedcolumnTypes.Name))
                ElseIf SelectedcolumnTypes.Origin = ColumnFrom.MetadataFile Then
                    ColumnTypeCollectionList.Add(AddToCollection(ResourceStrings.MetadataFileGroup, SelectedcolumnTypes.Name))
                ElseIf SelectedcolumnTypes.Origin = ColumnFrom.Specific Then
                    Return True
                End If
            End If

            UpdateComboBoxItemList(selectedIndex)
            Return True
        End Function

        ''' <summary>
        ''' Loads the destination names and the template list, then loads the mapping of the task.
        ''' </summary>
        Private Sub LoadDocKitTemplateMatadataMapping()
            Dim defaultIndex As Integer
            Try
                destinationNames.Clear()
                ' Fields are read only for the two listed source types, and only when the
                ' navigator holds at least one field collection.
                If (CType(dkTasksettings, Contracts.ITaskSettings).SourceType = ResourceStrings.FieldSourceType1 Or CType(dkTasksettings, Contracts.ITaskSettings).SourceType = ResourceStrings.FieldSourceType2) And CType(Navigator, App2.TaskNavigator).FieldsList IsNot Nothing AndAlso CType(Navigator, App2.TaskNavigator).FieldsList.Count > 0 Then
                    For Each fieldEntry As KeyValuePair(Of String, SPFieldCollection) In CType(Navigator, App2.TaskNavigator).FieldsList
                        For Each field As SPField In fieldEntry.Value
                            ' A field is listed when it is not read-only and is either updatable
                            ' or belongs to a SharePoint 2007 site.
                            If Not field.ReadOnlyField And (field.ParentList.ParentWeb.RequestManager.VersionFamily = SPVersionFamily.SharePoint2007 Or field.IsUpdatable) Then
                                destinationNames.Add(field.Title)
                            End If
                        Next
                    Next
                End If
                statusUpdater.StartProcess(Me, ResourceStrings.LoadTemplatesProcess, Nothing)
                ColumnMappingPanel.Enabled = True
                ' defaultIndex is never assigned, so it keeps the Integer default 0, the default
                ' mapping entry.
                columnMappingCombo.SelectedIndex = defaultIndex
                ' A stored name that is Nothing or empty is passed as an empty string, which
                ' LoadColumnMapping treats as the default mapping.
                statusUpdater.StartProcess(Me, ResourceStrings.LoadColumnsProcess, IIf(String.IsNullOrEmpty(dkTasksettings.ColumnMappingSettings.MappingName), "", dkTasksettings.ColumnMappingSettings.MappingName))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.LoadTemplatesError, ex.Message)
            End Try
        End Sub

#Region "Extra Add And Save"

        ''' <summary>
        ''' Writes the rows of the control panel to the mapping table of the task.
        ''' </summary>
        Private Sub AddControlPanelToModel()
            Try
                dkTasksettings.ColumnMappingSettings.FunctionTableObject.ClearRows()
                Dim id As Integer
                Dim mapping1 As ChoiceItem = CType(CType(ControlPanel.Controls(0), Controls2.MappingComboBox).SelectedItem, ChoiceItem)
                If mapping1 IsNot Nothing Then
                    ' A blank group with empty display means no source. A blank group with other
                    ' display text is stored as a custom property using the combobox text.
                    If mapping1.Group = "" Then
                        If mapping1.Display = "" Then
                            dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.NoneGroup, "", ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                        Else
                            dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.CustomPropertiesGroup, CType(ControlPanel.Controls(0), ComboBox).Text, ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                        End If
                    ElseIf mapping1.Group = ResourceStrings.MetadataFileGroup Then
                        dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.MetadataFileGroup, mapping1.Display, ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                    ElseIf mapping1.Group = ResourceStrings.FilePropertiesGroup Then
                        dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.FilePropertiesGroup, mapping1.Display, ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                    ElseIf mapping1.Group = ResourceStrings.CustomFunctionGroup Then
                        ' Custom function choices are stored under UseFunctionGroup, which
                        ' LoadMappingFromTask and AddToColumnTypeCollection read back as the
                        ' UseFunction origin.
                        dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.UseFunctionGroup, mapping1.Display, ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                    ElseIf mapping1.Group = ResourceStrings.CustomPropertiesGroup Then
                        dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.CustomPropertiesGroup, mapping1.Display, ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                    End If
                ElseIf String.IsNullOrEmpty(CType(ControlPanel.Controls(0), ComboBox).Text) Then
                    dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.NoneGroup, "", ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                Else
                    dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(ResourceStrings.CustomPropertiesGroup, CType(ControlPanel.Controls(0), ComboBox).Text, ResourceStrings.MetadataFileNameColumn, CType(ControlPanel.Controls(2), TextBox).Text)
                    InsertCustomFilePropertyCollection(CType(ControlPanel.Controls(0), ComboBox).Text)
                End If
                id = 4
                ' Walks the remaining rows four controls at a time, as long as a full row exists.
                ' With twelve controls, id takes the values 4 and 8, and stops at 12.
                Do While id + 4 <= ControlPanel.Controls.Count
                    ' Errors are caught per row, so one bad row is logged and skipped while the
                    ' others are still written.
                    Try
                        Dim defaultTextBox As String
                        Dim mapping2 As ChoiceItem = CType(CType(ControlPanel.Controls(id), Controls2.MappingComboBox).SelectedItem, ChoiceItem)
                        Dim destDef, displayValue2 As String
                        Dim srcDef As String = String.Empty
                        displayValue2 = String.Empty
                        If mapping2 IsNot Nothing Then
                            If mapping2.Group = "" Then
                                srcDef = ResourceStrings.NoneGroup
                            ElseIf mapping2.Group = ResourceStrings.MetadataFileGroup Then
                                srcDef = ResourceStrings.MetadataFileGroup
                            ElseIf mapping2.Group = ResourceStrings.FilePropertiesGroup Then
                                srcDef = ResourceStrings.FilePropertiesGroup
                            ElseIf mapping2.Group = ResourceStrings.CustomFunctionGroup Then
                                srcDef = ResourceStrings.UseFunctionGroup
                            ElseIf mapping2.Group = ResourceStrings.CustomPropertiesGroup Then
                                srcDef = ResourceStrings.CustomPropertiesGroup
                            End If
                            displayValue2 = mapping2.Display
                        ElseIf String.IsNullOrEmpty(CType(ControlPanel.Controls(id), Controls2.MappingComboBox).Text) Then
                            srcDef = ResourceStrings.NoneGroup
                        Else
                            srcDef = ResourceStrings.CustomPropertiesGroup
                            displayValue2 = CType(ControlPanel.Controls(id), Controls2.MappingComboBox).Text
                            InsertCustomFilePropertyCollection(CType(ControlPanel.Controls(id), Controls2.MappingComboBox).Text)
                        End If
                        destDef = CType(ControlPanel.Controls(id + 1), ComboBox).Text
                        defaultTextBox = CType(ControlPanel.Controls(id + 2), TextBox).Text
                        ' A row whose destination text is empty is dropped, so the trailing empty
                        ' row never reaches the task.
                        If Not String.IsNullOrEmpty(srcDef) And Not String.IsNullOrEmpty(destDef) Then
                            dkTasksettings.ColumnMappingSettings.FunctionTableObject.AddFunctionTableRow(srcDef, displayValue2, destDef, defaultTextBox)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.AddMappingRowError, ex.Message)
                    End Try
                    id = id + 4
                Loop
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.AddControlPanelToModelError, ex.Message)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Adds a typed source name to the custom file properties if it is not known yet.
        ''' </summary>
        ''' <param name="propertyName">The typed source name.</param>
        Private Sub InsertCustomFilePropertyCollection(ByVal propertyName As String)
            ' A typed name is remembered only if it is non-empty and not already a custom
            ' property, a column manager property or a built-in file property. All three checks
            ' ignore case.
            If Not String.IsNullOrEmpty(propertyName) And (From z In customFilePropertyColumns Where z.Equals(propertyName, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 And (From z In colManagerSettings.ColumnManager.FilePropertyColumns Where z.Equals(propertyName, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 And (From z In filePropertyColumnNames Where z.Equals(propertyName, StringComparison.InvariantCultureIgnoreCase) Select z).Count = 0 Then
                customFilePropertyColumns.Add(propertyName)
            End If
        End Sub

        ''' <summary>
        ''' Saves new Column mapping template from the rows of the control panel.
        ''' </summary>
        ''' <param name="mappingDestinationName">Name for the Column Mapping Template to be saved.</param>
        Private Sub ProcessColumnMapping(ByVal mappingDestinationName As String)
            Try
                metadataMapping = MappingSettings.Create(mappingDestinationName)
                CType(metadataMapping, MappingBase).TemplateName = mappingDestinationName
                ' Rows are added through mappingColumnList, which holds the list returned by the
                ' template's ColumnMapping.Columns. It is cleared first, so an existing template
                ' with this name is fully replaced.
                mappingColumnList = metadataMapping.ColumnMapping.Columns
                mappingColumnList.Clear()
                Dim id As Integer
                Dim primaryItem As ChoiceItem = CType(CType(ControlPanel.Controls(0), Controls2.MappingComboBox).SelectedItem, ChoiceItem)
                If primaryItem IsNot Nothing Then
                    ' The first-row rules match AddControlPanelToModel. Blank with empty display
                    ' gives None. Blank with text, or typed text with no selection, gives
                    ' CustomProperties using the combobox text. Each other group gives its own
                    ' option with the choice's display.
                    If primaryItem.Group = "" Then
                        If primaryItem.Display = "" Then
                            metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.None
                            metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.None
                            metadataMapping.MetadataSettings.FolderName = ""
                            metadataMapping.MetadataSettings.FileName = ""
                        Else
                            metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                            metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties
                            metadataMapping.MetadataSettings.FolderName = CType(ControlPanel.Controls(0), ComboBox).Text
                            metadataMapping.MetadataSettings.FileName = CType(ControlPanel.Controls(0), ComboBox).Text
                        End If
                    ElseIf primaryItem.Group = ResourceStrings.MetadataFileGroup Then
                        metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.MetadataFile
                        metadataMapping.MetadataSettings.FolderName = primaryItem.Display
                        metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.MetadataFile
                        metadataMapping.MetadataSettings.FileName = primaryItem.Display
                    ElseIf primaryItem.Group = ResourceStrings.FilePropertiesGroup Then
                        metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.FileProperties
                        metadataMapping.MetadataSettings.FolderName = primaryItem.Display
                        metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.FileProperties
                        metadataMapping.MetadataSettings.FileName = primaryItem.Display
                    ElseIf primaryItem.Group = ResourceStrings.CustomPropertiesGroup Then
                        metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                        metadataMapping.MetadataSettings.FolderName = primaryItem.Display
                        metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties
                        metadataMapping.MetadataSettings.FileName = primaryItem.Display
                    ElseIf primaryItem.Group = ResourceStrings.CustomFunctionGroup Then
                        metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomFunction
                        metadataMapping.MetadataSettings.FolderName = primaryItem.Display
                        metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.CustomFunction
                        metadataMapping.MetadataSettings.FileName = primaryItem.Display
                    End If
                ElseIf String.IsNullOrEmpty(CType(ControlPanel.Controls(0), ComboBox).Text) Then
                    metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.None
                    metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.None
                    metadataMapping.MetadataSettings.FolderName = ""
                    metadataMapping.MetadataSettings.FileName = ""
                Else
                    metadataMapping.MetadataSettings.FolderNameOption = MetadataNameOptions.CustomProperties
                    metadataMapping.MetadataSettings.FileNameOption = MetadataNameOptions.CustomProperties
                    metadataMapping.MetadataSettings.FolderName = CType(ControlPanel.Controls(0), ComboBox).Text
                    metadataMapping.MetadataSettings.FileName = CType(ControlPanel.Controls(0), ComboBox).Text
                End If
                metadataMapping.MetadataSettings.AlternateFolderName = CType(ControlPanel.Controls(2), TextBox).Text
                metadataMapping.MetadataSettings.AlternateFileName = CType(ControlPanel.Controls(2), TextBox).Text
                id = 4
                ' Same four-control walk as AddControlPanelToModel. A row's mapping order here is
                ' destination, source type, source text, default.
                Do While id + 4 <= ControlPanel.Controls.Count
                    Dim mapping As ChoiceItem = CType(CType(ControlPanel.Controls(id), Controls2.MappingComboBox).SelectedItem, ChoiceItem)
                    Try
                        Dim defaultTextField, metaDataColumn, customText As String
                        Dim sourceName As String = String.Empty
                        customText = String.Empty
                        If mapping IsNot Nothing Then
                            If mapping.Group = "" Then
                                sourceName = ResourceStrings.NoneGroup
                            ElseIf mapping.Group = ResourceStrings.MetadataFileGroup Then
                                sourceName = ResourceStrings.MetadataFileGroup
                            ElseIf mapping.Group = ResourceStrings.FilePropertiesGroup Then
                                sourceName = ResourceStrings.FilePropertiesGroup
                            ElseIf mapping.Group = ResourceStrings.CustomFunctionGroup Then
                                sourceName = ResourceStrings.UseFunctionGroup
                            ElseIf mapping.Group = ResourceStrings.CustomPropertiesGroup Then
                                sourceName = ResourceStrings.CustomPropertiesGroup
                            End If
                            customText = CStr(IIf(mapping.Display = "", "", mapping.Display))
                        ElseIf String.IsNullOrEmpty(CType(ControlPanel.Controls(id), Controls2.MappingComboBox).Text) Then
                            sourceName = ResourceStrings.NoneGroup
                        Else
                            sourceName = ResourceStrings.CustomPropertiesGroup
                            customText = CType(ControlPanel.Controls(id), Controls2.MappingComboBox).Text
                        End If
                        metaDataColumn = CType(ControlPanel.Controls(id + 1), ComboBox).Text
                        defaultTextField = CType(ControlPanel.Controls(id + 2), TextBox).Text
                        If Not String.IsNullOrEmpty(sourceName) And Not String.IsNullOrEmpty(metaDataColumn) Then
                            mappingColumnList.Add(New MappingColumns(metaDataColumn, sourceName, customText, defaultTextField))
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SaveTemplateSource, ResourceStrings.SaveTemplateRowError, ex.Message)
                    End Try
                    id = id + 4
                Loop
                ' The template is saved even if some rows failed and were logged.
                metadataMapping.Save()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SaveTemplateSource, ResourceStrings.SaveTemplateError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adds a column specification to the loaded column mapping.
        ''' </summary>
        ''' <param name="destinationName">Gets the destination in the coulumn mapping template.</param>
        ''' <param name="SourceName">Gets the source value in the coulumn mapping template.</param>
        ''' <param name="defaultTextValue">Gets the default text value in the coulumn mapping template.</param>
        ''' <param name="group">Gets the group name of the Column mapping template.</param>
        ''' <param name="IsSharePointDefaultValue">Gets whether the value is true or false.</param>
        Private Sub AddToColumnTypeCollection(ByVal destinationName As String, ByVal SourceName As String, ByVal defaultTextValue As String, ByVal group As String, ByVal IsSharePointDefaultValue As Boolean)
            Dim columnOrigin As ColumnFrom
            Dim columnKind As ColumnType
            Try
                columnKind = CType(IIf(IsSharePointDefaultValue, ColumnType.SharePointDefaultColumns, ColumnType.UserDefinedColumns), ColumnType)
                columnOrigin = ColumnFrom.SPDefault
                Select Case group
                    Case ResourceStrings.NoneGroup
                        columnOrigin = ColumnFrom.SPDefault
                    Case ResourceStrings.MetadataFileGroup
                        columnOrigin = ColumnFrom.MetadataFile
                    Case ResourceStrings.FilePropertiesGroup
                        columnOrigin = ColumnFrom.FileProperties
                    Case ResourceStrings.UseFunctionGroup
                        columnOrigin = ColumnFrom.UseFunction
                    Case ResourceStrings.CustomPropertiesGroup
                        columnOrigin = ColumnFrom.CustomProperties
                    Case ResourceStrings.NoneGroup
                        columnOrigin = ColumnFrom.Specific
                End Select
                If String.Equals(defaultTextValue, ResourceStrings.DefaultValuePlaceholder, StringComparison.InvariantCultureIgnoreCase) Then
                    defaultTextValue = ""
                End If
                ' ColumnSpec takes the source first. LoadControlPanel reads it back as Name, the
                ' destination as Title, and the default value as Description.
                columnSpecList.Add(New ColumnSpec(SourceName, destinationName, defaultTextValue, columnKind, columnOrigin))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.AddColumnSpecError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the required-value check first, and the duplicate-destination check only if that
        ''' passes, so the user sees at most one message per attempt.
        ''' </summary>
        Private Function CheckDefaultValidation() As Boolean
            Dim BoolValue As Boolean = True
            If (Not CheckSingleColumnMapping()) Then
                BoolValue = False
            End If
            If (BoolValue AndAlso Not (CheckBothColumnMapping())) Then
                BoolValue = False
            End If
            Return BoolValue
        End Function

        ''' <summary>
        ''' Validates the duplicate in the ComboBox Items.
        ''' </summary>
        ''' <param name="selectedName">Gets the selected name of the ComboBox.</param>
        ''' <param name="SelectedText">Gets the selected text of the ComboBox.</param>
        ''' <returns>Success if there is no duplicate name otherwise Fail.</returns>
        Private Function CheckDuplicateInColumnMaping(ByVal selectedName As String, ByVal SelectedText As String) As Boolean
            Dim boolValue As Boolean
            Dim rowPosition, controlIndex As Integer
            Dim column2 As ComboBox
            Try
                boolValue = False
                For Each cID As Object In ControlPanel.Controls
                    controlIndex = ControlPanel.Controls.IndexOf(CType(cID, Control))
                    rowPosition = (controlIndex + 1) Mod 4
                    If Not rowPosition = 0 And TypeOf cID Is ComboBox Then
                        column2 = CType(cID, ComboBox)
                        ' Destinations with no text and no selection are skipped, so empty rows
                        ' never count as duplicates.
                        If Not String.IsNullOrEmpty(column2.Text) Or Not column2.SelectedItem Is Nothing Then
                            Select Case rowPosition
                                Case 2
                                    If selectedName <> column2.Name Then
                                        Dim textValue As Boolean = column2.Text.Trim().ToLower().Equals(SelectedText.Trim().ToLower())
                                        Dim selectedItems As Integer
                                        If column2.SelectedItem Is Nothing OrElse Not column2.SelectedItem.ToString().Trim().ToLower().Equals(SelectedText.Trim().ToLower()) Then
                                            selectedItems = 0
                                        Else
                                            selectedItems = 1
                                        End If
                                        If textValue Or selectedItems Then
                                            MessageBox.Show(ResourceStrings.DuplicateDestinationMessage & SelectedText & ResourceStrings.DuplicateDestinationMessageEnd, ResourceStrings.ValidationMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            boolValue = True
                                            column2.Focus()
                                            Exit For
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next
                Return CBool(IIf(boolValue, False, True))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingSettingsSource, ResourceStrings.CheckDuplicateError, ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Checks that no two enabled destination comboboxes have the same destination.
        ''' </summary>
        ''' <returns>False if a duplicate destination was found.</returns>
        Private Function CheckBothColumnMapping() As Boolean
            Dim FinalYieldTrue As Boolean
            Dim rowPosition, controlIndex As Integer

            Try
                FinalYieldTrue = True
                For Each id As Object In ControlPanel.Controls
                    controlIndex = ControlPanel.Controls.IndexOf(CType(id, Control))
                    rowPosition = (controlIndex + 1) Mod 4
                    If Not rowPosition = 0 And TypeOf id Is ComboBox Then
                        Dim column2 As ComboBox = Nothing
                        column2 = CType(id, ComboBox)
                        If column2.Enabled Then
                            Select Case rowPosition
                                Case 2
                                    FinalYieldTrue = CheckDuplicateInColumnMaping(column2.Name, column2.Text.Trim)
                                    If Not (FinalYieldTrue) Then Return False
                            End Select
                        End If
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.CheckBothColumnMappingError, ex.Message)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Saves the column mapping of the control panel to the task.
        ''' </summary>
        Private Sub Save_Settings()
            Try
                dkTasksettings.ColumnMappingSettings.ColumnMappingOptions = ColumnMappingOptions.ColumnsViaFileLocation
                dkTasksettings.ColumnMappingSettings.MetadataOptions = MetadataOptions.MetadataFile
                AddControlPanelToModel()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingSettingsSource, ResourceStrings.SaveSettingsError, ex.Message)
            Finally
                IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Adds new template folders to the template list and removes templates whose folder is gone.
        ''' </summary>
        Private Sub LoadNewAddCollection()
            Dim newTemplates As String()
            Dim removedTemplates As Object
            If isViewLoaded And Directory.Exists(Contracts.AppPaths.GetColumnMappingTemplateFolder()) Then
                Try
                    Dim directories As String() = Directory.GetDirectories(Contracts.AppPaths.GetCommonFolderPath() & ResourceStrings.ColumnMappingFolder)
                    If directories.Length > 0 Then
                        ' Items.Contains compares exactly, so a folder differing only in case from
                        ' a listed name is added as a new entry.
                        newTemplates = (From z In directories Where Not columnMappingCombo.Items.Contains(New FileInfo(z).Name) Select New FileInfo(z).Name).ToArray()
                        ' The result is materialised with ToList before any items are added or
                        ' removed below.
                        removedTemplates = (From values As String In columnMappingCombo.Items Let collection = (From r In directories Where columnMappingCombo.Items.Contains(New FileInfo(r).Name) Select New FileInfo(r).Name).ToArray() Where Not collection.Contains(values) Select values).ToList()
                        If newTemplates.Count > 0 Then
                            columnMappingCombo.Items.AddRange(newTemplates)
                        End If
                        If removedTemplates IsNot Nothing Then
                            For Each templateName As String In removedTemplates
                                If templateName <> ResourceStrings.DefaultColumnMappingName Then
                                    columnMappingCombo.Items.Remove(templateName)
                                End If
                                columnMappingCombo.Refresh()
                                Me.Refresh()
                            Next
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingSettingsSource, ResourceStrings.LoadNewTemplatesError, ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Checks that every enabled row has a source and a destination.
        ''' </summary>
        ''' <returns>False if a row misses a required value.</returns>
        Private Function CheckSingleColumnMapping() As Boolean
            Dim BoolValue As Boolean = True
            Dim rowPosition, controlIndex As Integer
            Dim column As ComboBox
            Dim rowButton As Button
            Dim destinationCombo As ComboBox
            Try
                For Each cID As Object In ControlPanel.Controls
                    controlIndex = ControlPanel.Controls.IndexOf(CType(cID, Control))
                    rowPosition = (controlIndex + 1) Mod 4
                    ' Positions 0 and 3 are the button and the default textbox, so only the two
                    ' comboboxes of each row are cast and checked.
                    If Not rowPosition = 0 And Not rowPosition = 3 Then
                        column = CType(cID, ComboBox)
                        If column.Enabled And String.IsNullOrEmpty(column.Text) Then
                            Dim noSelection As Boolean = column.SelectedItem Is Nothing
                            Dim blankGroup As Integer
                            If CType(column.SelectedItem, ChoiceItem) Is Nothing OrElse Not String.IsNullOrEmpty(CType(column.SelectedItem, ChoiceItem).Group) Then
                                blankGroup = 0
                            Else
                                blankGroup = 1
                            End If
                            If noSelection Or blankGroup Then
                                If rowPosition = 2 Then
                                    rowButton = CType(ControlPanel.Controls(controlIndex + 2), Button)
                                    ' Reaching a row whose button is still the add button means
                                    ' the last, uncommitted row, so its empty destination is not
                                    ' an error and the check ends.
                                    If rowButton.ImageIndex = 0 Then
                                        Exit For
                                    End If
                                    MessageBox.Show(ResourceStrings.DestinationRequiredMessage, ResourceStrings.ValidationMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    column.Focus()
                                    BoolValue = False
                                    Exit Try
                                End If
                                If rowPosition = 1 Then
                                    destinationCombo = CType(ControlPanel.Controls(controlIndex + 1), ComboBox)
                                    ' For example, a committed row whose destination equals the
                                    ' metadata file name column, ignoring case, cannot have an
                                    ' empty source.
                                    If FileColumnCollection.Contains(destinationCombo.Text, StringComparer.InvariantCultureIgnoreCase) Then
                                        ' The message lists every destination that needs a source,
                                        ' joined with the list separator, with a trailing comma
                                        ' trimmed.
                                        MessageBox.Show(ResourceStrings.RequiredColumnsMessage & Environment.NewLine & String.Format(ResourceStrings.RequiredColumnsFormat, String.Join(ResourceStrings.ListSeparator, FileColumnCollection)).Trim().TrimEnd(","c), ResourceStrings.ValidationMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        column.Focus()
                                        BoolValue = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingLogSource, ResourceStrings.CheckSingleColumnMappingError, ex.Message)
            End Try
            Return BoolValue
        End Function

        ''' <summary>
        ''' Saves the rows of the control panel as a new column mapping template.
        ''' </summary>
        ''' <param name="sender">Gets the sender button.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub AddNewMapping(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveNewColumnTemplate.Click
            Try
                If CheckDefaultValidation() Then
                    Dim isSuccess As Boolean = False
                    Dim mappingName As String = String.Empty
                    Dim controlCollection As List(Of String) = New List(Of String)()
                    For Each item As Object In columnMappingCombo.Items
                        controlCollection.Add(item.ToString)
                    Next
                    Dim mappingDialog As New Pelvera.Dockit.UIManagement.Dialogs.SaveAsNewTemplete("", controlCollection, True)
                    If mappingDialog.ShowDialog(Me) = DialogResult.OK Then
                        isSuccess = True
                        mappingName = mappingDialog.DestinationName
                    Else
                        isSuccess = False
                    End If

                    If isSuccess Then
                        If Not CheckSingleColumnMapping() Then Exit Sub
                        ' Adding the name before the write makes the new template selectable at
                        ' once; the selection itself is not changed, so the rows are not reloaded.
                        If (Not (columnMappingCombo.Items.Contains(mappingName))) Then columnMappingCombo.Items.Add(mappingName)

                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        ProcessColumnMapping(mappingName)
                        MessageBox.Show(ResourceStrings.TemplateSavedMessage & mappingName & ResourceStrings.TemplateSavedMessageEnd, ResourceStrings.ColumnMappingCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingViewName, ResourceStrings.SaveNewTemplateError, ex.Message)
            Finally
                IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Loads the mapping template again.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub ifIndexChanging_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnMappingCombo.SelectedIndexChanged
            Try
                ' A template is reloaded only after Load has finished; the selection Load makes
                ' itself is ignored.
                If BoolCheckDefault And isViewLoaded Then
                    ' LookupListSelectedMappingMode is set around the StartProcess call. While it
                    ' is True, LoadColumnMappingTemplate takes the chosen template instead of the
                    ' task's saved rows, and the change handlers do not mark the mapping as
                    ' user-edited.
                    LookupListSelectedMappingMode = True
                    statusUpdater.StartProcess(Me, ResourceStrings.LoadColumnsProcess, columnMappingCombo.SelectedItem)
                    IsDirty = True
                    LookupListSelectedMappingMode = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingLogSource, ResourceStrings.TemplateSelectionError, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Loads the mapping template again.
        ''' </summary>
        ''' <param name="sender">Gets the sender button.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub btnRestoreMapping_Click(sender As System.Object, e As System.EventArgs) Handles btnRestoreMapping.Click
            ' Restores the selected template's rows and discards row edits, using the same flag as
            ' a template choice so the template wins over the task's saved rows. Unlike the
            ' selection handler, it also works before Load has finished.
            Try
                LookupListSelectedMappingMode = True
                statusUpdater.StartProcess(Me, ResourceStrings.LoadColumnsProcess, columnMappingCombo.SelectedItem)
                LookupListSelectedMappingMode = False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ColumnMappingTemplateSource, ResourceStrings.RestoreMappingError, ex.Message)
            End Try
            IsDirty = True
        End Sub

        ''' <summary>
        ''' Refreshes the template list.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the MouseEventArgs object to e.</param>
        Private Sub ColumnMapping_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles columnMappingCombo.MouseClick
            ' The template list is resynced with the folders when the user clicks or types in the
            ' template combobox, so templates added or deleted outside the page show up.
            LoadNewAddCollection()
        End Sub

        ''' <summary>
        ''' Refreshes the template list.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the KeyEventArgs object to e.</param>
        Private Sub columnMapping_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles columnMappingCombo.KeyDown
            LoadNewAddCollection()
        End Sub

        ''' <summary>
        ''' Keeps the selection of a source combobox when the user commits it.
        ''' </summary>
        ''' <param name="sender">Gets the sender combobox.</param>
        ''' <param name="e">Gets the EventArgs object to e.</param>
        Private Sub SourceCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Wired to SelectionChangeCommitted of each source combobox; the committed index is
            ' passed to the combobox's SetSelectedIndex.
            Dim sourceCombo As Controls2.MappingComboBox = CType(sender, Controls2.MappingComboBox)
            sourceCombo.SetSelectedIndex(sourceCombo.SelectedIndex)
        End Sub

    End Class
End Namespace
