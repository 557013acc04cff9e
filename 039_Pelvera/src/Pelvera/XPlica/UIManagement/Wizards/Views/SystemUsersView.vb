' Wizard page where the user picks named templates for user mapping, domain mapping, column
' mapping, list creation, permission mapping and column creation, and stores those choices in the
' task's lookup settings. Load asks the status updater to start two processes, "Refresh Settings"
' and then "Apply Template Info". The ProcessStart handler answers them by filling the combo boxes
' from the template folders, and by writing default column and permission templates when they are
' missing. Load then selects the entries named in the saved settings, and Save writes the
' selections back. In five of the combos, item 0 is the "Default Metadata Settings" entry, and
' Save turns it into an empty string. The template-manager button repeats the refresh and then
' reselects the earlier choices by name.
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement.Wizards

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' Wizard step for template selection. Its transition properties always allow Cancel, never
''' validate on Back, and take Next, Back and Finish from the navigator's neighbouring view names.
''' </summary>
Public Class SystemUsersView
    Inherits FormView
    Implements IWizardViewTransition

#Region " Global  Variables "

    Dim _metadata As MetadataSettings

    ''' <summary>
    ''' Settings object supplied by the wizard. Load reads its Lookup values to preselect the
    ''' combos, and Save writes the user's choices back into the same Lookup.
    ''' </summary>
    Dim _taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Holds the most recently created column mapping settings. Each default template built in the
    ''' ProcessStart handler passes through this field before it is saved, and a selection change
    ''' re-creates it for the chosen name.
    ''' </summary>
    Dim _mappingSettings As MappingSettings
    ''' <summary>
    ''' Holds the default permission mapping template while the ProcessStart handler builds and
    ''' saves it.
    ''' </summary>
    Dim _usermappingSettings As UserMappingSettings
    ''' <summary>
    ''' Declared WithEvents so that ProcessStart events raised by StartProcess reach
    ''' processStatusUpdater_ProcessStart, where all the combo filling happens.
    ''' </summary>
    Dim WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    ''' <summary>
    ''' Load declares its own local index, which hides this field inside that method.
    ''' </summary>
    Dim index As Integer

#End Region

