' Lets the user choose, separately for folders and for files, how the export assigns content
' types: the default for all items, none, a typed-in value, or a value read from a metadata
' column. The constructor fills the two option lists, and Load builds the column lists from the
' task's lookup data before showing the saved choices. Validate checks that the chosen custom mode
' has a value, and Save writes the controls back into the content settings. Each option list's
' selected index plus one is compared with ContentTypeOptions values, so the list order and those
' values must stay in step. Every control event marks the page dirty and refreshes navigation.
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Windows.Application
Imports ContentTypeOptions = Pelvera.XPlica.ContentTypeOptions

Namespace ExportWizard
Friend Class ContentTypeWizardPage
    Inherits WizardPageBase
    Implements IWizardPage

#Region "Fields"

    ''' <summary>
    ''' Holds the folder and file content-type mode and value that Load reads into the controls and
    ''' Save writes back.
    ''' </summary>
    Private contentSettings As ContentAndMetadataSettings
    ''' <summary>
    ''' Set in Load from the task settings; its content table supplies the metadata column names
    ''' offered in both type combos.
    ''' </summary>
    Private lookupData As LookupDataFile
    Private exportSettings As TaskSettings

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The settings are stored before the option lists are built, and InitializeComponent must run
    ''' first because it creates the combos that LoadContentTypeOptions fills.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal settings As TaskSettings)
        MyBase.New(name)

        exportSettings = settings
        InitializeComponent()
        LoadContentTypeOptions()
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when the navigator reports no next view, which makes this the
            ' last page.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            ' Going back does not run Validate, so an incomplete custom choice does not block
            ' leaving the page backwards.
            Return False
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Sub Load()

        Try
            ' Everything from here on is inside the Try, so any failure is logged and the Finally
            ' still runs the base Load.
            AppHost.GridHelper.Prepare(Me.Handle)

            lookupData = exportSettings.Lookup

            Dim metaTable As DataTable = lookupData.ContentTable

            ' Starts both option lists at index 0 (the Specify item) before the saved settings,
            ' applied below, may override that.
            FolderOptionCombo.SelectedIndex = 0
            FileOptionCombo.SelectedIndex = 0
            FolderTypeCombo.Items.Clear()
            FileTypeCombo.Items.Clear()

            ' Column names are offered only when a metadata file is named and its table exists;
            ' otherwise both type combos stay empty.
            If lookupData.MetadataFile <> String.Empty AndAlso metaTable IsNot Nothing Then
                For Each column As DataColumn In metaTable.Columns
                    FolderTypeCombo.Items.Add(column.ColumnName)
                    FileTypeCombo.Items.Add(column.ColumnName)
                Next

                If FolderTypeCombo.Items.Count > 0 Then
                    ' Preselects the content-type column if it exists, matched exactly but
                    ' ignoring case. For example, with columns A, B and C and a match on B, both
                    ' combos get index 1; with no match they fall back to index 0.
                    Dim fieldIndex As Integer = FolderTypeCombo.FindStringExact(Strings2.GetContentTypeColumnName())

                    If fieldIndex < 0 Then
                        fieldIndex = 0
                    End If

                    FolderTypeCombo.SelectedIndex = fieldIndex
                    FileTypeCombo.SelectedIndex = fieldIndex
                End If
            End If

            ' Maps the stored folder mode to the controls. The option-list indexes used here
            ' (Specify 0, None 1, metadata 2) follow the order in LoadContentTypeOptions.
            Select Case contentSettings.FolderContentTypeOption
                Case ContentTypeOptions.All
                    FolderDefaultRadio.Checked = True

                Case ContentTypeOptions.None
                    FolderCustomRadio.Checked = True
                    FolderOptionCombo.SelectedIndex = 1
                    FolderTypeTextBox.Text = ""

                Case ContentTypeOptions.Specify
                    FolderCustomRadio.Checked = True
                    FolderOptionCombo.SelectedIndex = 0
                    FolderTypeTextBox.Text = contentSettings.FolderContentType

                Case ContentTypeOptions.MetadataBased
                    FolderCustomRadio.Checked = True
                    FolderOptionCombo.SelectedIndex = 2
                    ' The stored value is a column name; if it is no longer in the table,
                    ' SelectComboItem falls back to the first column.
                    SelectComboItem(FolderTypeCombo, contentSettings.FolderContentType)
            End Select


            ' Does the same mapping for files, independently of the folder choice.
            Select Case contentSettings.FileContentTypeOption
                Case ContentTypeOptions.All
                    FileDefaultRadio.Checked = True

                Case ContentTypeOptions.None
                    FileCustomRadio.Checked = True
                    FileOptionCombo.SelectedIndex = 1
                    FileTypeTextBox.Text = ""

                Case ContentTypeOptions.Specify
                    FileCustomRadio.Checked = True
                    FileOptionCombo.SelectedIndex = 0
                    FileTypeTextBox.Text = contentSettings.FileContentType

                Case ContentTypeOptions.MetadataBased
                    FileCustomRadio.Checked = True
                    FileOptionCombo.SelectedIndex = 2
                    SelectComboItem(FileTypeCombo, contentSettings.FileContentType)
            End Select
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(String.Empty, Strings2.GetLogSource(), ex.Message)
        Finally
            ' Runs whether or not loading failed, so the base page always completes its own load.
            MyBase.Load()
        End Try

    End Sub

    Public Overrides Function Validate() As Boolean


        Try

            If FolderCustomRadio.Checked Then

                ' Only the Specify and metadata modes need a value; None is not checked, and the
                ' default radio skips these checks entirely.
                Select Case FolderOptionCombo.SelectedIndex + 1

                    Case ContentTypeOptions.Specify
                        ' A value made only of spaces counts as empty.
                        If Trim(FolderTypeTextBox.Text) = "" Then
                            ShowValidationMessage(FolderTypeTextBox, Strings2.GetFolderContentTypeRequiredMessage(), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                            Return False
                        End If

                    Case ContentTypeOptions.MetadataBased
                        ' SelectedItem is Nothing when the metadata table gave no columns, so this
                        ' mode cannot pass without a column list.
                        If FolderTypeCombo.SelectedItem Is Nothing Then
                            ShowValidationMessage(FolderTypeCombo, Strings2.GetFolderColumnRequiredMessage(), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                            Return False
                        End If

                End Select

            End If

            If FileCustomRadio.Checked Then

                Select Case FileOptionCombo.SelectedIndex + 1
                    Case ContentTypeOptions.Specify
                        If Trim(FileTypeTextBox.Text) = "" Then
                            ShowValidationMessage(FileTypeTextBox, Strings2.GetFileContentTypeRequiredMessage(), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                            Return False
                        End If

                    Case ContentTypeOptions.MetadataBased
                        If FileTypeCombo.SelectedItem Is Nothing Then
                            ShowValidationMessage(FileTypeCombo, Strings2.GetFileColumnRequiredMessage(), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                            Return False
                        End If

                End Select

            End If

        Catch ex As Exception
            ' An exception is only logged, and control then falls through to Return True, so the
            ' page is treated as valid.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetPageName(), Strings2.GetValidateSource(), ex.Message)
        Finally

        End Try

        Return True

    End Function

    Public Overrides Sub Save()

        Try
            ' The default choice clears the stored type so no leftover custom value is kept. If
            ' neither radio is checked, the folder settings are left unchanged.
            If FolderDefaultRadio.Checked Then
                contentSettings.FolderContentTypeOption = ContentTypeOptions.All
                contentSettings.FolderContentType = String.Empty
            ElseIf FolderCustomRadio.Checked Then

                ' The index-plus-one mapping must match the one used in Load and Validate, or a
                ' saved mode would reload as a different one.
                Select Case FolderOptionCombo.SelectedIndex + 1
                    Case ContentTypeOptions.None
                        contentSettings.FolderContentTypeOption = ContentTypeOptions.None
                        contentSettings.FolderContentType = String.Empty

                    Case ContentTypeOptions.Specify
                        contentSettings.FolderContentTypeOption = ContentTypeOptions.Specify
                        contentSettings.FolderContentType = FolderTypeTextBox.Text

                    Case ContentTypeOptions.MetadataBased
                        contentSettings.FolderContentTypeOption = ContentTypeOptions.MetadataBased
                        ' CStr of an empty selection gives Nothing, which Validate normally
                        ' prevents for this mode.
                        contentSettings.FolderContentType = CStr(FolderTypeCombo.SelectedItem)

                End Select

            End If

            If FileDefaultRadio.Checked Then
                contentSettings.FileContentTypeOption = ContentTypeOptions.All
                contentSettings.FileContentType = String.Empty

            ElseIf FileCustomRadio.Checked Then

                Select Case FileOptionCombo.SelectedIndex + 1
                    Case ContentTypeOptions.None
                        contentSettings.FileContentTypeOption = ContentTypeOptions.None
                        contentSettings.FileContentType = String.Empty

                    Case ContentTypeOptions.Specify
                        contentSettings.FileContentTypeOption = ContentTypeOptions.Specify
                        contentSettings.FileContentType = FileTypeTextBox.Text

                    Case ContentTypeOptions.MetadataBased
                        contentSettings.FileContentTypeOption = ContentTypeOptions.MetadataBased
                        contentSettings.FileContentType = CStr(FileTypeCombo.SelectedItem)

                End Select
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(String.Empty, Strings2.GetSaveSource(), ex.Message)
        Finally
            ' In the Finally block, so the base save runs even if writing the settings threw.
            MyBase.Save()
        End Try
    End Sub

#End Region

#Region "Private"

#Region "Event Handler"

    ''' <summary>
    ''' One handler serves both mode lists and both column combos. It swaps the text box or column
    ''' combo into view, then marks the page dirty and refreshes navigation.
    ''' </summary>
    Private Sub TypeOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderTypeCombo.SelectedIndexChanged, _
        FolderOptionCombo.SelectedIndexChanged, FileTypeCombo.SelectedIndexChanged, FileOptionCombo.SelectedIndexChanged
        UpdateTypeControls()
        MyBase.IsDirty = True
        UpdateNavigation()
    End Sub

    Private Sub ContentTypeRadio_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderCustomRadio.CheckedChanged, FolderDefaultRadio.CheckedChanged, _
        FileCustomRadio.CheckedChanged, FileDefaultRadio.CheckedChanged
        ' Turning an option list on or off raises its EnabledChanged event, which then updates the
        ' type panels.
        FolderOptionCombo.Enabled = FolderCustomRadio.Checked
        FileOptionCombo.Enabled = FileCustomRadio.Checked
        MyBase.IsDirty = True
        UpdateNavigation()
    End Sub

    Private Sub TypeOption_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderOptionCombo.EnabledChanged, FileOptionCombo.EnabledChanged
        Dim fileEnabled As Boolean
        ' A type panel stays usable only while its option list is enabled and its mode is not
        ' None.
        Dim _Enabled As Boolean = Not (FolderOptionCombo.SelectedIndex + 1 = ContentTypeOptions.None)
        fileEnabled = Not (FileOptionCombo.SelectedIndex + 1 = ContentTypeOptions.None)

        FolderTypePanel.Enabled = FolderOptionCombo.Enabled And _Enabled
        FolderLabel.Enabled = FolderOptionCombo.Enabled And _Enabled
        FileTypePanel.Enabled = FileOptionCombo.Enabled And fileEnabled
        FileLabel.Enabled = FileOptionCombo.Enabled And fileEnabled

        MyBase.IsDirty = True
        UpdateNavigation()
    End Sub

    Private Sub TypeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderTypeTextBox.TextChanged, FileTypeTextBox.TextChanged
        MyBase.IsDirty = True
        UpdateNavigation()
    End Sub

#End Region

    Private Sub UpdateTypeControls()
        ' The panel follows the option list's enabled state, so choosing a mode while the default
        ' radio is checked still leaves the panel disabled.
        Dim _Enabled As Boolean = FolderOptionCombo.Enabled

        ' With no selection (index -1) nothing is changed.
        If FolderOptionCombo.SelectedIndex > -1 Then
            Select Case CType(FolderOptionCombo.SelectedIndex + 1, ContentTypeOptions)
                Case ContentTypeOptions.Specify
                    FolderTypePanel.Enabled = _Enabled
                    FolderLabel.Enabled = _Enabled
                    FolderLabel.Text = Strings2.GetContentTypeLabel()
                    FolderTypeCombo.Visible = False
                    FolderTypeTextBox.Visible = True

                ' For None only the panel and label are disabled; the label text and which input
                ' is visible stay as they were.
                Case ContentTypeOptions.None
                    FolderTypePanel.Enabled = False
                    FolderLabel.Enabled = False

                Case ContentTypeOptions.MetadataBased
                    FolderTypePanel.Enabled = _Enabled
                    FolderLabel.Enabled = _Enabled
                    FolderLabel.Text = Strings2.GetMetadataColumnLabel()
                    FolderTypeCombo.Visible = True
                    FolderTypeTextBox.Visible = False
            End Select
        End If

        _Enabled = FileOptionCombo.Enabled

        If FileOptionCombo.SelectedIndex > -1 Then
            Select Case CType(FileOptionCombo.SelectedIndex + 1, ContentTypeOptions)
                Case ContentTypeOptions.Specify
                    FileTypePanel.Enabled = _Enabled
                    FileLabel.Enabled = _Enabled
                    FileLabel.Text = Strings2.GetContentTypeLabel()
                    FileTypeCombo.Visible = False
                    FileTypeTextBox.Visible = True

                Case ContentTypeOptions.None
                    FileTypePanel.Enabled = False
                    FileLabel.Enabled = False

                Case ContentTypeOptions.MetadataBased
                    FileTypePanel.Enabled = _Enabled
                    FileLabel.Enabled = _Enabled
                    FileLabel.Text = Strings2.GetMetadataColumnLabel()
                    FileTypeCombo.Visible = True
                    FileTypeTextBox.Visible = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Selects the item that matches value exactly, ignoring case, and falls back to the first item
    ''' when none matches.
    ''' </summary>
    Private Sub SelectComboItem(ByVal combo As System.Windows.Forms.ComboBox, ByVal value As String)

        Try
            Dim index As Integer = combo.FindStringExact(value)

            If index < 0 Then
                index = 0
            End If

            ' Guards against an empty combo, where setting index 0 would throw.
            If combo.Items.Count > 0 Then
                combo.SelectedIndex = index
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetSelectComboLogName(), Strings2.GetSelectComboLogSource(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The three items must be added in this order, since everything else maps the option lists by
    ''' position: Specify, None, then metadata-based.
    ''' </summary>
    Private Sub LoadContentTypeOptions()
        Dim taskName As String = exportSettings.GetDisplayName()
        FolderOptionCombo.Items.Clear()
        FolderOptionCombo.Items.Add(Strings2.GetSpecifyOptionText())
        FolderOptionCombo.Items.Add(Strings2.GetNoneOptionText())
        FolderOptionCombo.Items.Add(Strings2.GetMetadataOptionText())

        FileOptionCombo.Items.Clear()
        FileOptionCombo.Items.Add(Strings2.GetSpecifyOptionText())
        FileOptionCombo.Items.Add(Strings2.GetNoneOptionText())
        FileOptionCombo.Items.Add(Strings2.GetMetadataOptionText())
    End Sub

#End Region

End Class
End Namespace
