' A wizard page where the user chooses, separately for exported folders and files, how a content
' type is assigned: a default one, an existing one, a name typed in, or a name read from a column
' of the metadata file. Load copies the task's metadata settings into a pair of radio buttons, a
' three-item mode combo and a value control for each side. Validate checks the chosen value, and
' Save writes the choice back into the same metadata object. Each mode combo's SelectedIndex plus
' one is read as a ContentTypeOptions value, so the item order set in InitializeContentPane must
' line up with that enum. Change handlers enable, show and label the value controls to fit the
' mode and mark the page dirty.
Imports Pelvera.XPlica.Exporting.Model.Metadata
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Functions
Imports Pelvera.XPlica.Exporting.Model
' The task's metadata settings (018); 035 holds a type of the same name.
Imports MetadataSettings = Pelvera.XPlica.Exporting.Model.MetadataSettings
Imports Pelvera.XPlica.Exporting
Imports vORP7Z

Namespace App.Export.Ui
Friend Class ContentTypePage
    Implements WizardFramework.IWizardPageView
    ''' <summary>
    ''' Given by the caller and read again on each Load. InitializeContentPane casts it with
    ''' DirectCast to TaskBase, so the constructor throws unless the object is one.
    ''' </summary>
    Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' The task's metadata object, taken in Load. Save writes the folder and file options and
    ''' content type names into it.
    ''' </summary>
    Private metadata As MetadataSettings
    ''' <summary>
    ''' Taken from the task settings in Load. It supplies the metadata file name and the content
    ''' table whose column names fill both name combos.
    ''' </summary>
    Private lookup As GdtO3pejFw
    ''' <summary>
    ''' The mode combos are filled here, once. Load only resets their selection.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        Me.taskSettings = taskSettings
        InitializeComponent()
        InitializeContentPane()
    End Sub
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardPageView.SupportsCancel
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Finish is offered only when the navigator has no next view. Back and Next follow the
    ''' navigator's previous and next names in the same way.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardPageView.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardPageView.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardPageView.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Returning False asks the wizard not to run Validate when moving back.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardPageView.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            ' Painting of the page is locked so the many control changes below are not drawn one
            ' at a time.
            ControlHost.WindowPaintLock.LockWindowPainting(Me.Handle)
            Me.metadata = Me.taskSettings.Metadata
            Me.lookup = Me.taskSettings.Lookup
            Dim contentTable As DataTable = Me.lookup.ContentTable
            'Load the ComboBox
            Me.FolderModeCombo.SelectedIndex = 0
            Me.FileModeCombo.SelectedIndex = 0
            ' The name combos are emptied first, so a repeated Load does not add every column name
            ' twice.
            Me.FolderNameCombo.Items.Clear()
            Me.FileNameCombo.Items.Clear()
            ' Columns are listed only when a metadata file is named and its table exists.
            ' Otherwise both name combos stay empty, and Validate then rejects the metadata-column
            ' mode for lack of a selection.
            If lookup.MetadataFile <> String.Empty AndAlso Not contentTable Is Nothing Then
                'Create the combo for combination
                Dim dataColumn As DataColumn
                For Each dataColumn In contentTable.Columns
                    Me.FolderNameCombo.Items.Add(dataColumn.ColumnName)
                    Me.FileNameCombo.Items.Add(dataColumn.ColumnName)
                Next
                If Me.FolderNameCombo.Items.Count > 0 Then
                    ' Both combos preselect the column whose name exactly matches a resource
                    ' string, else the first column. For example, columns Name and Kind with no
                    ' match give index 0. One index serves both combos because they hold the same
                    ' columns.
                    Dim cx As Integer = Me.FolderNameCombo.FindStringExact(ResourceStrings.byv())
                    If cx < 0 Then cx = 0
                    Me.FolderNameCombo.SelectedIndex = cx
                    Me.FileNameCombo.SelectedIndex = cx
                End If
            End If
            'Show content type settings of folders
            Select Case Me.metadata.FolderContentTypeOption
                ' Each option maps to a radio and a fixed mode index: typed name 0, existing type
                ' 1, metadata column 2. The default option only checks the Any radio and leaves
                ' the mode at index 0.
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateDefaultContentType
                    Me.FolderAnyRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                    Me.FolderSpecificRadio.Checked = True
                    Me.FolderModeCombo.SelectedIndex = 1
                    ' The existing-type mode carries no name, so the text box is blanked.
                    Me.FolderNameTextBox.Text = ""
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                    Me.FolderSpecificRadio.Checked = True
                    Me.FolderModeCombo.SelectedIndex = 0
                    Me.FolderNameTextBox.Text = Me.metadata.FolderContentType
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                    Me.FolderSpecificRadio.Checked = True
                    Me.FolderModeCombo.SelectedIndex = 2
                    ' The saved column name is reselected if it is still among the metadata
                    ' columns, else the first column is chosen.
                    SetActiveMetadataColumn(Me.FolderNameCombo, metadata.FolderContentType)
            End Select
            'Show content type settings of files
            Select Case Me.metadata.FileContentTypeOption
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateDefaultContentType
                    Me.FileAnyRadio.Checked = True
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                    Me.FileSpecificRadio.Checked = True
                    Me.FileModeCombo.SelectedIndex = 1
                    Me.FileNameTextBox.Text = ""
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                    Me.FileSpecificRadio.Checked = True
                    Me.FileModeCombo.SelectedIndex = 0
                    Me.FileNameTextBox.Text = Me.metadata.FileContentType
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                    Me.FileSpecificRadio.Checked = True
                    Me.FileModeCombo.SelectedIndex = 2
                    SetActiveMetadataColumn(FileNameCombo, metadata.FileContentType)
            End Select
        Catch ex As Exception
            ' A failure here is logged, and the page keeps whatever controls were already set
            ' before it.
            ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog("", ResourceStrings.bal(), ex.Message)
        Finally
            ' Base Load runs in every case, with or without an exception.
            MyBase.Load()
        End Try
    End Sub
    Public Overrides Function Validate() As Boolean
        Try
            If Me.FolderSpecificRadio.Checked = True Then
                ' Adding one turns the combo position into a ContentTypeOptions value. The
                ' existing-type mode has no case because it needs no value.
                Select Case Me.FolderModeCombo.SelectedIndex + 1
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                        ' Names made only of blanks count as empty, though Save stores the text
                        ' untrimmed.
                        If Trim(Me.FolderNameTextBox.Text) = "" Then
                            ShowFieldError(Me.FolderNameTextBox, ResourceStrings.byq(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                        ' An empty name combo, as when no metadata file is loaded, has no selected
                        ' item and fails here.
                        If Me.FolderNameCombo.SelectedItem Is Nothing Then
                            ShowFieldError(Me.FolderNameCombo, ResourceStrings.byr(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                End Select
            End If
            If Me.FileSpecificRadio.Checked = True Then
                Select Case Me.FileModeCombo.SelectedIndex + 1
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                        If Trim(Me.FileNameTextBox.Text) = "" Then
                            ShowFieldError(Me.FileNameTextBox, ResourceStrings.bys(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                        If Me.FileNameCombo.SelectedItem Is Nothing Then
                            ShowFieldError(Me.FileNameCombo, ResourceStrings.byt(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                End Select
            End If

        Catch ex As Exception
            ' An exception during the checks is logged, and the method still reaches Return True.
            ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.byu(), ResourceStrings.bby(), ex.Message)
        Finally

        End Try
        Return True
    End Function
    Public Overrides Sub Save()
        Try
            ' If neither folder radio is checked, the folder settings are left as they were.
            If Me.FolderAnyRadio.Checked = True Then
                Me.metadata.FolderContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateDefaultContentType
                ' The name is cleared in modes that carry no value, so a name from an earlier mode
                ' is not kept.
                Me.metadata.FolderContentType = ""
            ElseIf Me.FolderSpecificRadio.Checked = True Then
                Select Case Me.FolderModeCombo.SelectedIndex + 1
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                        Me.metadata.FolderContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                        Me.metadata.FolderContentType = ""
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                        Me.metadata.FolderContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                        Me.metadata.FolderContentType = Me.FolderNameTextBox.Text
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                        Me.metadata.FolderContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                        ' The selected column name is stored. Validate has already required a
                        ' selection in this mode.
                        Me.metadata.FolderContentType = CStr(Me.FolderNameCombo.SelectedItem)
                End Select
            End If
            ' Files use the same mapping as folders, with their own radios, combo and text box.
            If Me.FileAnyRadio.Checked = True Then
                Me.metadata.FileContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateDefaultContentType
                Me.metadata.FileContentType = ""
            ElseIf Me.FileSpecificRadio.Checked = True Then
                Select Case Me.FileModeCombo.SelectedIndex + 1
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                        Me.metadata.FileContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                        Me.metadata.FileContentType = ""
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                        Me.metadata.FileContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                        Me.metadata.FileContentType = Me.FileNameTextBox.Text
                    Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                        Me.metadata.FileContentTypeOption = Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                        Me.metadata.FileContentType = CStr(Me.FileNameCombo.SelectedItem)
                End Select
            End If
        Catch ex As Exception
            ' Errors are logged, and base Save still runs. Fields written before the failure keep
            ' their new values.
            ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog("", ResourceStrings.µ(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub
    ''' <summary>
    ''' Shared by both mode combos and both name combos. A change in any of them refreshes the value
    ''' controls of both sides.
    ''' </summary>
    Private Sub ModeCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderModeCombo.SelectedIndexChanged, FileModeCombo.SelectedIndexChanged, FileNameCombo.SelectedIndexChanged, FolderNameCombo.SelectedIndexChanged
        UpdateValueControls()
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' Each mode combo is enabled only while its Specific radio is checked. That Enabled change
    ''' then fires ModeCombo_EnabledChanged, which sets the value area.
    ''' </summary>
    Private Sub SpecificRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileSpecificRadio.CheckedChanged, FolderSpecificRadio.CheckedChanged, FileAnyRadio.CheckedChanged, FolderAnyRadio.CheckedChanged
        Me.FolderModeCombo.Enabled = Me.FolderSpecificRadio.Checked
        Me.FileModeCombo.Enabled = Me.FileSpecificRadio.Checked
        IsDirty = True
        ClearError()
    End Sub
    Private Sub ModeCombo_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderModeCombo.EnabledChanged, FileModeCombo.EnabledChanged
        ' The value area is needed in every mode except existing type. For example, mode index 1,
        ' which Load uses for UseExistingContentType, plus one gives that option, so the panel and
        ' label are disabled even when the combo is enabled.
        Dim folderValueUsed As Boolean = (Me.FolderModeCombo.SelectedIndex + 1 <> Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType)
        Dim fileValueUsed As Boolean = (Me.FileModeCombo.SelectedIndex + 1 <> Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType)
        Me.FolderValuePanel.Enabled = Me.FolderModeCombo.Enabled And folderValueUsed
        Me.FolderLabel.Enabled = Me.FolderModeCombo.Enabled And folderValueUsed
        Me.FileValuePanel.Enabled = Me.FileModeCombo.Enabled And fileValueUsed
        Me.FileValueLabel.Enabled = Me.FileModeCombo.Enabled And fileValueUsed
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' Typing in either name text box only marks the page dirty and clears the shown error.
    ''' </summary>
    Private Sub EditFoldercontentType_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameTextBox.TextChanged, FolderNameTextBox.TextChanged
        IsDirty = True
        ClearError()
    End Sub
    ''' <summary>
    ''' Enabling still follows each mode combo's Enabled state. A selected index of -1 leaves that
    ''' side's controls as they are.
    ''' </summary>
    Private Sub UpdateValueControls()
        Dim can As Boolean = Me.FolderModeCombo.Enabled
        If (Me.FolderModeCombo.SelectedIndex > -1) Then
            Select Case CType(Me.FolderModeCombo.SelectedIndex + 1, Pelvera.XPlica.Exporting.Model.ContentTypeOptions)
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                    Me.FolderValuePanel.Enabled = can
                    Me.FolderLabel.Enabled = can
                    ' The label text differs between a typed name and a metadata column. The
                    ' existing-type mode keeps the last label and visibility and only disables
                    ' them.
                    Me.FolderLabel.Text = ResourceStrings.byo()
                    Me.FolderNameCombo.Visible = False
                    Me.FolderNameTextBox.Visible = True
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                    Me.FolderValuePanel.Enabled = False
                    Me.FolderLabel.Enabled = False
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                    Me.FolderValuePanel.Enabled = can
                    Me.FolderLabel.Enabled = can
                    Me.FolderLabel.Text = ResourceStrings.byp()
                    Me.FolderNameCombo.Visible = True
                    Me.FolderNameTextBox.Visible = False
            End Select
        End If
        can = Me.FileModeCombo.Enabled
        If (Me.FileModeCombo.SelectedIndex > -1) Then
            Select Case CType(Me.FileModeCombo.SelectedIndex + 1, Pelvera.XPlica.Exporting.Model.ContentTypeOptions)
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CreateContentType
                    Me.FileValuePanel.Enabled = can
                    Me.FileValueLabel.Enabled = can
                    Me.FileValueLabel.Text = ResourceStrings.byo()
                    Me.FileNameCombo.Visible = False
                    Me.FileNameTextBox.Visible = True
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseExistingContentType
                    Me.FileValuePanel.Enabled = False
                    Me.FileValueLabel.Enabled = False
                Case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.CompareWithMetadataFile
                    Me.FileValuePanel.Enabled = can
                    Me.FileValueLabel.Enabled = can
                    Me.FileValueLabel.Text = ResourceStrings.byp()
                    Me.FileNameCombo.Visible = True
                    Me.FileNameTextBox.Visible = False
            End Select
        End If
    End Sub
    ''' <summary>
    ''' FindStringExact matches the whole item text without regard to case. For example, items Title
    ''' and Kind with "kind" give 1, "Owner" falls back to 0, and an empty combo is left unchanged.
    ''' </summary>
    Private Sub SetActiveMetadataColumn(ByVal comboType As System.Windows.Forms.ComboBox, ByVal columnName As String)
        Try
            Dim index As Integer = comboType.FindStringExact(columnName)
            If index < 0 Then index = 0
            ' The guard matters because setting index 0 on a combo with no items would throw.
            If comboType.Items.Count > 0 Then
                comboType.SelectedIndex = index
            End If
        Catch ex As Exception
            ApplicationServices.AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.byn(), ResourceStrings.bcc(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Both mode combos get the same three items in the same order. Load assigns positions 0, 1 and
    ''' 2 to typed name, existing type and metadata column, and Save and Validate read them back as
    ''' index plus one.
    ''' </summary>
    Private Sub InitializeContentPane()
        Dim objectName As String = DirectCast(Me.taskSettings, Pelvera.XPlica.TaskBase).GetTaskType()
        Me.FolderModeCombo.Items.Clear()
        Me.FolderModeCombo.Items.Add(ResourceStrings.byk())
        Me.FolderModeCombo.Items.Add(ResourceStrings.byl())
        Me.FolderModeCombo.Items.Add(ResourceStrings.bym())
        Me.FileModeCombo.Items.Clear()
        Me.FileModeCombo.Items.Add(ResourceStrings.byk())
        Me.FileModeCombo.Items.Add(ResourceStrings.byl())
        Me.FileModeCombo.Items.Add(ResourceStrings.bym())
    End Sub
End Class
End Namespace