#Region " Constructor  & Destructor "
    ''' <summary>
    ''' Stores the settings before InitializeComponent runs. Nothing reads them until Load, so the
    ''' combos are still empty when the view is built.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)

        _taskSettings = settings

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Default Iwizard interface props "
    Public ReadOnly Property SupportsCancel() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            ' Cancel is offered on this page in every state.
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only on the last page, when the navigator has no next view name.
            ' This is exactly the opposite of SupportsNext, so exactly one of Next and Finish is
            ' available.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered whenever the navigator names a previous view, which means it is off
            ' only on the first page.
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back skips validation, although Validate accepts everything anyway.
            Return False
        End Get
    End Property

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Fills the combos and then restores the saved choices. For each combo, a saved name that is
    ''' empty or not found falls back to item 0. Errors are logged, and MyBase.Load still runs.
    ''' </summary>
    Public Overrides Sub Load()

        ' The order matters. "Refresh Settings" clears five combos and puts the default entry at
        ' index 0 in each. "Apply Template Info" rebuilds the column mapping list and may depend
        ' on the permission list that the refresh has already filled.
        processStatusUpdater.StartProcess(Me, "Refresh Settings", Nothing)
        processStatusUpdater.StartProcess(Me, "Apply Template Info", Nothing)

        Try

            ' Reused for each combo in turn. It always ends at a valid position, because -1 is
            ' mapped to 0.
            Dim index As Integer
            ' An empty stored name stands for the default entry at index 0, matching how Save
            ' stores index 0.
            If String.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName) Then
                index = 0
            Else
                ' FindStringExact matches the whole item text without regard to case. For example,
                ' a saved "corp" selects the item "Corp", while a name that is absent gives -1 and
                ' then 0.
                index = cboUserMapping.FindStringExact(_taskSettings.Lookup.UserTemplateName)
                If index = -1 Then
                    index = 0
                End If
            End If
            cboUserMapping.SelectedIndex = index

            If String.IsNullOrEmpty(_taskSettings.Lookup.DomainTemplateName) Then
                index = 0
            Else
                index = cboDomainMapping.FindStringExact(_taskSettings.Lookup.DomainTemplateName)
                If index = -1 Then
                    index = 0
                End If
            End If
            ' Setting SelectedIndex raises SelectedIndexChanged when the index actually changes,
            ' so combo handlers may run during Load.
            cboDomainMapping.SelectedIndex = index

            '--------------for selecting columnMapping-----------------
            If String.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate) Then

                ' With no saved column template, the default entry is located by name rather than
                ' assumed to be at 0. The column list is filled from the folder, so the default
                ' can sit anywhere in it.
                index = columnMappingCombo.FindStringExact("Default Metadata Settings")
                ' The internal/display-name choice applies only to custom column templates, so the
                ' panel is disabled for the default one.
                MapUsingPanel.Enabled = False
                If index = -1 Then index = 0
            Else
                index = columnMappingCombo.FindStringExact(_taskSettings.Lookup.ColumnMappingTemplate)
                ' Both built-in templates disable the name-choice panel, compared without regard
                ' to case. This is the same rule as columnMappingCombo_SelectedIndexChanged_1,
                ' which reapplies it when the selection changes.
                If String.Equals("Default Metadata Settings", _taskSettings.Lookup.ColumnMappingTemplate, StringComparison.InvariantCultureIgnoreCase) _
                 OrElse String.Equals("Default Permissions Settings", _taskSettings.Lookup.ColumnMappingTemplate, StringComparison.InvariantCultureIgnoreCase) Then
                    MapUsingPanel.Enabled = False
                Else
                    MapUsingPanel.Enabled = True
                End If
                If index = -1 Then
                    index = 0
                End If
            End If

            ' If the saved template was not found, index 0 is simply the first file listed in the
            ' column mapping folder, not necessarily a default template.
            columnMappingCombo.SelectedIndex = index

            ' Restores the radio choice even when the panel is disabled. Save ignores the radios
            ' in that case.
            If _taskSettings.Lookup.UseInternalNameForMapping Then
                optInternalName.Checked = True
            Else
                optDisplayName.Checked = True
            End If

            ' Label5 is shown only while the default list-creation entry (index 0) is selected.
            ' The same rule is applied in listCreationCombo_SelectedIndexChanged.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ListCreationOptionTemplateName) Then
                index = 0
                Label5.Visible = True
            Else
                index = listCreationCombo.FindStringExact(_taskSettings.Lookup.ListCreationOptionTemplateName)
                If index = -1 Then
                    index = 0
                End If
                ' A saved name that cannot be found falls back to 0 here, so the label is shown
                ' for that case too.
                If index = 0 Then
                    Label5.Visible = True
                Else
                    Label5.Visible = False
                End If
            End If
            listCreationCombo.SelectedIndex = index

            ' "Refresh Settings" puts "Default Metadata Settings" at index 0 of this list, so with
            ' no saved name this normally resolves to 0.
            If String.IsNullOrEmpty(_taskSettings.Lookup.PermissionMappingTemplate) Then
                index = permissionMappingCombo.FindStringExact("Default Metadata Settings")
                If index = -1 Then
                    index = 0
                End If
            Else
                index = permissionMappingCombo.FindStringExact(_taskSettings.Lookup.PermissionMappingTemplate)
                If index = -1 Then
                    index = 0
                End If
            End If
            permissionMappingCombo.SelectedIndex = index

            ' The column-creation combo follows the plain rule: empty or unknown name selects
            ' index 0.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ColumnCreationOptionTemplateName) Then
                index = 0
            Else
                index = cmbColumnCreationSettings.FindStringExact(_taskSettings.Lookup.ColumnCreationOptionTemplateName)
                If index = -1 Then
                    index = 0
                End If
            End If
            cmbColumnCreationSettings.SelectedIndex = index

        Catch ex As Exception
            ' A failure stops the remaining selections but is only logged. The Finally block still
            ' completes the base load.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Empty, "System User View", ex.Message)
        Finally
            MyBase.Load()
        End Try

    End Sub

    ''' <summary>
    ''' No checks are made on this page, so the wizard always proceeds to Save.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Copies the selections into the task's Lookup. For five combos, index 0 is stored as an empty
    ''' string, which Load maps back to index 0. The navigator is marked dirty whether or not the
    ''' copy succeeded.
    ''' </summary>
    Public Overrides Sub Save()

        ' This read requires a selected column mapping item. It sits before the Try, so an
        ' exception here reaches the caller, and the Finally block does not run.
        Dim selectedItem As String = columnMappingCombo.SelectedItem.ToString()

        Try

            ' The column template name is stored even when it is a built-in default, unlike the
            ' other combos, which store empty text for item 0.
            Me._taskSettings.Lookup.ColumnMappingTemplate = selectedItem
            Me._taskSettings.Lookup.MappingOption = MappingOptions.SharePointUsers
            ' Reset first, so that a disabled panel (a built-in template) always saves False
            ' whatever the radio buttons show.
            Me._taskSettings.Lookup.UseInternalNameForMapping = False

            ' The radio choice counts only for custom column templates, because only those enable
            ' the panel.
            If MapUsingPanel.Enabled Then

                If optInternalName.Checked Then
                    _taskSettings.Lookup.UseInternalNameForMapping = True
                Else
                    _taskSettings.Lookup.UseInternalNameForMapping = False
                End If
            End If

            ' Example round trip: choosing item 2, "Corp", stores "Corp", and a later Load finds
            ' "Corp" again at 2. Choosing item 0 stores an empty string.
            Dim i As Integer = cboUserMapping.SelectedIndex

            If i = 0 Then
                Me._taskSettings.Lookup.UserTemplateName = String.Empty
            Else
                Me._taskSettings.Lookup.UserTemplateName = CType(cboUserMapping.Items(i), String)
            End If

            i = cboDomainMapping.SelectedIndex

            If i = 0 Then
                Me._taskSettings.Lookup.DomainTemplateName = String.Empty
            Else
                Me._taskSettings.Lookup.DomainTemplateName = CType(Me.cboDomainMapping.Items(i), String)
            End If

            ' List creation, permission mapping and column creation below use the same index-0
            ' rule as the user and domain combos.
            i = Me.listCreationCombo.SelectedIndex

            If i = 0 Then
                Me._taskSettings.Lookup.ListCreationOptionTemplateName = String.Empty
            Else
                Me._taskSettings.Lookup.ListCreationOptionTemplateName = CType(Me.listCreationCombo.Items(i), String)
            End If

            i = Me.permissionMappingCombo.SelectedIndex

            If i = 0 Then
                Me._taskSettings.Lookup.PermissionMappingTemplate = String.Empty
            Else
                Me._taskSettings.Lookup.PermissionMappingTemplate = CType(Me.permissionMappingCombo.Items(i), String)
            End If

            i = Me.cmbColumnCreationSettings.SelectedIndex

            If i = 0 Then
                Me._taskSettings.Lookup.ColumnCreationOptionTemplateName = String.Empty
            Else
                Me._taskSettings.Lookup.ColumnCreationOptionTemplateName = CType(Me.cmbColumnCreationSettings.Items(i), String)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SystemUsersView", "Save", ex.Message)
        Finally
            ' Set in Finally, so the navigator treats the task as changed even when copying failed
            ' partway.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try

    End Sub

