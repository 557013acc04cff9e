' The partial class is a wizard page where the user picks a column-mapping template and chooses
' the document and folder content-type sources from two grouped combo boxes. Load takes the task
' settings from the navigator, refills the metadata and favourite column lists, binds both combos
' to the shared column collection, then restores the stored content types and template name. A
' process-start handler fills the template dropdown from configuration folders and creates the
' basic template when it is absent. Save writes the template name, saves the mapping and column
' manager only when the mapping was edited, then always saves content types. The transition
' properties derive the wizard buttons from the navigator's next and previous view names.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS.Account
Imports Pelvera.DMS.Common
Imports Pelvera.DMS.Search
Imports Pelvera.DMS.Common.Client
Imports System.Threading
Imports Pelvera.Windows.Application.UI
Imports System.IO
Imports Pelvera.Dockit.Importing.Model
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Pelvera.DMS
Imports Pelvera.Dockit.UIManagement.Dialogs

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Public Class ColumnMappingPage
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition

#Region "Private fields"

#End Region

    ''' <summary>
    ''' Gets a value indicating that this page supports back transition.
    ''' </summary>
    ''' <returns>True if the page suports back transition.</returns>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator holds a non-empty previous view name.
            Return (Navigator.PreviousViewName = String.Empty) = False
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating that this page supports cancel.
    ''' </summary>
    ''' <returns>True if the page suports cancel.</returns>
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating that this page supports finish.
    ''' </summary>
    ''' <returns>True if the page suports finish.</returns>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page (no next view name) or whenever the wizard object
            ' is not new; both operands are evaluated because Or does not short-circuit.
            Return (Navigator.NextViewName = String.Empty) Or WizardContainer.GetWizardObjectIsNewValue(Me.ParentForm) = False
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating that this page supports next transition.
    ''' </summary>
    ''' <returns>True if the page suports next transition.</returns>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            ' Next is offered only when a next view name exists.
            Return (Navigator.NextViewName = String.Empty) = False
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether validation should be performed as the
    '''  user navigates back.
    ''' </summary>
    ''' <returns>True if validation should be performed.</returns>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips validation, so the user can leave this page with an incomplete
            ' mapping.
            Return False
        End Get
    End Property


    Public Overrides Sub Load()
        ' The base view loads before any page state is built.
        MyBase.Load()

        Try
            System.Windows.Forms.Application.EnableVisualStyles()
            ' The navigator must implement IFilesystemImporttoLibrary; if the cast fails, the
            ' catch logs it, the remaining setup is skipped, and Finally still runs.
            m_TaskSettings = CType(Navigator, IFilesystemImporttoLibrary).Tasksettings

            ' ParentForm must be a WizardContainer for this cast to succeed.
            _isnew = CType(Me.ParentForm, WizardContainer).WizardBaseObject.ISNewTask
            ' Held False while the controls are filled and reset to True in Finally, even when
            ' loading fails.
            _OffWindowUpdate = False

            _columnmanager = ColumnManagerSettings.CreateInstance()

            ' Metadata Return on Column mapping page for Options in Selected items
            _MetadataColumns.Clear()
            ' Each list is cleared before refilling, so loading the page again does not duplicate
            ' entries.
            _MetadataColumns.AddRange(RetriveMetadataColumns())
            ' FavouriteColumns
            _favouriteColumns.Clear()
            _favouriteColumns.AddRange(RetriveFavouriteColumns())
            GroupingInitialization()

            ' Value, display and group members are set before DataSource is assigned, so the
            ' binding picks up these fields.
            CboDocumentContentType.ValueMember = ColumnFieldProperties
            CboDocumentContentType.DisplayMember = ColumnNameProperties
            CboDocumentContentType.GroupMember = ColumnGroupProperties

            cboFolderContentType.ValueMember = ColumnFieldProperties
            cboFolderContentType.DisplayMember = ColumnNameProperties
            cboFolderContentType.GroupMember = ColumnGroupProperties

            ' _columnCollection must be filled before it is wrapped in the BindingSources below.
            LoadColumns()

            ' Each combo gets its own BindingSource over the same collection, so both list
            ' identical entries but keep separate current positions.
            CboDocumentContentType.DataSource = New BindingSource(_columnCollection, [String].Empty)
            cboFolderContentType.DataSource = New BindingSource(_columnCollection, [String].Empty)

            ' Runs after binding because it selects items in the bound combos and may add columns
            ' to the shared collection.
            LoadContentTypes()
            ' FindStringExact matches the whole name, without case, and returns -1 when nothing matches,
            ' which leaves no template selected. With no stored name, FindString selects the first
            ' entry, the new-template one.
            If String.IsNullOrEmpty(m_TaskSettings.MappingMetadata.TemplateName) Then
                columnMappingCombo.SelectedIndex = columnMappingCombo.FindString(m_TaskSettings.MappingMetadata.TemplateName)
            Else
                columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact(m_TaskSettings.MappingMetadata.TemplateName)
            End If
        Catch objException As Exception
            ' Failures are logged, not rethrown, so the page still opens.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorCode, LoadColumnMappingErrorCode, objException.Message)
        Finally
            _OffWindowUpdate = True
            'If template dropdown has no item, _isColumnMappingTemplateEdited flag must set as true for creating new default template, so that contoltypes details also saved.
            _isColumnMappingTemplateEdited = _isnew
            ' The page is marked dirty after every load, whether it succeeded or not.
            IsDirty = True
        End Try

    End Sub

    ''' <summary>
    ''' Load the ContentTypes
    ''' </summary>
    ''' <param name="groupname"></param>
    ''' <param name="value"></param>
    ''' <param name="comboBox"></param>
    ''' <remarks></remarks>
    Private Sub LoadContentType(ByVal groupname As String, ByVal value As String, ByVal comboBox As GroupingCombobox)
        ' When a column of the stored group exists, the first one is selected and highlighted.
        ' Otherwise a grouping column for the stored value is added, both combos are reloaded and
        ' the search is repeated. If that still finds nothing, or the group is null, the stored
        ' value is shown as plain text with no selection.
        Try
            If Not groupname Is Nothing Then
                ' Matching is on group alone, not on value, so the first entry of that group in
                ' collection order is chosen.
                Dim bindlist = (From bind In _columnCollection Where bind.Group = groupname _
                                   Select bind).ToList()
                If bindlist.Count > 0 Then
                    comboBox.SelectedItem = bindlist.FirstOrDefault()
                    comboBox.HighlightIndex = comboBox.Items.IndexOf(bindlist.FirstOrDefault())
                Else
                    ' A static value adds no column, so the repeated lookup falls through to
                    ' showing the value as text unless the reload brings in a column of that
                    ' group.
                    Select Case groupname
                        Case StaticValueType
                        Case SharePointType
                            _columnCollection.Add(SetGroupingColumns(SharePointType, value))
                        Case PropertiesType
                            _columnCollection.Add(SetGroupingColumns(PropertiesType, value))
                        ' Metadata-file and metadata sources both add a column under the metadata
                        ' group.
                        Case MetadataFileType, MetadataType
                            _columnCollection.Add(SetGroupingColumns(MetadataType, value))
                        Case FavouriteType
                            _columnCollection.Add(SetGroupingColumns(FavouriteType, value))
                    End Select

                    ' Both combos are reloaded because they share the collection; the second
                    ' argument is False only for the combo being restored.
                    LoadContentTypeComboBox(CboDocumentContentType, IIf(comboBox Is CboDocumentContentType, False, True))
                    LoadContentTypeComboBox(cboFolderContentType, IIf(comboBox Is cboFolderContentType, False, True))

                    bindlist = (From bind In _columnCollection Where bind.Group = groupname _
                            Select bind).ToList()
                    If bindlist.Count > 0 Then
                        comboBox.SelectedItem = bindlist.FirstOrDefault()
                        comboBox.HighlightIndex = comboBox.Items.IndexOf(bindlist.FirstOrDefault())
                    Else
                        comboBox.SelectedItem = Nothing
                        comboBox.Text = value
                    End If
                End If
            Else
                comboBox.SelectedItem = Nothing
                comboBox.Text = value
            End If
        Catch exception As Exception
            ' Errors are logged and swallowed, so one bad content type does not stop the other
            ' from loading.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorCode, LoadContentTypesErrorCode, exception.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the ColumnMapping Page
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function Validate() As Boolean
        Try
            ' The page-specific check runs only after base validation passes.
            If Not MyBase.Validate Then Return False

            If Me.IsColumnMappingValidate() Then
                Return True
            Else
                Return False
            End If
        Catch exception As Exception
            ' After logging, the function ends without a Return, so it yields False, the Boolean
            ' default.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorCode, MainUIErrorCode, exception.Message)
        End Try
    End Function

    ''' <summary>
    ''' Collect all favourites fields which is not available in column manager 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CollectValidFavourites() As IEnumerable(Of String)
        ' Keeps non-empty favourites that are not already in FilePropertyColumns; the comparison
        ' is case-sensitive, so "Title" and "title" count as different. Duplicates within the
        ' favourites themselves are kept.
        Return From fileCol In _favouriteColumns
               Where Not _columnmanager.ColumnManager.FilePropertyColumns.Contains(fileCol, StringComparer.InvariantCulture) And Not [String].IsNullOrEmpty(fileCol)
               Select fileCol
    End Function

    ''' <summary>
    ''' Saving ColumnMapping Page
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub Save()
        Try
            Dim templatename As String = String.Empty
            ' With no template selected, SelectedItem is Nothing, ToString throws, and the catch
            ' skips everything except MyBase.Save.
            templatename = columnMappingCombo.SelectedItem.ToString()
            m_TaskSettings.MappingMetadata.TemplateName = templatename
            If _isColumnMappingTemplateEdited Then
                ' If the mapping was edited after a template was picked from the dropdown, the
                ' stored name is blanked instead of kept.
                If _isTemplateEditedAndDropDownSelected Then
                    m_TaskSettings.MappingMetadata.TemplateName = ""
                End If
                ' Order matters: the mapping is saved, favourites are merged into the column
                ' manager and saved, then the flag is cleared so a later Save without edits skips
                ' this block.
                MappingSave()
                ' COM-1707
                _columnmanager.ColumnManager.FilePropertyColumns.AddRange(CollectValidFavourites())
                _columnmanager.Save()
                _isColumnMappingTemplateEdited = False
            End If
            ' Content types are saved on every Save, whether or not the mapping was edited.
            SaveContentTypes()
        Catch exception As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SaveErrorCode, SaveColumnsMappingsErrorCode, exception.Message)
        End Try
        ' Placed outside the Try, so the base save runs even when the page save failed.
        MyBase.Save()
    End Sub

    Protected Overloads Sub SetError(ByVal control As Control, ByVal Message As String)
        ' The icon sits to the right of the control, and a modal message box titled with the
        ' form's caption also appears; the control must be on a form, because FindForm's result is
        ' read.
        ErrorProvider1.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        ErrorProvider1.SetError(control, Message)
        MessageBox.Show(Message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Overloads Sub ClearError(ByVal control As Control)
        ' An empty message removes the icon for that control only.
        ErrorProvider1.SetError(control, "")
    End Sub

    Protected Overloads Function GetError(ByVal control As Control) As String
        Return ErrorProvider1.GetError(control)
    End Function

    Protected Overloads Sub ClearAllErrors()
        ' Removes every error set through this provider.
        ErrorProvider1.Clear()
    End Sub

    Private Sub LoadContentTypes()
        ' Each content type is restored only when stored; a null setting leaves that combo at its
        ' bound default.
        If Not m_TaskSettings.DocumentContentType Is Nothing Then
            LoadContentType(m_TaskSettings.DocumentContentType.SourceType, _
                          m_TaskSettings.DocumentContentType.Source, CboDocumentContentType)
        End If

        If Not m_TaskSettings.FolderContentType Is Nothing Then
            LoadContentType(m_TaskSettings.FolderContentType.SourceType, m_TaskSettings.FolderContentType.Source, cboFolderContentType)
        End If
    End Sub

#Region "Handles Process start events"

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) _
    Handles processStatusUpdater.ProcessStart
        ' Handles two process names: loading fills the template dropdown, and clearing resets the
        ' mapping controls.
        Select Case e.ProcessName
            Case LoadingColumnMappingProcess
                Try
                    processStatusUpdater.OnProcessStatusUpdate(ColumnMappingCaption)
                    processStatusUpdater.MarqueeStyle = True
                    ' The dropdown is rebuilt from scratch, with the new-template entry always at
                    ' index 0.
                    columnMappingCombo.Items.Clear()
                    columnMappingCombo.Items.Add(NewTemplateStr)
                    If IO.Directory.Exists(TaskManager.ColumnMappingFolderPath) Then
                        ' The existence check and the listing use different path expressions; each
                        ' subfolder's last name segment becomes one template entry.
                        Dim list As String() = System.IO.Directory.GetDirectories(TaskManager.ConfigFolderPath & ConfigFolderName)
                        If list.Length > 0 Then
                            For Each FolderName In list
                                Dim fol As New System.IO.FileInfo(FolderName)
                                ' The basic template is matched without regard to case.
                                If String.Equals(fol.Name, BasicTemplate, StringComparison.InvariantCultureIgnoreCase) Then
                                    ' The basic template goes to index 1, straight after the
                                    ' new-template entry.
                                    columnMappingCombo.Items.Insert(1, fol.Name)
                                Else
                                    'Adding all other templates apart from basic template to the drop down
                                    columnMappingCombo.Items.Add(fol.Name)
                                End If
                            Next
                        End If
                    End If
                    Dim istemplatePresent As Boolean = False
                    For Each templatename As Object In columnMappingCombo.Items
                        If String.Equals(templatename.ToString(), BasicTemplate, StringComparison.InvariantCultureIgnoreCase) Then
                            istemplatePresent = True
                        End If
                    Next
                    ' Or evaluates both sides: creation is attempted when the folder is missing or
                    ' no basic entry was found.
                    If Not IO.Directory.Exists(TaskManager.ColumnMappingFolderPath) Or istemplatePresent = False Then
                        'Create the basic template if it is not in the list
                        Try
                            ' Items.Contains uses exact, case-sensitive equality, stricter than
                            ' the scan above.
                            If Not columnMappingCombo.Items.Contains(BasicTemplate) Then
                                ' The basic template names files from a column and maps the Name
                                ' and Title properties; it is saved first and then inserted at
                                ' index 1.
                                _mappingSettings = MappingSettings.CreateInstance(BasicTemplate, False)
                                _mappingSettings.MetadataSettings.FileNameOption = MetadataNameOptions.UseColumnName
                                _mappingSettings.MetadataSettings.FileName = FileLeafRef
                                _mappingSettings.MetadataSettings.AlternateFolderName = ""
                                _mappingSettings.MetadataSettings.AlternateFileName = ""
                                _mappingSettings.ColumnMapping.Columns.Add(New MappingColumns(NameField, PropertiesType, NameInternalField, ""))
                                _mappingSettings.ColumnMapping.Columns.Add(New MappingColumns(TitleField, PropertiesType, TitleInternalField, ""))
                                _mappingSettings.Save()
                                columnMappingCombo.Items.Insert(1, BasicTemplate)
                            End If
                        Catch ex As Exception
                            ' A failed creation is logged on its own and does not abort the rest
                            ' of the loading.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorCode, LoadingColumnMappingProcess, ex.Message)
                        End Try
                    End If
                Catch Exception As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorCode, LoadTemplateNamesErrorCode, Exception.Message)
                Finally
                    ' The marquee is switched off whether loading succeeded or failed.
                    processStatusUpdater.MarqueeStyle = False
                End Try
            Case ClearingColumnMappingProcess
                ' The clearing request may arrive off the UI thread, so it is marshalled with
                ' Invoke; ProcessStartInfo is passed through as a string.
                If Me.InvokeRequired Then
                    Me.Invoke(New MethodInvoker(Sub() ClearColumnMappingControls(CStr(e.ProcessStartInfo))))
                Else
                    ClearColumnMappingControls(CStr(e.ProcessStartInfo))
                End If

        End Select
    End Sub
#End Region

End Class
End Namespace
