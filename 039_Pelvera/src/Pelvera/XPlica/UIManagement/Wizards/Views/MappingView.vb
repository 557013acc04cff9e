' Shows a wizard page where the user picks column, user, domain, list-creation and permission
' mapping templates for a task, and writes those choices into the task's Lookup settings. Load
' starts two named processes through processStatusUpdater, whose ProcessStart handler fills the
' combo boxes from template folders on disk and creates default column and permission templates
' when they are absent. Load then restores the radio buttons and combo selections from
' _taskSettings, and the lookups it makes assume the combos are already filled. Validate checks
' the user-mapping choice, and Save maps combo index 0 (the placeholder entry) to an empty
' template name. The shared radio-button handler and the template-manager button keep panels and
' selections consistent while the page is open.
Imports System.IO

Imports Pelvera.XPlica.Exporting.Model

Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' This is the View where the user can specifiy the options for Mapping and other Advanced Options.
''' </summary>
''' <remarks></remarks>
Public Class MappingView
    Inherits FormView
    Implements IWizardViewTransition

    Private _metadata As MetadataSettings
    ''' <summary>
    ''' The task settings being edited. The constructor receives them, Load reads their Lookup
    ''' values to set up the controls, and Save writes the user's choices back into the same object.
    ''' </summary>
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' Holds the last default column mapping template that FillTemplate built. It is reassigned for
    ''' each default template that FillTemplate creates.
    ''' </summary>
    Private _mappingSettings As MappingSettings
    ''' <summary>
    ''' Holds the default permission mapping template that FillTemplate builds when the permission
    ''' combo lacks one.
    ''' </summary>
    Private _usermappingSettings As UserMappingSettings
    ''' <summary>
    ''' Initializes a new instance of the <see cref="MappingView"/> class.
    ''' </summary>
    ''' <param name="viewName">Name of the view.</param>
    ''' <param name="settings">Settings of the task being edited.</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        ' The settings are stored before the designer controls are created. Load and Save both
        ' rely on this field and never check it for Nothing.
        _taskSettings = settings
        Me.InitializeComponent()
        ' The icon is scaled to 16x16 and copied into a Bitmap for the picture control. Using then
        ' disposes the Icon, while the Bitmap that ToBitmap returned stays in use.
        Using informationIcon As New System.Drawing.Icon(SystemIcons.Information, 16, 16)
            Me.imgSelectedSite.Image = informationIcon.ToBitmap()
        End Using
    End Sub

#Region "IWizardViewTransition"

    Public ReadOnly Property SupportsCancel() As Boolean Implements UI.IWizardViewTransition.SupportsCancel
        Get
            ' Cancel is always offered on this page.
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last view of the wizard, or whenever
            ' GetWizardObjectIsNewValue returns False for the parent form, whatever view follows.
            Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is enabled only when the navigator names a previous view.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements UI.IWizardViewTransition.SupportsNext
        Get
            ' Next is enabled only when the navigator names a following view.
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back skips Validate, so an empty user name or a missing user template does
            ' not stop the user from leaving the page backwards.
            Return False
        End Get
    End Property

#End Region

#Region "FormView Overridden Methods"

    ''' <summary>
    ''' Loads the initial information required by the View
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        ' The order matters. ManageTemplatesConst clears and refills the domain, user,
        ' list-creation and permission combos. GetMappingTemplatesConst then fills the column
        ' combo and checks the permission combo for the default template, so it must run after
        ' that combo has been rebuilt.
        processStatusUpdater.StartProcess(Me, ManageTemplatesConst, Nothing)
        processStatusUpdater.StartProcess(Me, GetMappingTemplatesConst, Nothing)
        ' The value starts at 0. When MapToRunningUser is set, or when a template name is stored
        ' but not found, cboUserMapping gets index 0, which is its first loaded entry because that
        ' combo has no placeholder.
        Dim selectIndex As Integer
        Try
            ' User mapping is a three-way choice: map to the running user, use a stored user
            ' template, or use an explicit user name typed into UserTextBox.
            If (_taskSettings.Lookup.MapToRunningUser = True) Then
                Me.MapCurrentUserRadioButton.Checked = True
            Else
                If (Not String.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName)) Then
                    ' A stored template name that no longer exists gives -1. For example, a task
                    ' that names a deleted template falls back to index 0 and leaves every user
                    ' radio button unchecked.
                    selectIndex = Me.cboUserMapping.FindStringExact(_taskSettings.Lookup.UserTemplateName)
                    If selectIndex = -1 Then
                        selectIndex = 0
                    Else
                        ' A found template selects the Yes option and enables the template panel,
                        ' and it locks the free-text name field.
                        YesToUserOption.Checked = True
                        UserTextBox.Enabled = False
                        Me.UserPanel.Enabled = True
                    End If
                Else
                    NoToUserOption.Checked = True
                    If String.IsNullOrEmpty(_taskSettings.Lookup.MappedUserName) Then
                        ' With no saved name, the box is pre-filled with the current Windows
                        ' session as domain and user name joined by a backslash.
                        UserTextBox.Text = Environment.UserDomainName & "\" & Environment.UserName
                    Else
                        UserTextBox.Text = _taskSettings.Lookup.MappedUserName
                    End If
                End If
            End If

            ' The user combo selection is applied once, after all three branches, using whichever
            ' index they left.
            Me.cboUserMapping.SelectedIndex = selectIndex

            ' Domain mapping follows the pattern also used for permissions. An empty or unknown
            ' name selects the placeholder at index 0, and only a found name turns on the Yes
            ' option and the domain panel.
            If String.IsNullOrEmpty(_taskSettings.Lookup.DomainTemplateName) Then
                selectIndex = 0
            Else
                selectIndex = Me.cboDomainMapping.FindStringExact(_taskSettings.Lookup.DomainTemplateName)
                If selectIndex = -1 Then
                    selectIndex = 0
                Else
                    YesToDomainOption.Checked = True
                    DomainOption.Enabled = True
                End If
            End If
            Me.cboDomainMapping.SelectedIndex = selectIndex

            ' Column mapping has three cases. There may be no stored template with
            ' IsColumnMappingYes set, which selects the ColumnMappingValue default. There may be
            ' no stored template with the flag clear, which searches for the stored name itself.
            ' Or there may be a stored template, which is searched for by name.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate) Then
                If _taskSettings.IsColumnMappingYes = True Then
                    ' This case proposes the ColumnMappingValue default template. If FillTemplate
                    ' could not add that template, the page falls back to the placeholder with the
                    ' No option checked.
                    selectIndex = Me.columnMappingCombo.FindStringExact(ColumnMappingValue)
                    ' The internal-versus-display-name choice is turned off here, because the
                    ' default template does not use it.
                    MapUsingPanel.Enabled = False
                    If selectIndex = -1 Then
                        selectIndex = 0
                        NoToColumnOption.Checked = True
                    Else
                        YesToColumnOption.Checked = True
                        ColumnPanel.Enabled = True
                    End If
                Else
                    selectIndex = Me.columnMappingCombo.FindStringExact(_taskSettings.Lookup.ColumnMappingTemplate)
                    MapUsingPanel.Enabled = False
                    If selectIndex = -1 Then
                        selectIndex = 0
                        NoToColumnOption.Checked = True
                    Else
                        YesToColumnOption.Checked = True
                        ColumnPanel.Enabled = True
                    End If
                End If
            Else
                selectIndex = Me.columnMappingCombo.FindStringExact(_taskSettings.Lookup.ColumnMappingTemplate)
                ' The name-choice panel is enabled only for custom templates. Both built-in
                ' defaults (ColumnMappingValue and ColumnMappingValueLookup) disable it, matching
                ' columnMappingCombo_SelectedIndexChanged_1.
                If (String.Equals(ColumnMappingValue, _taskSettings.Lookup.ColumnMappingTemplate, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(ColumnMappingValueLookup, _taskSettings.Lookup.ColumnMappingTemplate, StringComparison.InvariantCultureIgnoreCase)) Then
                    MapUsingPanel.Enabled = False
                Else
                    MapUsingPanel.Enabled = True
                End If
                ' A stored column template that is missing from the folder leaves the placeholder
                ' selected and checks neither column radio button.
                If selectIndex = -1 Then
                    selectIndex = 0
                Else
                    YesToColumnOption.Checked = True
                    ColumnPanel.Enabled = True
                End If
            End If
            ' Changing SelectedIndex also raises columnMappingCombo_SelectedIndexChanged_1 when
            ' the index actually changes, so the panel state then follows the selected text.
            Me.columnMappingCombo.SelectedIndex = selectIndex
            ' This radio pair is restored even when MapUsingPanel is disabled. Save ignores it in
            ' that state.
            If (_taskSettings.Lookup.UseInternalNameForMapping = True) Then
                optInternalName.Checked = True
            Else
                optDisplayName.Checked = True
            End If
            ' Label5 is visible only while the list-creation placeholder is selected, which is the
            ' same rule that listCreationCombo_SelectedIndexChanged applies later. A name that
            ' resolves to index 0 is treated as no template.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ListCreationOptionTemplateName) Then
                selectIndex = 0
                Label5.Visible = True
            Else
                selectIndex = Me.listCreationCombo.FindStringExact(_taskSettings.Lookup.ListCreationOptionTemplateName)
                If (selectIndex = -1) Then
                    selectIndex = 0
                End If
                If selectIndex = 0 Then
                    Label5.Visible = True
                Else
                    Label5.Visible = False
                    SiteAndListOption.Enabled = True
                    YesToSiteAndListOption.Checked = True
                End If
            End If
            Me.listCreationCombo.SelectedIndex = selectIndex

            ' Permission mapping follows the domain pattern: empty or unknown selects the
            ' placeholder, and a found name turns on the Yes option and its panel.
            If String.IsNullOrEmpty(_taskSettings.Lookup.PermissionMappingTemplate) Then
                selectIndex = 0
            Else
                selectIndex = Me.permissionMappingCombo.FindStringExact(_taskSettings.Lookup.PermissionMappingTemplate)
                If selectIndex = -1 Then
                    selectIndex = 0
                Else
                    YesToPermissionOption.Checked = True
                    PermissionOption.Enabled = True
                End If
            End If
            Me.permissionMappingCombo.SelectedIndex = selectIndex

        Catch ex As Exception
            ' Any failure is logged and the remaining restore steps are skipped. The Finally block
            ' still runs the base Load, so the view finishes loading with whatever state was set
            ' up to that point.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("", LoadErrMsgConst, ex.Message)
        Finally
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Validates the View
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Validate() As Boolean
        ' Trim makes a name made only of spaces count as empty, but only when the explicit-user
        ' option is chosen.
        If NoToUserOption.Checked = True AndAlso String.IsNullOrEmpty(UserTextBox.Text.Trim()) Then
            MessageBox.Show(VerifyUserName, WarningMsgBoxCaptionConst, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        ElseIf YesToUserOption.Checked = True AndAlso String.Equals(cboUserMapping.SelectedItem.ToString(), NoTemplateSelectedConst, StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(NoTemplateselectUser, WarningMsgBoxCaptionConst, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            ' The running-user option always passes. A successful validation marks the view as
            ' changed.
            IsDirty = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' Saves the information from the View
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Save()
        ' The selected column template text is read first. Index 0 is the ChooseTemplateNameConst
        ' placeholder, so the name is only used for other indexes.
        Dim templateName As String = columnMappingCombo.SelectedItem.ToString()
        Dim selectIndex As Integer
        Try
            ' mapping.
            selectIndex = columnMappingCombo.SelectedIndex
            ' Choosing the placeholder clears both the template name and IsColumnMappingYes, so
            ' the next Load does not propose the default template again.
            If selectIndex = 0 Then
                _taskSettings.Lookup.ColumnMappingTemplate = ""
                _taskSettings.IsColumnMappingYes = False
            Else
             ' Any real template name is stored as shown in the combo, without its file extension.
             ' IsColumnMappingYes is left as it was.
             _taskSettings.Lookup.ColumnMappingTemplate = templateName
            End If
            ' The template name is cleared up front so that only the template-mapping branch below
            ' can set it again.
            _taskSettings.Lookup.UserTemplateName = ""
            _taskSettings.Lookup.MappingOption = MappingOptions.ColumnMapping
            ' The default is False. The radio buttons decide only when MapUsingPanel is enabled,
            ' which means a custom column template is selected. The two built-in defaults always
            ' save False.
            _taskSettings.Lookup.UseInternalNameForMapping = False
            If MapUsingPanel.Enabled = True Then
                If (optInternalName.Checked = True) Then
                    _taskSettings.Lookup.UseInternalNameForMapping = True
                Else
                    _taskSettings.Lookup.UseInternalNameForMapping = False
                End If
            End If
            ' user mapping.
            If (MapCurrentUserRadioButton.Checked = True) Then
                ' The running-user choice keeps the cleared template name and leaves
                ' MappedUserName untouched.
                _taskSettings.Lookup.MapToRunningUser = True
            ElseIf (YesToUserOption.Checked = True) Then
                _taskSettings.Lookup.MapToRunningUser = False
                selectIndex = cboUserMapping.SelectedIndex()
                ' Items holds Objects. The selected entry is the file name without its extension,
                ' and it is converted to String on assignment.
                _taskSettings.Lookup.UserTemplateName = cboUserMapping.Items(selectIndex)
                _taskSettings.Lookup.MappedUserName = ""
            Else
                _taskSettings.Lookup.MapToRunningUser = False
                _taskSettings.Lookup.UserTemplateName = ""
                ' The typed name is stored as entered. Validate trimmed it only for its emptiness
                ' check.
                _taskSettings.Lookup.MappedUserName = UserTextBox.Text
            End If

            ' Domain option
            selectIndex = cboDomainMapping.SelectedIndex
            ' Index 0 is the placeholder, which FillMappingTemplates always adds first, so it maps
            ' to an empty template name. Any other index stores the displayed name.
            If selectIndex = 0 Then
                _taskSettings.Lookup.DomainTemplateName = ""
            Else
                _taskSettings.Lookup.DomainTemplateName = cboDomainMapping.Items(selectIndex)
            End If

            ' ListCreation option
            selectIndex = listCreationCombo.SelectedIndex
            ' The list-creation choice uses the same rule: placeholder means empty, otherwise the
            ' displayed name.
            If selectIndex = 0 Then
                _taskSettings.Lookup.ListCreationOptionTemplateName = ""
            Else
                _taskSettings.Lookup.ListCreationOptionTemplateName = listCreationCombo.Items(selectIndex)
            End If

            ' Permission Mapping
            selectIndex = Me.permissionMappingCombo.SelectedIndex
            ' The permission-mapping choice uses the same rule: placeholder means empty, otherwise
            ' the displayed name.
            If selectIndex = 0 Then
                _taskSettings.Lookup.PermissionMappingTemplate = ""
            Else
                _taskSettings.Lookup.PermissionMappingTemplate = Me.permissionMappingCombo.Items(selectIndex)
            End If

        Catch ex As Exception
            ' A failure part way through leaves the earlier fields already written. The Finally
            ' block still marks the navigator dirty and runs the base Save.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DefiningOptions, SaveErrMsgConst, ex.Message)
        Finally
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region "Methods used to fill up values in Combobox"

    ''' <summary>
    ''' WithEvents connects ProcessStart to the handler below. Both Load and the template-manager
    ''' button drive the combo filling through this object.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' The handler dispatches on the process name, so each StartProcess call runs exactly one
        ' of the two fill routines. An unknown name does nothing.
        Select Case e.ProcessName
            Case GetMappingTemplatesConst
                Me.FillTemplate()
            Case ManageTemplatesConst
                Me.FillMappingTemplates()
        End Select
    End Sub

    ''' <summary>
    ''' Fills up the Column Mapping templates in the Combobox and creates the default templates.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillTemplate()
        Try
            ' FillTemplate rebuilds the column combo from disk, makes sure the ColumnMappingValue
            ' default exists, always rebuilds the ColumnMappingValueLookup template, and then
            ' makes sure a default permission template exists.
            processStatusUpdater.OnProcessStatusUpdate(NoTemplateLoad)

            'Fill up the Column Mapping in the comboBox
            processStatusUpdater.MarqueeStyle = True
            ' The column combo is cleared and rebuilt with the placeholder at index 0 only when
            ' the folder exists. Otherwise it keeps whatever entries it already had.
            If Directory.Exists(TaskManagerBase.ColumnMappingFolderPath) Then
                Dim ColumnTempNames As String() = Directory.GetFiles(TaskManagerBase.ColumnMappingFolderPath)
                columnMappingCombo.Items.Clear()
                columnMappingCombo.Items.Add(ChooseTemplateNameConst)
                If ColumnTempNames.Length > 0 Then
                    For Each file As String In ColumnTempNames
                        Dim fInfo As New FileInfo(file)
                        Dim name As String = fInfo.Name
                        ' Replace removes each extension string wherever it occurs in the name,
                        ' not only at the end. Both the settings extension and TempExtenForMapping
                        ' are stripped before display.
                        name = name.Replace(SettingsFileExtentionConst, "") 'removing the Extension from File Name
                        name = name.Replace(TempExtenForMapping, "")
                        columnMappingCombo.Items.Add(name)
                    Next
                    ' If the default template file is not in the folder, FindStringExact returns
                    ' -1 and the selection is cleared until the block below adds the template.
                    columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact(ColumnMappingValue)
                End If
            End If

            'If Directory is not there or Column Mapping Value is not there then 
            If Directory.Exists(TaskManagerBase.ColumnMappingFolderPath) <> True Or Not columnMappingCombo.Items.Contains(ColumnMappingValue) Then
                Try
                    If columnMappingCombo.Items.Contains(ColumnMappingValue) = False Then
                        ' The default template sets each metadata field to a specific value
                        ' (today's date, the current date, the user's credential, the system, the
                        ' document content type and a fixed check-in comment), with ParticularUser
                        ' as the alternate in every case.
                        _mappingSettings = MappingSettings.CreateInstance(ColumnMappingValue, False) 'Creating Importsettings
                        _mappingSettings.MetadataSettings.ImportFileCreatedDate = True
                        _mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.SpecificDate
                        _mappingSettings.MetadataSettings.FileCreatedDate = TodayConst
                        _mappingSettings.MetadataSettings.AlternateFileCreatedDate = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFileModifiedDate = True
                        _mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.SpecificDate
                        _mappingSettings.MetadataSettings.FileModifiedDate = CurrentDate
                        _mappingSettings.MetadataSettings.AlternateFileModifiedDate = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFolderCreatedDate = True
                        _mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.SpecificDate
                        _mappingSettings.MetadataSettings.FolderCreatedDate = TodayConst
                        _mappingSettings.MetadataSettings.AlternateFolderCreatedDate = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFolderModifiedDate = True
                        _mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.SpecificDate
                        _mappingSettings.MetadataSettings.FolderModifiedDate = CurrentDate
                        _mappingSettings.MetadataSettings.AlternateFolderModifiedDate = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFileCreatedBy = True
                        _mappingSettings.MetadataSettings.FileCreatedBy = MyCredentialConst
                        _mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.SpecificUser
                        _mappingSettings.MetadataSettings.AlternateFileCreatedBy = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFolderCreatedBy = True
                        _mappingSettings.MetadataSettings.FolderCreatedBy = MyCredentialConst
                        _mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.SpecificUser
                        _mappingSettings.MetadataSettings.AlternateFolderCreatedBy = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFileModifiedBy = True
                        _mappingSettings.MetadataSettings.FileModifiedBy = TheSystem
                        _mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.SpecificUser
                        _mappingSettings.MetadataSettings.AlternateFileModifiedBy = ParticularUser

                        _mappingSettings.MetadataSettings.ImportFolderModifiedBy = True
                        _mappingSettings.MetadataSettings.FolderModifiedBy = TheSystem
                        _mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.SpecificUser
                        _mappingSettings.MetadataSettings.AlternateFolderModifiedBy = ParticularUser

                        _mappingSettings.MetadataSettings.FileContentType = DocumentConst
                        _mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.SpecificContentType
                        _mappingSettings.MetadataSettings.AlternateFileContentType = ParticularUser

                        _mappingSettings.MetadataSettings.FolderContentType = DocumentConst
                        _mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.SpecificContentType
                        _mappingSettings.MetadataSettings.AlternateFolderContentType = ParticularUser

                        _mappingSettings.MetadataSettings.CheckInComments = MigratedbyXplica
                        _mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.SpecificComment
                        _mappingSettings.MetadataSettings.AlternateCheckInComments = ParticularUser

                        _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = InitialDate
                        _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.SpecificDate
                        _mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
                        _mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = ParticularUser

                        ' The template is persisted first and only then listed in the combo, so an
                        ' exception in Save leaves it out of the list and only logs the error.
                        _mappingSettings.Save()

                        columnMappingCombo.Items.Add(ColumnMappingValue)
                    End If
                    ' Selects the default whether it was just created or was already present.
                    columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact(ColumnMappingValue)

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(InValidFolderConst, ErrorWhileCreationConst, ex.Message)
                End Try
            End If

            Try
                ' Remove and recreate the lookup column mapping template.
                If columnMappingCombo.Items.Contains(ColumnMappingValueLookup) Then
                    columnMappingCombo.Items.Remove(ColumnMappingValueLookup)
                End If

                _mappingSettings = MappingSettings.CreateInstance(ColumnMappingValueLookup, False) 'Creating Importsettings
                _mappingSettings.MetadataSettings.ImportFileCreatedDate = True
                _mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.SpecificDate
                _mappingSettings.MetadataSettings.FileCreatedDate = TodayConst
                _mappingSettings.MetadataSettings.AlternateFileCreatedDate = ParticularUser

                ' Unlike the ColumnMappingValue default, this template does not import the file
                ' modified date (option None). The file modified-by field below gets the same
                ' treatment, and all other fields match the default.
                _mappingSettings.MetadataSettings.ImportFileModifiedDate = False
                _mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.None
                _mappingSettings.MetadataSettings.FileModifiedDate = CurrentDate
                _mappingSettings.MetadataSettings.AlternateFileModifiedDate = ParticularUser

                _mappingSettings.MetadataSettings.ImportFolderCreatedDate = True
                _mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.SpecificDate
                _mappingSettings.MetadataSettings.FolderCreatedDate = TodayConst
                _mappingSettings.MetadataSettings.AlternateFolderCreatedDate = ParticularUser

                _mappingSettings.MetadataSettings.ImportFolderModifiedDate = True
                _mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.SpecificDate
                _mappingSettings.MetadataSettings.FolderModifiedDate = CurrentDate
                _mappingSettings.MetadataSettings.AlternateFolderModifiedDate = ParticularUser

                _mappingSettings.MetadataSettings.ImportFileCreatedBy = True
                _mappingSettings.MetadataSettings.FileCreatedBy = MyCredentialConst
                _mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.SpecificUser
                _mappingSettings.MetadataSettings.AlternateFileCreatedBy = ParticularUser

                _mappingSettings.MetadataSettings.ImportFolderCreatedBy = True
                _mappingSettings.MetadataSettings.FolderCreatedBy = MyCredentialConst
                _mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.SpecificUser
                _mappingSettings.MetadataSettings.AlternateFolderCreatedBy = ParticularUser

                _mappingSettings.MetadataSettings.ImportFileModifiedBy = False
                _mappingSettings.MetadataSettings.FileModifiedBy = TheSystem
                _mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.None
                _mappingSettings.MetadataSettings.AlternateFileModifiedBy = ParticularUser

                _mappingSettings.MetadataSettings.ImportFolderModifiedBy = True
                _mappingSettings.MetadataSettings.FolderModifiedBy = TheSystem
                _mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.SpecificUser
                _mappingSettings.MetadataSettings.AlternateFolderModifiedBy = ParticularUser

                _mappingSettings.MetadataSettings.FileContentType = DocumentConst
                _mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.SpecificContentType
                _mappingSettings.MetadataSettings.AlternateFileContentType = ParticularUser

                _mappingSettings.MetadataSettings.FolderContentType = DocumentConst
                _mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.SpecificContentType
                _mappingSettings.MetadataSettings.AlternateFolderContentType = ParticularUser

                _mappingSettings.MetadataSettings.CheckInComments = MigratedbyXplica
                _mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.SpecificComment
                _mappingSettings.MetadataSettings.AlternateCheckInComments = ParticularUser

                _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = InitialDate
                _mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.SpecificDate
                _mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
                _mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = ParticularUser

                _mappingSettings.Save()

                columnMappingCombo.Items.Add(ColumnMappingValueLookup)
            Catch ex As Exception
                ' This log call passes the template name as well as the message, unlike the other
                ' error handlers here.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(InValidFolderConst, ErrorWhileCreationConst, New Object() {DefaultTemplateName, ex.Message})
            End Try

            ' This needs permissionMappingCombo to have been filled already, which
            ' FillMappingTemplates does during the ManageTemplatesConst process. Otherwise the
            ' default would be created and added again.
            If Directory.Exists(TaskManagerBase.PermissionMappingFolderPath) <> True Or Not permissionMappingCombo.Items.Contains(ColumnMappingValue) Then
                If Not permissionMappingCombo.Items.Contains(ColumnMappingValue) Then
                    ' The default permission template maps four groups to permission levels: a
                    ' read-only group, administrators, a team-members group, and team members with
                    ' edit rights.
                    _usermappingSettings = UserMappingSettings.CreateInstance(ColumnMappingValue, False, False, True, False) 'Creating Importsettings
                    _usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(ReadOnlyGroupConst, ReadOnlyConst))
                    _usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(AdministratorsConst, AdministratorsPermissionConst))
                    _usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(MembersofTeamGroupConst, MembersofTeamPermissionConst))
                    _usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(MembersofTeam, EditConst))

                    ' The template is saved before it is added to the combo and selected, so a
                    ' save failure leaves it unlisted and the outer handler logs it.
                    _usermappingSettings.Save(False, False, True)
                    permissionMappingCombo.Items.Add(ColumnMappingValue)
                End If
                permissionMappingCombo.SelectedIndex = permissionMappingCombo.FindStringExact(ColumnMappingValue)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(InValidFolderConst, ErrMsg, ex.Message)
        Finally
            ' The marquee is always switched off, even when a step failed.
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Fills up the Domain and User Templates in the Combox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillMappingTemplates()
        Try
            processStatusUpdater.OnProcessStatusUpdate(NoTemplateLoad)
            processStatusUpdater.MarqueeStyle = True

            ' The domain, list-creation and permission combos get the ChooseTemplateNameConst
            ' placeholder at index 0, which Save treats as no template. The user combo gets none,
            ' so its index 0 is a real template or NoTemplateSelectedConst.
            Me.cboDomainMapping.Items.Clear()
            Me.cboDomainMapping.Items.Add(ChooseTemplateNameConst)

            Me.cboUserMapping.Items.Clear()

            Me.listCreationCombo.Items.Clear()
            Me.listCreationCombo.Items.Add(ChooseTemplateNameConst)

            Me.permissionMappingCombo.Items.Clear()
            Me.permissionMappingCombo.Items.Add(ChooseTemplateNameConst)

            Dim DomainTempNames As String()
            Dim UserTempNames As String()
            Dim PermissionTempNames As String()
            Dim ListCreationOptionNames As String()

            'fill up the domain mapping in the comboBox
            If Directory.Exists(TaskManagerBase.DomainMappingFolderPath) Then
                DomainTempNames = Directory.GetFiles(TaskManagerBase.DomainMappingFolderPath)
                If DomainTempNames.Length > 0 Then
                    For Each file As String In DomainTempNames
                        Dim fInfo As New FileInfo(file)
                        Dim name As String = fInfo.Name
                        ' Domain and user names strip the settings extension with Replace. The
                        ' permission and list-creation names use GetFileNameWithoutExtension,
                        ' which removes only the last extension, so a file such as a.b.ext shows
                        ' as a.b.
                        name = name.Replace(SettingsFileExtentionConst, "") 'removing the Extension from File Name
                        cboDomainMapping.Items.Add(name)
                    Next
                End If
            End If

            'fill up the Permission Mapping in the comboBox
            If Directory.Exists(TaskManagerBase.PermissionMappingFolderPath) Then
                PermissionTempNames = Directory.GetFiles(TaskManagerBase.PermissionMappingFolderPath)
                If PermissionTempNames.Length > 0 Then
                    For Each file As String In PermissionTempNames
                        Dim finfo As New FileInfo(file)
                        Dim name As String = System.IO.Path.GetFileNameWithoutExtension(finfo.Name)
                        permissionMappingCombo.Items.Add(name)
                    Next
                End If
            End If

            'fill up the ListCreationOption in the comboBox
            If Directory.Exists(TaskManagerBase.ListCreationOptionFolderPath) Then
                ListCreationOptionNames = Directory.GetFiles(TaskManagerBase.ListCreationOptionFolderPath)
                If ListCreationOptionNames.Length > 0 Then
                    For Each file As String In ListCreationOptionNames
                        Dim finfo As New FileInfo(file)
                        Dim name As String = System.IO.Path.GetFileNameWithoutExtension(finfo.Name)
                        listCreationCombo.Items.Add(name)
                    Next
                End If
            End If

            'fill up the user mapping in the comboBox
            If Directory.Exists(TaskManagerBase.UserMappingFolderpath) Then
                UserTempNames = Directory.GetFiles(TaskManagerBase.UserMappingFolderpath)
                If UserTempNames.Length > 0 Then
                    For Each file As String In UserTempNames
                        Dim fInfo As New FileInfo(file)
                        Dim name As String = fInfo.Name
                        name = name.Replace(SettingsFileExtentionConst, "") 'removing the Extension from File Name
                        cboUserMapping.Items.Add(name)
                    Next
                Else
                    ' When the user folder holds no files, NoTemplateSelectedConst becomes the
                    ' only entry, so the combo is never empty and Validate can detect that nothing
                    ' real is available.
                    cboUserMapping.Items.Add(NoTemplateSelectedConst)
                End If
            Else
                ' A missing user folder is handled the same way as an empty one.
                cboUserMapping.Items.Add(NoTemplateSelectedConst)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(InValidFolderConst, ErrorWhileCreationConst, ex.Message)
        Finally
            ' Every combo is reset to its first entry so that Load and the button handler start
            ' from a known selection before applying their own lookups.
            cboDomainMapping.SelectedIndex = 0
            cboUserMapping.SelectedIndex = 0
            listCreationCombo.SelectedIndex = 0
            permissionMappingCombo.SelectedIndex = 0
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub ManageTemplateButton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadTemplateButton.Click, LoadUserButton.Click, LoadPermissionButton.Click, LoadDomainButton.Click, LoadColumButton.Click, ManageTemplateButton.Click
        ' The current texts are captured before the refill, because refilling clears every combo
        ' and loses the selection.
        Dim selectedtemp As String = Me.cboUserMapping.Text
        Dim selectedDomain As String = Me.cboDomainMapping.Text
        Dim smallBox As String = Me.columnMappingCombo.Text
        Dim listCreation As String = Me.listCreationCombo.Text
        Dim permission As String = permissionMappingCombo.Text
        ' The value stays 0 when the generic ManageTemplateButton is clicked. Each Load button
        ' instead passes the template category that matches its combo.
        Dim setType As Object = 0
        If String.Equals(CType(sender, Button).Name, LoadColumButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            setType = TaskWizardEnumLatest.SmallBoxMapping
        ElseIf String.Equals(CType(sender, Button).Name, LoadDomainButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            setType = TaskWizardEnumLatest.DomainMapping
        ElseIf String.Equals(CType(sender, Button).Name, LoadUserButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            setType = TaskWizardEnumLatest.UserMapping
        ElseIf String.Equals(CType(sender, Button).Name, LoadPermissionButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            setType = TaskWizardEnumLatest.PermissionMapping
        ElseIf String.Equals(CType(sender, Button).Name, LoadTemplateButton.Name, StringComparison.InvariantCultureIgnoreCase) Then
            setType = TaskWizardEnumLatest.ListCreationOptions
        End If

        ' The parent form must be a LibraryTaskWizard, or this cast throws. The template manager
        ' is launched before the lists are refilled, so templates added or deleted there show up
        ' afterwards.
        CType(ParentForm, LibraryTaskWizard).WizardBaseObject.TemplateMgr.Launch(1, setType, String.Empty)

        ' The combos are refilled in the same order as Load, so the default column and permission
        ' templates are recreated if they were removed in the manager.
        processStatusUpdater.StartProcess(Me, ManageTemplatesConst, Nothing)
        processStatusUpdater.StartProcess(Me, GetMappingTemplatesConst, Nothing)

        ' Each selection is restored by its previous text. For example, a template that was
        ' deleted or renamed in the manager is not found (-1), and the combo falls back to index
        ' 0.
        Me.columnMappingCombo.SelectedIndex = Me.columnMappingCombo.FindStringExact(smallBox)
        If columnMappingCombo.SelectedIndex = -1 Then
            columnMappingCombo.SelectedIndex = 0
        End If
        Me.cboUserMapping.SelectedIndex = Me.cboUserMapping.FindStringExact(selectedtemp)
        If cboUserMapping.SelectedIndex = -1 Then
            ' For the user combo, index 0 is its first template or NoTemplateSelectedConst,
            ' because that combo has no placeholder.
            cboUserMapping.SelectedIndex = 0
        End If
        Me.cboDomainMapping.SelectedIndex = Me.cboDomainMapping.FindStringExact(selectedDomain)
        If Me.cboDomainMapping.SelectedIndex = -1 Then
            cboDomainMapping.SelectedIndex = 0
        End If

        Me.permissionMappingCombo.SelectedIndex = Me.permissionMappingCombo.FindStringExact(permission)
        If permissionMappingCombo.SelectedIndex = -1 Then
            permissionMappingCombo.SelectedIndex = 0
        End If

        Me.listCreationCombo.SelectedIndex = Me.listCreationCombo.FindStringExact(listCreation)
        If listCreationCombo.SelectedIndex = -1 Then
            listCreationCombo.SelectedIndex = 0
        End If
    End Sub
#End Region

    Private Sub listCreationCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listCreationCombo.SelectedIndexChanged
        ' Label5 is shown only while the list-creation placeholder is selected, keeping it in step
        ' with the rule Load applies.
        If Me.listCreationCombo.SelectedIndex = 0 Then
            Me.Label5.Visible = True
        Else
            Me.Label5.Visible = False
        End If
    End Sub

    Private Sub columnMappingCombo_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnMappingCombo.SelectedIndexChanged
        ' The internal-versus-display-name panel is disabled whenever one of the two built-in
        ' column templates is selected. The comparison ignores case. This also runs when Load,
        ' FillTemplate or the radio handler change the index in code.
        If (String.Equals(columnMappingCombo.Text, ColumnMappingValue, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(columnMappingCombo.Text, ColumnMappingValueLookup, StringComparison.InvariantCultureIgnoreCase)) Then
            MapUsingPanel.Enabled = False
        Else
            MapUsingPanel.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Scratch index shared by the radio handler when it looks up the placeholder entry.
    ''' </summary>
    Dim index As Integer

    ''' <summary>
    ''' One handler serves every radio button. Each block runs only when its own button raised the
    ''' event and is now checked, so the event from the partner button becoming unchecked changes
    ''' nothing.
    ''' </summary>
    Private Sub NoToDomainOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoToDomainOption.CheckedChanged, MapCurrentUserRadioButton.CheckedChanged, YesToUserOption.CheckedChanged, NoToUserOption.CheckedChanged, YesToDomainOption.CheckedChanged, YesToColumnOption.CheckedChanged, NoToColumnOption.CheckedChanged, YesToSiteAndListOption.CheckedChanged, NoToSiteAndListOption.CheckedChanged, YesToPermissionOption.CheckedChanged, NoToPermissionOption.CheckedChanged
        Try
            If sender Is Me.YesToDomainOption And Me.YesToDomainOption.Checked = True Then
                Me.DomainOption.Enabled = True
            End If
            If sender Is Me.NoToDomainOption And Me.NoToDomainOption.Checked = True Then
                ' Choosing No resets the combo to the ChooseTemplateNameConst placeholder, so Save
                ' stores an empty template name. The Items.Count check keeps the combo from being
                ' indexed before it has been filled.
                index = Me.cboDomainMapping.FindStringExact(ChooseTemplateNameConst)
                If (Me.cboDomainMapping.Items.Count > 0) Then
                    Me.cboDomainMapping.SelectedIndex = index
                End If
                Me.DomainOption.Enabled = False
            End If
            ' The three user options toggle two controls. An explicit name enables only the text
            ' box, a template enables only the template panel, and the running user disables both.
            If sender Is Me.NoToUserOption And Me.NoToUserOption.Checked = True Then
                UserPanel.Enabled = False
                UserTextBox.Enabled = True
            End If
            If sender Is Me.YesToUserOption And Me.YesToUserOption.Checked = True Then
                UserPanel.Enabled = True
                UserTextBox.Enabled = False
            End If
            If sender Is Me.MapCurrentUserRadioButton And Me.MapCurrentUserRadioButton.Checked = True Then
                UserPanel.Enabled = False
                UserTextBox.Enabled = False
            End If
            If sender Is Me.NoToPermissionOption And Me.NoToPermissionOption.Checked = True Then
                index = Me.permissionMappingCombo.FindStringExact(ChooseTemplateNameConst)
                If (Me.permissionMappingCombo.Items.Count > 0) Then
                    Me.permissionMappingCombo.SelectedIndex = index
                End If
                Me.PermissionOption.Enabled = False
            End If
            If sender Is Me.YesToPermissionOption And Me.YesToPermissionOption.Checked = True Then
                Me.PermissionOption.Enabled = True
            End If
            ' Choosing No for column mapping also disables the name-choice panel and resets the
            ' combo to the placeholder, which Save turns into an empty template with
            ' IsColumnMappingYes cleared.
            If sender Is NoToColumnOption And NoToColumnOption.Checked = True Then
                index = Me.columnMappingCombo.FindStringExact(ChooseTemplateNameConst)
                MapUsingPanel.Enabled = False
                If (Me.columnMappingCombo.Items.Count > 0) Then
                    Me.columnMappingCombo.SelectedIndex = index
                End If
                ColumnPanel.Enabled = False
            End If
            If sender Is YesToColumnOption And YesToColumnOption.Checked Then
                ColumnPanel.Enabled = True
            End If
            ' Choosing No for list creation resets that combo to its placeholder, which also makes
            ' Label5 visible through the combo's change handler.
            If sender Is Me.NoToSiteAndListOption And Me.NoToSiteAndListOption.Checked = True Then
                index = Me.listCreationCombo.FindStringExact(ChooseTemplateNameConst)
                If (Me.listCreationCombo.Items.Count > 0) Then
                    Me.listCreationCombo.SelectedIndex = index
                End If
                Me.SiteAndListOption.Enabled = False
            End If
            If sender Is Me.YesToSiteAndListOption And Me.YesToSiteAndListOption.Checked = True Then
                Me.SiteAndListOption.Enabled = True
            End If
            ' Any radio change marks the view as changed, including the changes Load makes in code
            ' when it restores the saved options.
            IsDirty = True
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