#End Region

#Region " Private functions "

    ''' <summary>
    ''' Does the actual work behind StartProcess, chosen by process name. Each branch turns the
    ''' marquee on while it runs and off in its Finally block. Other process names fall through and
    ''' do nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        Select Case e.ProcessName
            ' Rebuilds the column mapping list from its folder and makes sure both built-in column
            ' templates exist as saved files and as list items. It also makes sure the permission
            ' list has its default.
            Case "Apply Template Info"
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Refreshing Settings")
                    processStatusUpdater.MarqueeStyle = True
                    ' If the folder is missing, the list is left as it was and only the
                    ' default-creation steps below apply.
                    If System.IO.Directory.Exists(TaskManagerBase.ColumnMappingFolderPath) Then
                        Dim files As String() = System.IO.Directory.GetFiles(TaskManagerBase.ColumnMappingFolderPath)
                        columnMappingCombo.Items.Clear()
                        If files.Length > 0 Then
                            For Each file As String In files
                                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(file)
                                Dim fileName As String = fi.Name
                                ' Only the exact ".xml" and ".XML" spellings are removed. For
                                ' example, "Sales.XML" is listed as "Sales".
                                fileName = fileName.Replace(".xml", "")
                                fileName = fileName.Replace(".XML", "")
                                columnMappingCombo.Items.Add(fileName)
                            Next
                            ' Preselects the default template when the folder contains it.
                            ' Otherwise FindStringExact gives -1 and the selection is cleared.
                            columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact("Default Metadata Settings")
                        End If
                    End If
                    ' Or evaluates both tests. The block runs when the folder is missing or when
                    ' the listed files do not include the default metadata template.
                    If (Not System.IO.Directory.Exists(TaskManagerBase.ColumnMappingFolderPath)) Or (Not columnMappingCombo.Items.Contains("Default Metadata Settings")) Then

                        Try
                            ' When the folder is missing but the entry is already listed, no file
                            ' is written, and the code only reselects the entry.
                            If (Not columnMappingCombo.Items.Contains("Default Metadata Settings")) Then

                                Me._mappingSettings = MappingSettings.CreateInstance("Default Metadata Settings", False)

                                ' Default metadata template: every created and modified date for
                                ' files, folders and discussion boards is imported with the
                                ' ImportString option. Every created-by and modified-by user is
                                ' imported with LookupFromAD. Content types and check-in comments
                                ' always use their defaults, and each alternate value is set to
                                ' ResourceStrings.NullString.
                                Me._mappingSettings.MetadataSettings.ImportFileCreatedDate = True
                                Me._mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.ImportString
                                Me._mappingSettings.MetadataSettings.FileCreatedDate = ResourceStrings.ProcessedDateString
                                Me._mappingSettings.MetadataSettings.AlternateFileCreatedDate = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFileModifiedDate = True
                                Me._mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.ImportString
                                Me._mappingSettings.MetadataSettings.FileModifiedDate = ResourceStrings.ProcessedDateString
                                Me._mappingSettings.MetadataSettings.AlternateFileModifiedDate = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFolderCreatedDate = True
                                Me._mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.ImportString
                                Me._mappingSettings.MetadataSettings.FolderCreatedDate = ResourceStrings.ProcessedDateString
                                Me._mappingSettings.MetadataSettings.AlternateFolderCreatedDate = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFolderModifiedDate = True
                                Me._mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.ImportString
                                Me._mappingSettings.MetadataSettings.FolderModifiedDate = ResourceStrings.ProcessedDateString
                                Me._mappingSettings.MetadataSettings.AlternateFolderModifiedDate = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFileCreatedBy = True
                                Me._mappingSettings.MetadataSettings.FileCreatedBy = ResourceStrings.ProcessedUserString
                                Me._mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.LookupFromAD
                                Me._mappingSettings.MetadataSettings.AlternateFileCreatedBy = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFolderCreatedBy = True
                                Me._mappingSettings.MetadataSettings.FolderCreatedBy = ResourceStrings.ProcessedUserString
                                Me._mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.LookupFromAD
                                Me._mappingSettings.MetadataSettings.AlternateFolderCreatedBy = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFileModifiedBy = True
                                Me._mappingSettings.MetadataSettings.FileModifiedBy = ResourceStrings.ProcessedByUserString
                                Me._mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.LookupFromAD
                                Me._mappingSettings.MetadataSettings.AlternateFileModifiedBy = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.ImportFolderModifiedBy = True
                                Me._mappingSettings.MetadataSettings.FolderModifiedBy = ResourceStrings.ProcessedByUserString
                                Me._mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.LookupFromAD
                                Me._mappingSettings.MetadataSettings.AlternateFolderModifiedBy = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.FileContentType = ResourceStrings.DefaultContentTyp
                                Me._mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.AlwaysUseDefault
                                Me._mappingSettings.MetadataSettings.AlternateFileContentType = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.FolderContentType = ResourceStrings.DefaultContentTyp
                                Me._mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.AlwaysUseDefault
                                Me._mappingSettings.MetadataSettings.AlternateFolderContentType = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.CheckInComments = ResourceStrings.DefaultComments
                                Me._mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.AlwaysUseDefault
                                Me._mappingSettings.MetadataSettings.AlternateCheckInComments = ResourceStrings.NullString

                                Me._mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = ResourceStrings.DiscussionBoardLastUpdatedDate
                                Me._mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.ImportString
                                Me._mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
                                Me._mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = ResourceStrings.NullString

                                ' Persisted before the list entry is added, so the item appears
                                ' only when the file save did not throw.
                                Me._mappingSettings.Save()

                                columnMappingCombo.Items.Add("Default Metadata Settings")
                            End If
                            ' Selects the default whether it was just created or already present.
                            columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact("Default Metadata Settings")
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionSource, ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionMethod, ex.Message)
                        End Try
                    End If

                    ' The permissions column template is rebuilt and saved on every run. Any
                    ' existing list entry is removed first, so re-adding it at the end never
                    ' produces a duplicate.
                    Try
                        If (columnMappingCombo.Items.Contains("Default Permissions Settings")) Then
                            columnMappingCombo.Items.Remove("Default Permissions Settings")
                        End If
                        Me._mappingSettings = MappingSettings.CreateInstance("Default Permissions Settings", False)
                        Me._mappingSettings.MetadataSettings.ImportFileCreatedDate = True
                        Me._mappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.ImportString
                        Me._mappingSettings.MetadataSettings.FileCreatedDate = ResourceStrings.ProcessedDateString
                        Me._mappingSettings.MetadataSettings.AlternateFileCreatedDate = ResourceStrings.NullString

                        ' Differs from the metadata default only in the file modified date and
                        ' file modified-by fields, which are not imported and use the None
                        ' options. Folder fields and all others match the metadata default.
                        Me._mappingSettings.MetadataSettings.ImportFileModifiedDate = False
                        Me._mappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.None
                        Me._mappingSettings.MetadataSettings.FileModifiedDate = ResourceStrings.ProcessedDateString
                        Me._mappingSettings.MetadataSettings.AlternateFileModifiedDate = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.ImportFolderCreatedDate = True
                        Me._mappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.ImportString
                        Me._mappingSettings.MetadataSettings.FolderCreatedDate = ResourceStrings.ProcessedDateString
                        Me._mappingSettings.MetadataSettings.AlternateFolderCreatedDate = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.ImportFolderModifiedDate = True
                        Me._mappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.ImportString
                        Me._mappingSettings.MetadataSettings.FolderModifiedDate = ResourceStrings.ProcessedDateString
                        Me._mappingSettings.MetadataSettings.AlternateFolderModifiedDate = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.ImportFileCreatedBy = True
                        Me._mappingSettings.MetadataSettings.FileCreatedBy = ResourceStrings.ProcessedUserString
                        Me._mappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.LookupFromAD
                        Me._mappingSettings.MetadataSettings.AlternateFileCreatedBy = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.ImportFolderCreatedBy = True
                        Me._mappingSettings.MetadataSettings.FolderCreatedBy = ResourceStrings.ProcessedUserString
                        Me._mappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.LookupFromAD
                        Me._mappingSettings.MetadataSettings.AlternateFolderCreatedBy = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.ImportFileModifiedBy = False
                        Me._mappingSettings.MetadataSettings.FileModifiedBy = ResourceStrings.ProcessedByUserString
                        Me._mappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.None
                        Me._mappingSettings.MetadataSettings.AlternateFileModifiedBy = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.ImportFolderModifiedBy = True
                        Me._mappingSettings.MetadataSettings.FolderModifiedBy = ResourceStrings.ProcessedByUserString
                        Me._mappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.LookupFromAD
                        Me._mappingSettings.MetadataSettings.AlternateFolderModifiedBy = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.FileContentType = ResourceStrings.DefaultContentTyp
                        Me._mappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.AlwaysUseDefault
                        Me._mappingSettings.MetadataSettings.AlternateFileContentType = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.FolderContentType = ResourceStrings.DefaultContentTyp
                        Me._mappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.AlwaysUseDefault
                        Me._mappingSettings.MetadataSettings.AlternateFolderContentType = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.CheckInComments = ResourceStrings.DefaultComments
                        Me._mappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.AlwaysUseDefault
                        Me._mappingSettings.MetadataSettings.AlternateCheckInComments = ResourceStrings.NullString

                        Me._mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = ResourceStrings.DiscussionBoardLastUpdatedDate
                        Me._mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.ImportString
                        Me._mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
                        Me._mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = ResourceStrings.NullString

                        Me._mappingSettings.Save()
                        ' Added at the end of the list, so its position depends on how many files
                        ' the folder contained.
                        columnMappingCombo.Items.Add("Default Permissions Settings")

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionSource, ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionMethod, New Object() {ResourceStrings.TaskDefinitionWizardColumnMapperDefaultMetadataSettings, ex.Message})
                    End Try

                    ' After "Refresh Settings", this list already holds the default entry. The
                    ' inner creation step then does nothing, and only the reselection runs, and
                    ' only when the permission folder is missing.
                    If (Not System.IO.Directory.Exists(TaskManagerBase.PermissionMappingFolderPath)) Or (Not permissionMappingCombo.Items.Contains("Default Metadata Settings")) Then
                        If (Not permissionMappingCombo.Items.Contains("Default Metadata Settings")) Then
                            ' The default permission template maps four permission names to role
                            ' names taken from resources, then saves it with the flags shown.
                            Me._usermappingSettings = UserMappingSettings.CreateInstance("Default Metadata Settings", False, False, True, False)
                            Me._usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(ResourceStrings.SharePointPermission_LimitedAccess, ResourceStrings.PermissionRole_LimitedAccess))
                            Me._usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(ResourceStrings.SharePointPermission_RestrictedRead, ResourceStrings.PermissionRole_RestrictedRead))
                            Me._usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(ResourceStrings.SharePointPermission_ReadOnly, ResourceStrings.PermissionRole_ReadOnly))
                            Me._usermappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(ResourceStrings.SharePointPermission_Contribute, ResourceStrings.PermissionRole_Contribute))
                            Me._usermappingSettings.Save(False, False, True)
                            ' Listed only after a successful save, as with the column defaults.
                            permissionMappingCombo.Items.Add("Default Metadata Settings")
                        End If
                        permissionMappingCombo.SelectedIndex = permissionMappingCombo.FindStringExact("Default Metadata Settings")
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionSource, ResourceStrings.ColumnMappingView_ExceptionMethod_Template_Envt_load, ex.Message)
                Finally
                    ' Resets the marquee even after a failure, so the status display does not stay
                    ' in busy mode.
                    processStatusUpdater.MarqueeStyle = False
                End Try

            ' Clears five combos and puts "Default Metadata Settings" first in each. That index-0
            ' entry is the "no template" choice that Load and Save depend on. File names from each
            ' template folder are appended after it.
            Case "Refresh Settings"
                Try
                    processStatusUpdater.OnProcessStatusUpdate("Refreshing Settings")
                    processStatusUpdater.MarqueeStyle = True
                    cmbColumnCreationSettings.Items.Clear()
                    cmbColumnCreationSettings.Items.Add("Default Metadata Settings")
                    cboDomainMapping.Items.Clear()
                    cboDomainMapping.Items.Add("Default Metadata Settings")
                    cboUserMapping.Items.Clear()
                    cboUserMapping.Items.Add("Default Metadata Settings")
                    listCreationCombo.Items.Clear()
                    listCreationCombo.Items.Add("Default Metadata Settings")
                    permissionMappingCombo.Items.Clear()
                    permissionMappingCombo.Items.Add("Default Metadata Settings")
                    Dim domainMappingFiles As String()
                    Dim userMappingFiles As String()
                    Dim permissionMappingFiles As String()
                    Dim listCreationOptionFiles As String()
                    Dim columnCreationOptions As String()

                    ' A missing folder leaves the list holding only the default entry.
                    If System.IO.Directory.Exists(TaskManagerBase.DomainMappingFolderPath) Then
                        domainMappingFiles = System.IO.Directory.GetFiles(TaskManagerBase.DomainMappingFolderPath)
                        If domainMappingFiles.Length > 0 Then
                            For Each file As String In domainMappingFiles
                                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(file)
                                Dim fileName As String = fi.Name
                                ' Domain and user lists strip only lowercase ".xml". The other
                                ' lists use GetFileNameWithoutExtension, which drops whatever the
                                ' last extension is. For example, "Corp.XML" shows as "Corp.XML"
                                ' here but as "Corp" in the permission list.
                                fileName = fileName.Replace(".xml", "")
                                cboDomainMapping.Items.Add(fileName)
                            Next
                        End If
                    End If

                    'column creation options

                    If System.IO.Directory.Exists(TaskManagerBase.ColumnCreationOptionsFolderPath) Then
                        ' The column-creation, permission and list-creation lists use file names
                        ' without their extensions, in the order the folder listing returns them.
                        columnCreationOptions = System.IO.Directory.GetFiles(TaskManagerBase.ColumnCreationOptionsFolderPath)
                        If columnCreationOptions.Length > 0 Then
                            For Each file As String In columnCreationOptions
                                Dim fi As New System.IO.FileInfo(file)
                                Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                                Me.cmbColumnCreationSettings.Items.Add(fileName)
                            Next
                        End If
                    End If

                    If System.IO.Directory.Exists(TaskManagerBase.PermissionMappingFolderPath) Then
                        permissionMappingFiles = System.IO.Directory.GetFiles(TaskManagerBase.PermissionMappingFolderPath)
                        If permissionMappingFiles.Length > 0 Then
                            For Each file As String In permissionMappingFiles
                                Dim fi As New System.IO.FileInfo(file)
                                Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                                permissionMappingCombo.Items.Add(fileName)
                            Next
                        End If
                    End If

                    If System.IO.Directory.Exists(TaskManagerBase.ListCreationOptionFolderPath) Then
                        listCreationOptionFiles = System.IO.Directory.GetFiles(TaskManagerBase.ListCreationOptionFolderPath)
                        If listCreationOptionFiles.Length > 0 Then
                            For Each file As String In listCreationOptionFiles
                                Dim fi As New System.IO.FileInfo(file)
                                Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(fi.Name)
                                listCreationCombo.Items.Add(fileName)
                            Next
                        End If
                    End If

                    If System.IO.Directory.Exists(TaskManagerBase.UserMappingFolderpath) Then
                        userMappingFiles = System.IO.Directory.GetFiles(TaskManagerBase.UserMappingFolderpath)
                        If userMappingFiles.Length > 0 Then
                            For Each file As String In userMappingFiles
                                Dim fi As System.IO.FileInfo = New System.IO.FileInfo(file)
                                Dim fileName As String = fi.Name
                                fileName = fileName.Replace(".xml", "")
                                cboUserMapping.Items.Add(fileName)
                            Next
                        End If
                    End If

                Catch ex As Exception
                    ' An error partway leaves the lists that were not yet reached holding only
                    ' their default entry.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionSource, ResourceStrings.TaskDefinitionWizardSystemUserViewExceptionMethod, ex.Message)
                Finally
                    ' The Finally block forces every list back to index 0. Callers that want the
                    ' previous choice must reselect it afterwards, which both Load and
                    ' ManageTemplateButton_Click_1 do.
                    cboDomainMapping.SelectedIndex = 0
                    cboUserMapping.SelectedIndex = 0
                    listCreationCombo.SelectedIndex = 0
                    permissionMappingCombo.SelectedIndex = 0
                    cmbColumnCreationSettings.SelectedIndex = 0
                    processStatusUpdater.MarqueeStyle = False
                End Try


        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Re-creates _mappingSettings for the chosen column template name and marks the view dirty. It
    ''' has no Handles clause, so it runs only where it is explicitly wired.
    ''' </summary>
    Private Sub columnMappingCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim selectedItem As String = columnMappingCombo.SelectedItem.ToString()
        Me._mappingSettings = MappingSettings.CreateInstance(columnMappingCombo.SelectedItem.ToString(), False)
        Me.IsDirty = True

    End Sub

    ''' <summary>
    ''' Opens the web-service check dialog modally, owned by this view, and ignores its result.
    ''' </summary>
    Private Sub btnCheckWebService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckWebService.Click
        Dim dlgCheckWebService As New Pelvera.XPlica.UIManagement.Dialogs.CheckWebServiceExistenceDialog
        dlgCheckWebService.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Remembers the current choices by their text, because the two refresh processes reset or
    ''' rebuild the lists. After the template manager closes, each choice is restored by name, and a
    ''' template that no longer exists falls back to index 0.
    ''' </summary>
    Private Sub ManageTemplateButton_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageTemplateButton.Click

        Dim selectedItem1 As String = cboUserMapping.Text
        Dim selectedItem As String = cboDomainMapping.Text
        Dim columnMap As String = columnMappingCombo.Text
        Dim listCreation As String = listCreationCombo.Text
        Dim permissionMapping As String = permissionMappingCombo.Text
        ' Requires the hosting form to be a LibraryTaskWizard. Otherwise the CType conversion
        ' throws. The template manager opens on this page's identifier.
        CType(Me.ParentForm, LibraryTaskWizard).WizardBaseObject.TemplateMgr.Launch(TaskDefinitionWizardConstants.WIZARDPAGE_SYSTEMUSERS_ID, 0, String.Empty)
        ' Same order as in Load: rebuild the five lists first, then the column list and defaults,
        ' so that templates added or deleted in the manager show up.
        processStatusUpdater.StartProcess(Me, "Refresh Settings", Nothing)
        processStatusUpdater.StartProcess(Me, "Apply Template Info", Nothing)

        ' Example: if "Corp" was deleted in the manager, FindStringExact gives -1, and the next
        ' line falls back to index 0.
        columnMappingCombo.SelectedIndex = columnMappingCombo.FindStringExact(columnMap)
        If columnMappingCombo.SelectedIndex = -1 Then columnMappingCombo.SelectedIndex = 0
        cboUserMapping.SelectedIndex = cboUserMapping.FindStringExact(selectedItem1)
        If cboUserMapping.SelectedIndex = -1 Then cboUserMapping.SelectedIndex = 0
        cboDomainMapping.SelectedIndex = cboDomainMapping.FindStringExact(selectedItem)
        If cboDomainMapping.SelectedIndex = -1 Then cboDomainMapping.SelectedIndex = 0

        permissionMappingCombo.SelectedIndex = permissionMappingCombo.FindStringExact(permissionMapping)
        If permissionMappingCombo.SelectedIndex = -1 Then permissionMappingCombo.SelectedIndex = 0

        listCreationCombo.SelectedIndex = listCreationCombo.FindStringExact(listCreation)
        If listCreationCombo.SelectedIndex = -1 Then listCreationCombo.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Shows Label5 only while the default list-creation entry at index 0 is selected, the same
    ''' rule Load applies.
    ''' </summary>
    Private Sub listCreationCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listCreationCombo.SelectedIndexChanged
        If listCreationCombo.SelectedIndex = 0 Then
            Label5.Visible = True
        Else
            Label5.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Disables the internal/display-name panel for the two built-in column templates, compared
    ''' without regard to case, and enables it for any other choice. Save reads the radios only
    ''' while the panel is enabled.
    ''' </summary>
    Private Sub columnMappingCombo_SelectedIndexChanged_1 _
  (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnMappingCombo.SelectedIndexChanged
        If String.Equals(columnMappingCombo.Text, "Default Metadata Settings", StringComparison.InvariantCultureIgnoreCase) _
        OrElse String.Equals(columnMappingCombo.Text, "Default Permissions Settings", StringComparison.InvariantCultureIgnoreCase) Then
            MapUsingPanel.Enabled = False
        Else
            MapUsingPanel.Enabled = True
        End If
    End Sub
End Class

End Namespace
