' Wizard page that lets the user pick the user, domain, column-mapping, list-creation-option and
' permission-mapping templates for an export task, and writes those choices back into the task
' settings' Lookup. Load asks the status updater to run two named processes. Their LoadProcess
' handler fills the combo boxes from template folders on disk and, when the default column or
' permission template is missing, builds and saves one. Load then reselects the names stored in
' the settings, falling back to index 0 when a name is empty or no longer listed. Save turns the
' selections back into names; index 0 means none for every list except column mapping. The
' manage-templates button opens a dialog, reruns both loading processes and restores the earlier
' selections by their text.
Namespace ExportTemplateWizard
''' <summary>
''' Implements the wizard view contract on top of WizardPageBase. The base Load and Save are called
''' last, from Finally blocks, so the base still runs when this page's own work fails.
''' </summary>
Friend Class TemplateSettingsPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardViewBase

    ''' <summary>
    ''' Task settings given to the constructor. Load reads template names from its Lookup, and Save
    ''' writes the selections back into it.
    ''' </summary>
    Private currentSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    ''' <summary>
    ''' Set when the default column template is created, and by ColumnMappingTemplateChanged, which
    ''' reloads it from the selected template's file.
    ''' </summary>
    Private columnMappingSettings As Pelvera.XPlica.MappingSettings
    ''' <summary>
    ''' Only set when the default permission template is built and saved.
    ''' </summary>
    Private permissionMappingSettings As Pelvera.XPlica.UserMappingSettings

    ''' <summary>
    ''' Keeps the settings before InitializeComponent builds the controls. The combo boxes stay
    ''' empty until Load runs the loading processes.
    ''' </summary>
    Friend Sub New(ByVal title As String, ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(title)
        currentSettings = settings
        Me.InitializeComponent()
    End Sub

#Region "IWizardViewBase implementation"

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardViewBase.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardViewBase.SupportsFinish
        Get
            ' Finish is offered only when the navigator reports an empty next-view name.
            ' SupportsNext uses the inverted test, so exactly one of Next and Finish is enabled.
            Return (Navigator.NextViewName = String.Empty)

        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardViewBase.SupportsBack
        Get
            ' In VB a Nothing name compares equal to String.Empty, so a missing previous view
            ' disables Back in the same way as an empty one.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardViewBase.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)

        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardViewBase.ValidateOnBack
        Get
            ' Going back does not ask this page to validate first.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The two processes are requested in this order. The first clears and refills the domain,
    ''' user, list-creation and permission lists. The second may add the default permission template
    ''' to the already filled permission list, which a later clear would undo. After both, the
    ''' stored names are turned back into list positions.
    ''' </summary>
    Public Overrides Sub Load()
        Me.processStatusUpdater.ShowMessageAtStartup(Me, ReportStrings.LoadTemplatesProcess, Nothing)
        Me.processStatusUpdater.ShowMessageAtStartup(Me, ReportStrings.LoadDefaultTemplatesProcess, Nothing)
        Try
            Dim item As Integer

            ' An empty stored name selects index 0, which LoadTemplatesProcess fills with the None
            ' option.
            If String.IsNullOrEmpty(currentSettings.Lookup.UserTemplateName) Then
                item = 0
            Else
                item = Me.UserTemplateComboBox.FindStringExact(currentSettings.Lookup.UserTemplateName)
                ' A stored name that is no longer among the files also falls back to None. For
                ' example, a removed template gives -1 here, index 0 is selected, and the next
                ' Save writes an empty name.
                If item = -1 Then
                    item = 0
                End If
            End If

            Me.UserTemplateComboBox.SelectedIndex = item


            If String.IsNullOrEmpty(currentSettings.Lookup.DomainTemplateName) Then
                item = 0
            Else
                item = Me.DomainTemplateComboBox.FindStringExact(currentSettings.Lookup.DomainTemplateName)
                If item = -1 Then
                    item = 0
                End If
            End If

            Me.DomainTemplateComboBox.SelectedIndex = item


            ' The column list has no None item, so an empty stored name prefers the default
            ' template. If even that is missing, index 0 is just the first template listed.
            If String.IsNullOrEmpty(currentSettings.Lookup.ColumnMappingTemplate) Then
                item = Me.ColumnMappingComboBox.FindStringExact(ReportStrings.DefaultTemplateName)
                If item = -1 Then
                    item = 0
                End If
            Else
                item = Me.ColumnMappingComboBox.FindStringExact(currentSettings.Lookup.ColumnMappingTemplate)
                If item = -1 Then
                    item = 0
                End If
            End If

            ' This selection replaces the one the default-templates pass made in the column list.
            Me.ColumnMappingComboBox.SelectedIndex = item

            If String.IsNullOrEmpty(currentSettings.Lookup.ListCreationOptionTemplateName) Then
                item = 0
            Else
                item = Me.ListCreationOptionComboBox.FindStringExact(currentSettings.Lookup.ListCreationOptionTemplateName)
                If item = -1 Then
                    item = 0
                End If
            End If

            Me.ListCreationOptionComboBox.SelectedIndex = item

            ' The permission list does have a None entry, yet an empty stored name still picks the
            ' default template rather than None.
            If String.IsNullOrEmpty(currentSettings.Lookup.PermissionMappingTemplate) Then
                item = Me.PermissionMappingComboBox.FindStringExact(ReportStrings.DefaultTemplateName)
                If item = -1 Then
                    item = 0
                End If
            Else
                item = Me.PermissionMappingComboBox.FindStringExact(currentSettings.Lookup.PermissionMappingTemplate)
                If item = -1 Then
                    item = 0
                End If
            End If

            Me.PermissionMappingComboBox.SelectedIndex = item
        Catch ex As Exception
            ' Any failure is only logged with its message. The remaining lists keep whatever
            ' selection the loading processes left.
            Logging.LogService.GetInstance().WriteToLog(String.Empty, ReportStrings.LoadSettingsError, ex.Message)
        Finally
            ' Runs even after a failure, so base-page loading is not skipped.
            MyBase.Load()
        End Try
    End Sub

    Public Overloads Overrides Function Validate() As Boolean Implements WizardViews.IWizardViewBase.Validate
        ' Any combination of selections, including None everywhere, is accepted.
        Return True
    End Function

    Public Overloads Overrides Sub Save()
        Dim dropDownItem As Integer = 0
        ' Read before the Try. The column template is stored by its displayed name, with no None
        ' case like the other lists have.
        Dim selectedTemplateString As String = Me.ColumnMappingComboBox.SelectedItem.ToString
        Try
            currentSettings.Lookup.ColumnMappingTemplate = selectedTemplateString
            ' Sets the mapping option to the template-based setting on every save.
            currentSettings.Lookup.MappingOption = Pelvera.XPlica.Exporting.Model.MappingOptions.MappingSettings

            dropDownItem = Me.UserTemplateComboBox.SelectedIndex

            ' Index 0 is the None entry. It is stored as an empty name so that Load selects None
            ' again next time.
            If dropDownItem = 0 Then
                currentSettings.Lookup.UserTemplateName = ""
            Else
                currentSettings.Lookup.UserTemplateName = CType(Me.UserTemplateComboBox.Items.Item(dropDownItem), String)
            End If

            dropDownItem = Me.DomainTemplateComboBox.SelectedIndex

            If dropDownItem = 0 Then
                currentSettings.Lookup.DomainTemplateName = ""
            Else
                currentSettings.Lookup.DomainTemplateName = CType(Me.DomainTemplateComboBox.Items.Item(dropDownItem), String)
            End If

            dropDownItem = Me.ListCreationOptionComboBox.SelectedIndex

            If dropDownItem = 0 Then
                currentSettings.Lookup.ListCreationOptionTemplateName = ""
            Else
                currentSettings.Lookup.ListCreationOptionTemplateName = CType(Me.ListCreationOptionComboBox.Items.Item(dropDownItem), String)
            End If

            dropDownItem = Me.PermissionMappingComboBox.SelectedIndex

            If dropDownItem = 0 Then
                currentSettings.Lookup.PermissionMappingTemplate = ""
            Else
                currentSettings.Lookup.PermissionMappingTemplate = CType(Me.PermissionMappingComboBox.Items.Item(dropDownItem), String)
            End If
        Catch ex As Exception
            ' Errors are logged and the rest of the selections after the failing one are not
            ' written.
            Logging.LogService.GetInstance().WriteToLog(ReportStrings.TemplateSettingsPageName, ReportStrings.SaveSettingsError, ex.Message)
        Finally
            ' The navigator is marked dirty even when saving failed, and the base Save runs last.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' Status updater whose LoadProcess event drives the template loading. Load and the manage
    ''' button start the processes through it by name.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.IStatusUpdater(False)

    ''' <summary>
    ''' Dispatches on the process name. Any other name falls through the Select and does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_LoadProcess(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.LoadProcess
        ' Raised on the status dialog's worker: the lists are filled on the page's thread.
        If Me.InvokeRequired Then
            ' Invoke waits for the UI thread to run this same handler. The Return stops the worker
            ' from running the body a second time.
            Me.Invoke(New MethodInvoker(Sub() processStatusUpdater_LoadProcess(sender, e)))
            Return
        End If
        Select Case e.ProcessName
            Case Is = ReportStrings.LoadDefaultTemplatesProcess
                Try
                    ' The status image is switched on here and off in Finally, whatever happens in
                    ' between.
                    Me.processStatusUpdater.ChangeStatusMessage(ReportStrings.LoadingTemplatesMessage)
                    Me.processStatusUpdater.ChangeStatusImage(True)

                    'Column mapping templates

                    If (IO.Directory.Exists(Contracts.CredentialHelper.ImportColumnMappingFilePath())) Then
                        Dim FileEntries As String() = IO.Directory.GetFiles(Contracts.CredentialHelper.ImportColumnMappingFilePath())

                        ' The column list is cleared only when its folder exists. Otherwise its
                        ' earlier contents stay.
                        Me.ColumnMappingComboBox.Items.Clear()
                        If (FileEntries.Length > 0) Then
                            Dim xmlFile As String
                            Dim templateName As String
                            Dim fileInfor As IO.FileInfo
                            For Each xmlFile In FileEntries

                                fileInfor = New System.IO.FileInfo(xmlFile)

                                templateName = fileInfor.Name

                                ' Replace strips every occurrence of the extension and of the
                                ' template suffix, not only a trailing one.
                                templateName = templateName.Replace(ReportStrings.XmlFileExtension, "")
                                templateName = templateName.Replace(ReportStrings.TemplateFileSuffix, "")

                                Me.ColumnMappingComboBox.Items.Add(templateName)

                            Next
                            ' If the default template is not among the files, FindStringExact
                            ' gives -1 and the selection is cleared until the block below creates
                            ' it.
                            Me.ColumnMappingComboBox.SelectedIndex = Me.ColumnMappingComboBox.FindStringExact(ReportStrings.DefaultTemplateName)
                        End If
                    End If


                    ' Entered when the folder is missing or the default is not listed. A new
                    ' default is built only if it is not listed; otherwise it is just selected.
                    If Not (IO.Directory.Exists(Contracts.CredentialHelper.ImportColumnMappingFilePath())) Or Not (Me.ColumnMappingComboBox.Items.Contains(ReportStrings.DefaultTemplateName)) Then
                        Try

                            If Not (Me.ColumnMappingComboBox.Items.Contains(ReportStrings.DefaultTemplateName)) Then
                                ' Builds mapping settings under the default name and fills every
                                ' system-field mapping before saving, so the column list has a
                                ' default template even with no files on disk.
                                columnMappingSettings = Pelvera.XPlica.MappingSettings.CreateFromFile(ReportStrings.DefaultTemplateName)

                                ' Each system field follows the same pattern: an import flag where
                                ' the model has one, a target field name from ReportStrings, an
                                ' option for where the value comes from, and DefaultAlternateValue
                                ' as its alternate.
                                With columnMappingSettings.MetadataSettings
                                    .ImportFileCreatedDate = True
                                    .FileCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.PickFromFileFolderProperties
                                    .FileCreatedDate = ReportStrings.CreatedFieldName
                                    .AlternateFileCreatedDate = ReportStrings.DefaultAlternateValue

                                    .ImportFileModifiedDate = True
                                    .FileModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.PickFromFileFolderProperties
                                    .FileModifiedDate = ReportStrings.ModifiedFieldName
                                    .AlternateFileModifiedDate = ReportStrings.DefaultAlternateValue

                                    .ImportFolderCreatedDate = True
                                    .FolderCreatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.PickFromFileFolderProperties
                                    .FolderCreatedDate = ReportStrings.CreatedFieldName
                                    .AlternateFolderCreatedDate = ReportStrings.DefaultAlternateValue

                                    .ImportFolderModifiedDate = True
                                    .FolderModifiedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.PickFromFileFolderProperties
                                    .FolderModifiedDate = ReportStrings.ModifiedFieldName
                                    .AlternateFolderModifiedDate = ReportStrings.DefaultAlternateValue

                                    .ImportFileCreatedBy = True
                                    .FileCreatedBy = ReportStrings.CreatedByFieldName
                                    .FileCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseSharePointUser
                                    .AlternateFileCreatedBy = ReportStrings.DefaultAlternateValue

                                    .ImportFolderCreatedBy = True
                                    .FolderCreatedBy = ReportStrings.CreatedByFieldName
                                    .FolderCreatedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseSharePointUser
                                    .AlternateFolderCreatedBy = ReportStrings.DefaultAlternateValue

                                    .ImportFileModifiedBy = True
                                    .FileModifiedBy = ReportStrings.ModifiedByFieldName
                                    .FileModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseSharePointUser
                                    .AlternateFileModifiedBy = ReportStrings.DefaultAlternateValue

                                    .ImportFolderModifiedBy = True
                                    .FolderModifiedBy = ReportStrings.ModifiedByFieldName
                                    .FolderModifiedByOptions = Pelvera.XPlica.SystemUserUpdateOptions.UseSharePointUser
                                    .AlternateFolderModifiedBy = ReportStrings.DefaultAlternateValue

                                    .FileContentType = ReportStrings.ContentTypeFieldName
                                    .FileContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseSharePointDefault
                                    .AlternateFileContentType = ReportStrings.DefaultAlternateValue

                                    .FolderContentType = ReportStrings.ContentTypeFieldName
                                    .FolderContentTypeOption = Pelvera.XPlica.ContentTypeOptions.UseSharePointDefault
                                    .AlternateFolderContentType = ReportStrings.DefaultAlternateValue

                                    .CheckInComments = ReportStrings.CheckInCommentsFieldName
                                    .CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.AddToExistingCheckIn
                                    .AlternateCheckInComments = ReportStrings.DefaultAlternateValue

                                    .DiscussionBoardLastUpdatedDate = ReportStrings.LastUpdatedFieldName
                                    .DiscussionBoardLastUpdatedDateOptions = Pelvera.XPlica.SystemDateUpdateOptions.PickFromFileFolderProperties
                                    .ImportDiscussionBoardLastUpdatedDate = True
                                    .AlternateDiscussionBoardLastUpdatedDate = ReportStrings.DefaultAlternateValue
                                End With


                                ' Saved before the name is added, so selecting it later and
                                ' loading it with CreateFromFile finds a stored template.
                                columnMappingSettings.SaveOption()
                                Me.ColumnMappingComboBox.Items.Add(ReportStrings.DefaultTemplateName)
                            End If
                            Me.ColumnMappingComboBox.SelectedIndex = Me.ColumnMappingComboBox.FindStringExact(ReportStrings.DefaultTemplateName)



                        Catch ex2 As Exception
                            ' Failures while building the column default are logged here, inside
                            ' their own Try, so the permission default below is still attempted.
                            Logging.LogService.GetInstance().WriteToLog(ReportStrings.TemplateLoadingSource, ReportStrings.TemplateLoadError, ex2.Message)
                        End Try

                    End If

                    'User Permission Mapping

                    If Not (IO.Directory.Exists(Contracts.CredentialHelper.ImportUserPermissionMappingFilePath())) Or Not (Me.PermissionMappingComboBox.Items.Contains(ReportStrings.DefaultTemplateName)) Then

                        If Not (Me.PermissionMappingComboBox.Items.Contains(ReportStrings.DefaultTemplateName)) Then
                            ' The same three flag values are passed here and to SaveOption below,
                            ' and four default source-to-target permission pairs are added before
                            ' saving.
                            permissionMappingSettings = Pelvera.XPlica.UserMappingSettings.CreateFromFile(ReportStrings.DefaultTemplateName, False, False, True)

                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.XPlica.MappingPermissions(ReportStrings.DefaultSourcePermission1, ReportStrings.DefaultTargetPermission1))
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.XPlica.MappingPermissions(ReportStrings.DefaultSourcePermission2, ReportStrings.DefaultTargetPermission2))
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.XPlica.MappingPermissions(ReportStrings.DefaultSourcePermission3, ReportStrings.DefaultTargetPermission3))
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New Pelvera.XPlica.MappingPermissions(ReportStrings.DefaultSourcePermission4, ReportStrings.DefaultTargetPermission4))

                            permissionMappingSettings.SaveOption(False, False, True)

                            Me.PermissionMappingComboBox.Items.Add(ReportStrings.DefaultTemplateName)
                        End If
                        ' Selects the default. Load replaces this selection with the stored name
                        ' when one is set.
                        Me.PermissionMappingComboBox.SelectedIndex = Me.PermissionMappingComboBox.FindStringExact(ReportStrings.DefaultTemplateName)
                    End If

                Catch ex As Exception
                    ' Any failure in this pass outside the column block lands here, including the
                    ' permission default.
                    Logging.LogService.GetInstance().WriteToLog(ReportStrings.TemplateLoadingSource, ReportStrings.PermissionMappingLoadError, ex.Message)
                Finally
                    ' Turns the busy image off even after an error.
                    Me.processStatusUpdater.ChangeStatusImage(False)
                End Try
            Case Is = ReportStrings.LoadTemplatesProcess
                Try
                    Dim FileEntries As String()
                    Dim fileName As String
                    Dim temp_fileName As String
                    Dim fileInfor As IO.FileInfo

                    Me.processStatusUpdater.ChangeStatusMessage(ReportStrings.LoadingTemplatesMessage)
                    Me.processStatusUpdater.ChangeStatusImage(True)

                    'clear all

                    Me.DomainTemplateComboBox.Items.Clear()
                    ' Each of these four lists is rebuilt with None at index 0, which Load and
                    ' Save treat as no template.
                    Me.DomainTemplateComboBox.Items.Add(ReportStrings.NoneOption)

                    Me.UserTemplateComboBox.Items.Clear()
                    Me.UserTemplateComboBox.Items.Add(ReportStrings.NoneOption)

                    Me.ListCreationOptionComboBox.Items.Clear()
                    Me.ListCreationOptionComboBox.Items.Add(ReportStrings.NoneOption)

                    Me.PermissionMappingComboBox.Items.Clear()
                    Me.PermissionMappingComboBox.Items.Add(ReportStrings.NoneOption)

                    'Domain mapping

                    If (IO.Directory.Exists(Contracts.CredentialHelper.ImportDomainMappingFilePath())) Then
                        FileEntries = IO.Directory.GetFiles(Contracts.CredentialHelper.ImportDomainMappingFilePath())
                        If (FileEntries.Length > 0) Then
                            For Each fileName In FileEntries
                                fileInfor = New System.IO.FileInfo(fileName)

                                temp_fileName = fileInfor.Name

                                ' Domain and user names drop the XML extension by Replace, so
                                ' files with other extensions keep them in the listed name.
                                temp_fileName = temp_fileName.Replace(ReportStrings.XmlFileExtension, "")

                                Me.DomainTemplateComboBox.Items.Add(temp_fileName)
                            Next
                        End If
                    End If

                    'Permission Mapping

                    If (IO.Directory.Exists(Contracts.CredentialHelper.ImportUserPermissionMappingFilePath())) Then
                        FileEntries = IO.Directory.GetFiles(Contracts.CredentialHelper.ImportUserPermissionMappingFilePath())
                        If (FileEntries.Length > 0) Then
                            For Each fileName In FileEntries
                                fileInfor = New System.IO.FileInfo(fileName)

                                ' GetFileNameWithoutExtension removes only the last extension of
                                ' any kind. For example, "a.b.xml" is listed as "a.b".
                                temp_fileName = System.IO.Path.GetFileNameWithoutExtension(fileInfor.Name)

                                Me.PermissionMappingComboBox.Items.Add(temp_fileName)
                            Next
                        End If
                    End If

                    'list creation option

                    If (IO.Directory.Exists(Contracts.CredentialHelper.ImportListCreationOptionTemplateFilePath())) Then
                        FileEntries = IO.Directory.GetFiles(Contracts.CredentialHelper.ImportListCreationOptionTemplateFilePath())
                        If (FileEntries.Length > 0) Then
                            For Each fileName In FileEntries
                                fileInfor = New System.IO.FileInfo(fileName)

                                temp_fileName = System.IO.Path.GetFileNameWithoutExtension(fileInfor.Name)

                                Me.ListCreationOptionComboBox.Items.Add(temp_fileName)
                            Next
                        End If
                    End If

                    'user common

                    If (IO.Directory.Exists(Contracts.CredentialHelper.ImportUserMappingFilePath())) Then
                        FileEntries = IO.Directory.GetFiles(Contracts.CredentialHelper.ImportUserMappingFilePath())
                        If (FileEntries.Length > 0) Then
                            For Each fileName In FileEntries
                                fileInfor = New System.IO.FileInfo(fileName)

                                temp_fileName = fileInfor.Name

                                temp_fileName = temp_fileName.Replace(ReportStrings.XmlFileExtension, "")

                                Me.UserTemplateComboBox.Items.Add(temp_fileName)
                            Next
                        End If
                    End If


                Catch ex As Exception
                    ' A failure stops filling the remaining lists; those already filled keep their
                    ' entries.
                    Logging.LogService.GetInstance().WriteToLog(ReportStrings.TemplateLoadingSource, ReportStrings.TemplateLoadError, ex.Message)
                Finally
                    ' All four lists are reset to None here, even after an error. The
                    ' default-templates pass and Load set the real selections afterwards.
                    Me.DomainTemplateComboBox.SelectedIndex = 0
                    Me.UserTemplateComboBox.SelectedIndex = 0
                    Me.ListCreationOptionComboBox.SelectedIndex = 0
                    Me.PermissionMappingComboBox.SelectedIndex = 0
                    Me.processStatusUpdater.ChangeStatusImage(False)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Reloads the column settings from the newly selected template's file and marks the page
    ''' dirty.
    ''' </summary>
    Private Sub ColumnMappingTemplateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim templateName As String = Me.ColumnMappingComboBox.SelectedItem.ToString()
        columnMappingSettings = Pelvera.XPlica.MappingSettings.CreateFromFile(Me.ColumnMappingComboBox.SelectedItem.ToString())
        Me.IsDirty = True
    End Sub


    Private Sub CheckServiceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckServiceButton.Click
        ' Using disposes the dialog once it closes.
        Using fm As New Pelvera.XPlica.UIManagement.Dialogs.CheckWebServiceExistenceDialog

            fm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Captures each list's displayed text before the dialog, because the reload below clears and
    ''' refills the lists and resets their selections.
    ''' </summary>
    Private Sub ManageTemplatesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageTemplatesButton.Click
        Dim templatesForm As ActivityLogReports.PermissionsForm
        Dim columnMappingTemplateName As String
        Dim domainTemplateName As String
        Dim listCreationOptionTemplateName As String
        Dim permissionMappingTemplateName As String
        Dim userTemplateName As String = Me.UserTemplateComboBox.Text

        domainTemplateName = Me.DomainTemplateComboBox.Text
        columnMappingTemplateName = Me.ColumnMappingComboBox.Text
        listCreationOptionTemplateName = Me.ListCreationOptionComboBox.Text
        permissionMappingTemplateName = Me.PermissionMappingComboBox.Text

        templatesForm = New ActivityLogReports.PermissionsForm(True)
        templatesForm.ShowDialog(Me)
        ' ShowDialog does not dispose the form, so it is disposed here.
        templatesForm.Dispose()

        ' The same two processes in the same order as Load, so templates added or deleted in the
        ' dialog show up in the lists.
        Me.processStatusUpdater.ShowMessageAtStartup(Me, ReportStrings.LoadTemplatesProcess, Nothing)
        Me.processStatusUpdater.ShowMessageAtStartup(Me, ReportStrings.LoadDefaultTemplatesProcess, Nothing)

        ' Reselects by exact text. For example, if the chosen template was deleted,
        ' FindStringExact gives -1 and index 0 is used: the first template here, None for the
        ' other lists.
        Me.ColumnMappingComboBox.SelectedIndex = Me.ColumnMappingComboBox.FindStringExact(columnMappingTemplateName)
        If (Me.ColumnMappingComboBox.SelectedIndex = -1) Then
            Me.ColumnMappingComboBox.SelectedIndex = 0
        End If

        ' Restored by text in the same way. A template renamed in the dialog no longer matches and
        ' falls back to None.
        Me.UserTemplateComboBox.SelectedIndex = Me.UserTemplateComboBox.FindStringExact(userTemplateName)
        If (Me.UserTemplateComboBox.SelectedIndex = -1) Then
            Me.UserTemplateComboBox.SelectedIndex = 0
        End If

        Me.DomainTemplateComboBox.SelectedIndex = Me.DomainTemplateComboBox.FindStringExact(domainTemplateName)
        If (Me.DomainTemplateComboBox.SelectedIndex = -1) Then
            Me.DomainTemplateComboBox.SelectedIndex = 0
        End If

        Me.PermissionMappingComboBox.SelectedIndex = Me.PermissionMappingComboBox.FindStringExact(permissionMappingTemplateName)
        If (Me.PermissionMappingComboBox.SelectedIndex = -1) Then
            Me.PermissionMappingComboBox.SelectedIndex = 0
        End If


        Me.ListCreationOptionComboBox.SelectedIndex = Me.ListCreationOptionComboBox.FindStringExact(listCreationOptionTemplateName)
        If (Me.ListCreationOptionComboBox.SelectedIndex = -1) Then
            Me.ListCreationOptionComboBox.SelectedIndex = 0
        End If
    End Sub

#End Region
End Class
End Namespace
