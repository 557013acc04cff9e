' Lets the user pick column mapping, user, domain, list creation option and permission mapping
' templates for an export task, then copies those choices into the task settings' Lookup. Load
' queues two keys on a ProgressReporter. Its StatusChange handler fills the combo boxes from the
' template folders under AppHost.AccountSettingsStore and writes default templates that are
' missing; Load then selects the entries that match the saved names. In four of the combos, index
' 0 is a placeholder that Save stores as an empty name, and an empty name brings index 0 back. The
' template editor dialog requeues the same keys to rebuild the lists, and the earlier selections
' are then restored by their text.
Imports System.IO
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports SystemDateUpdateOptions = Pelvera.XPlica.SystemDateUpdateOptions
Imports SystemUserUpdateOptions = Pelvera.XPlica.SystemUserUpdateOptions
Imports ContentTypeOptions = Pelvera.XPlica.ContentTypeOptions
Imports CheckInCommentOptions = Pelvera.XPlica.CheckInCommentOptions

Namespace ExportWizard
''' <summary>
''' Wizard page that edits _taskSettings.Lookup by assigning its properties directly instead of
''' building a new settings object. MappingModePanel, which holds the internal/display name radios,
''' is enabled only when the column template is neither Strings2.dcm() nor Strings2.dcn(). Save
''' reads the radios only while that panel is enabled.
''' </summary>
Public Class MappingTemplatesPage
    Implements WizardViews.INavigableView

    ''' <summary>
    ''' Supplied by the constructor. Load reads the saved template names from its Lookup, and Save
    ''' writes the selections back into the same Lookup.
    ''' </summary>
    Private _taskSettings As TaskSettings

    ''' <summary>
    ''' The JSON string goes unchanged to the base page constructor. _taskSettings is assigned
    ''' before InitializeComponent runs.
    ''' </summary>
    Friend Sub New(ByVal jsonString As String, ByVal taskSettings As TaskSettings)
        MyBase.New(jsonString)

        _taskSettings = taskSettings
        InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsCancel As Boolean Implements WizardViews.INavigableView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only when the navigator reports no next view name, which makes it the
    ''' exact opposite of SupportsNext.
    ''' </summary>
    Public ReadOnly Property SupportsFinish As Boolean Implements WizardViews.INavigableView.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Back is available whenever the navigator has a previous view name.
    ''' </summary>
    Public ReadOnly Property SupportsBack As Boolean Implements WizardViews.INavigableView.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext As Boolean Implements WizardViews.INavigableView.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Going back skips validation. Validate here always returns True anyway.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack As Boolean Implements WizardViews.INavigableView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Queues the two reload keys, then restores each combo's selection from the saved Lookup
    ''' values. The FindStringExact lookups expect the combos to already hold the names that the
    ''' StatusChange handler adds. Any exception is only logged, and base Load still runs in
    ''' Finally.
    ''' </summary>
    Public Overrides Sub Load()

        ' These are the keys the StatusChange handler switches on. Strings2.dtf() refills the
        ' user, domain, list creation and permission combos; Strings2.fyd() refills the column
        ' combo and writes missing defaults. dtf is queued first.
        processStatusUpdater.AddOrUpdate(Me, Strings2.dtf(), Nothing)
        processStatusUpdater.AddOrUpdate(Me, Strings2.fyd(), Nothing)
        Try
            Dim selectedIndex As Integer
            ' An empty saved name means the placeholder at index 0, and a saved name that no
            ' longer exists also falls back to 0. For example, UserTemplateName "Old" whose file
            ' was deleted gives FindStringExact -1, so index 0 is selected. FindStringExact
            ' ignores case.
            If String.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName) Then
                selectedIndex = 0
            Else
                selectedIndex = UserTemplateCombo.FindStringExact(_taskSettings.Lookup.UserTemplateName)
                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If
            End If
            UserTemplateCombo.SelectedIndex = selectedIndex

            If String.IsNullOrEmpty(_taskSettings.Lookup.DomainTemplateName) Then
                selectedIndex = 0
            Else
                selectedIndex = DomainTemplateCombo.FindStringExact(_taskSettings.Lookup.DomainTemplateName)
                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If
            End If
            DomainTemplateCombo.SelectedIndex = selectedIndex

            ' The column combo has no placeholder, so an empty saved name selects the
            ' Strings2.dcm() entry instead of index 0. The mode panel is disabled here, the same
            ' as it is for that entry everywhere else on this page.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate) Then
                selectedIndex = ColumnMappingCombo.FindStringExact(Strings2.dcm())
                Me.MappingModePanel.Enabled = False
                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If
            Else
                selectedIndex = ColumnMappingCombo.FindStringExact(_taskSettings.Lookup.ColumnMappingTemplate)
                ' The case-insensitive test runs on the saved name, not on the matched entry. A
                ' saved Strings2.dcn() therefore disables the panel even if its entry was not
                ' found and index 0 was used.
                If String.Equals(Strings2.dcm(), _taskSettings.Lookup.ColumnMappingTemplate, _
                                 StringComparison.InvariantCultureIgnoreCase) OrElse _
                   String.Equals(Strings2.dcn(), _taskSettings.Lookup.ColumnMappingTemplate, _
                                 StringComparison.InvariantCultureIgnoreCase) Then
                    Me.MappingModePanel.Enabled = False
                Else
                    Me.MappingModePanel.Enabled = True
                End If

                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If

            End If
            ' Changing SelectedIndex raises ColumnMappingCombo_SelectedIndexChanged, which
            ' recomputes the panel state from the text actually selected. This can override the
            ' value set just above.
            ColumnMappingCombo.SelectedIndex = selectedIndex
            ' The radios are set from the saved flag even when the panel is disabled. Save ignores
            ' them in that case.
            If _taskSettings.Lookup.UseInternalNameForMapping Then
                Me.InternalNameRadio.Checked = True
            Else
                With DisplayNameRadio
                    .Checked = True
                End With
            End If

            ' Index 0 of this combo is the placeholder, and the hint label shows only while it is
            ' selected. Both the empty case and the not-found case land there.
            If String.IsNullOrEmpty(_taskSettings.Lookup.ListCreationOptionTemplateName) Then
                selectedIndex = 0
                Me.ListCreationHintLabel.Visible = True
            Else
                selectedIndex = ListCreationOptionCombo.FindStringExact(_taskSettings.Lookup.ListCreationOptionTemplateName)
                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If
                If selectedIndex = 0 Then
                    Me.ListCreationHintLabel.Visible = True
                Else
                    Me.ListCreationHintLabel.Visible = False
                End If
            End If
            ' When the index changes, ListCreationOptionCombo_SelectedIndexChanged applies the
            ' same label rule again.
            ListCreationOptionCombo.SelectedIndex = selectedIndex

            ' An empty name selects the Strings2.dcm() entry, and only an unknown name falls back
            ' to the placeholder. Save stores index 0 as "", so a saved placeholder comes back as
            ' the Strings2.dcm() entry when that entry is listed.
            If String.IsNullOrEmpty(_taskSettings.Lookup.PermissionMappingTemplate) Then
                selectedIndex = PermissionMappingCombo.FindStringExact(Strings2.dcm())
                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If
            Else
                selectedIndex = PermissionMappingCombo.FindStringExact(_taskSettings.Lookup.PermissionMappingTemplate)
                If selectedIndex = -1 Then
                    selectedIndex = 0
                End If

            End If
            PermissionMappingCombo.SelectedIndex = selectedIndex

        Catch ex As Exception
            ' Only the exception message is logged. Selections made before the failure stay as
            ' they are.
            Logging.LogManager.GetLogger().WriteToLog("", Strings2.GetLogSource(), ex.Message)
        Finally
            MyBase.Load()

        End Try


    End Sub

    ''' <summary>
    ''' Validate never rejects, so any combination of selections is accepted.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Copies all five selections into _taskSettings.Lookup. The column template is stored as the
    ''' selected item's text, and MappingOption is always set to BasedOnColumn.
    ''' </summary>
    Public Overrides Sub Save()
        Dim columnSelectedMappingTemplate As String
        columnSelectedMappingTemplate = ColumnMappingCombo.SelectedItem.ToString()
        Try
            _taskSettings.Lookup.ColumnMappingTemplate = columnSelectedMappingTemplate
            _taskSettings.Lookup.MappingOption = MappingOptions.BasedOnColumn
            ' The flag is reset to False first, so it ends up True only when the panel is enabled
            ' and InternalNameRadio is checked. For example, with Strings2.dcn() selected the
            ' panel is disabled and False is saved whatever the radios show.
            _taskSettings.Lookup.UseInternalNameForMapping = False
            If MappingModePanel.Enabled Then
                If InternalNameRadio.Checked Then
                    _taskSettings.Lookup.UseInternalNameForMapping = True
                Else
                    _taskSettings.Lookup.UseInternalNameForMapping = False
                End If
            End If


            ' For the four placeholder combos, index 0 is stored as an empty name and any other
            ' index as that item's text. Load reverses this mapping.
            Dim selectedIndex As Integer
            selectedIndex = UserTemplateCombo.SelectedIndex
            If selectedIndex = 0 Then
                _taskSettings.Lookup.UserTemplateName = ""
            Else
                _taskSettings.Lookup.UserTemplateName = CStr(Me.UserTemplateCombo.Items(selectedIndex))
            End If

            selectedIndex = DomainTemplateCombo.SelectedIndex
            If selectedIndex = 0 Then
                _taskSettings.Lookup.DomainTemplateName = ""
            Else
                _taskSettings.Lookup.DomainTemplateName = CStr(Me.DomainTemplateCombo.Items(selectedIndex))
            End If

            selectedIndex = ListCreationOptionCombo.SelectedIndex
            If selectedIndex = 0 Then
                _taskSettings.Lookup.ListCreationOptionTemplateName = ""
            Else
                _taskSettings.Lookup.ListCreationOptionTemplateName = CStr(Me.ListCreationOptionCombo.Items(selectedIndex))
            End If

            selectedIndex = PermissionMappingCombo.SelectedIndex
            If selectedIndex = 0 Then
                _taskSettings.Lookup.PermissionMappingTemplate = ""
            Else
                _taskSettings.Lookup.PermissionMappingTemplate = CStr(Me.PermissionMappingCombo.Items(selectedIndex))
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.fyr(), Strings2.ehz(), ex.Message)

        Finally
            ' Runs even if copying failed part way, so the navigator is marked dirty and base Save
            ' runs after a partial save too.
            Navigator.IsDirty = True

            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Reporter whose StatusChange events drive all list loading on this page. Each AddOrUpdate
    ''' call passes a key that the handler below matches in its Select Case.
    ''' </summary>
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(False)
    ''' <summary>
    ''' Dispatches on e.StatusString and ignores any other key. Each branch clears the status, shows
    ''' the busy indicator while it works and hides it again in Finally.
    ''' </summary>
    Private Sub processStatusUpdater_StatusChange(ByVal sender As Object, _
        ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.StatusChange
        Dim userInput As String
        userInput = e.StatusString
        Select Case userInput
            Case Strings2.fyd()
                Try
                    processStatusUpdater.ClearStatus(Strings2.fye())
                    processStatusUpdater.ShowAsyncProcessGif = True

                    ' Code for column mapping template
                    If Directory.Exists(AppHost.AccountSettingsStore.ColumnMappingTemplatesPath) Then
                        Dim files() As String
                        files = Directory.GetFiles(AppHost.AccountSettingsStore.ColumnMappingTemplatesPath)

                        ColumnMappingCombo.Items.Clear()
                        If files.Length > 0 Then
                            For Each fileName As String In files
                                Dim oFileInfo As New System.IO.FileInfo(fileName)
                                Dim sFileName As String
                                sFileName = oFileInfo.Name
                                ' Replace removes Strings2.fht() and Strings2.fyf() wherever they
                                ' occur in the name, not only at the end. The shortened name is
                                ' what Save stores and what ColumnMappingCombo_SelectionChanged
                                ' passes to GetDefaultMappingSettings.
                                sFileName = sFileName.Replace(Strings2.fht(), "")
                                sFileName = sFileName.Replace(Strings2.fyf(), "")
                                ColumnMappingCombo.Items.Add(sFileName)
                            Next
                            ' If no Strings2.dcm() file was listed, the index becomes -1 and
                            ' nothing is selected until the block below adds that entry.
                            ColumnMappingCombo.SelectedIndex = ColumnMappingCombo.FindStringExact(Strings2.dcm())
                        End If
                    End If
                    ' Or evaluates both sides. The default is built when the folder is missing or
                    ' the entry is absent; the inner check avoids a duplicate when the folder is
                    ' missing but the entry is already listed from earlier.
                    If Not Directory.Exists(AppHost.AccountSettingsStore.ColumnMappingTemplatesPath) Or Not ColumnMappingCombo.Items.Contains(Strings2.dcm()) Then
                        Try
                            If Not ColumnMappingCombo.Items.Contains(Strings2.dcm()) Then
                                ' All file and folder date and author fields are imported in this
                                ' default. Dates are BasedOnColumn and authors are FixedValue;
                                ' content types use CreateNew, and check-in comments use a fixed
                                ' value.
                                columnMappingSettings = MappingSettings.GetDefaultMappingSettings(Strings2.dcm())

                                columnMappingSettings.MetadataSettings.ImportFileCreatedDate = True
                                columnMappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.BasedOnColumn
                                columnMappingSettings.MetadataSettings.FileCreatedDate = Strings2.ekd()
                                columnMappingSettings.MetadataSettings.AlternateFileCreatedDate = Strings2.emz()
                                columnMappingSettings.MetadataSettings.ImportFileModifiedDate = True
                                columnMappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.BasedOnColumn
                                columnMappingSettings.MetadataSettings.FileModifiedDate = Strings2.eke()
                                columnMappingSettings.MetadataSettings.AlternateFileModifiedDate = Strings2.emz()

                                columnMappingSettings.MetadataSettings.ImportFolderCreatedDate = True
                                columnMappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.BasedOnColumn
                                columnMappingSettings.MetadataSettings.FolderCreatedDate = Strings2.ekd()
                                columnMappingSettings.MetadataSettings.AlternateFolderCreatedDate = Strings2.emz()
                                columnMappingSettings.MetadataSettings.ImportFolderModifiedDate = True
                                columnMappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.BasedOnColumn
                                columnMappingSettings.MetadataSettings.FolderModifiedDate = Strings2.eke()
                                columnMappingSettings.MetadataSettings.AlternateFolderModifiedDate = Strings2.emz()

                                columnMappingSettings.MetadataSettings.ImportFileCreatedBy = True
                                columnMappingSettings.MetadataSettings.FileCreatedBy = Strings2.ekc()
                                columnMappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.FixedValue
                                columnMappingSettings.MetadataSettings.AlternateFileCreatedBy = Strings2.emz()
                                columnMappingSettings.MetadataSettings.ImportFolderCreatedBy = True
                                columnMappingSettings.MetadataSettings.FolderCreatedBy = Strings2.ekc()
                                columnMappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.FixedValue
                                columnMappingSettings.MetadataSettings.AlternateFolderCreatedBy = Strings2.emz()
                                columnMappingSettings.MetadataSettings.ImportFileModifiedBy = True
                                columnMappingSettings.MetadataSettings.FileModifiedBy = Strings2.ekf()
                                columnMappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.FixedValue
                                columnMappingSettings.MetadataSettings.AlternateFileModifiedBy = Strings2.emz()
                                columnMappingSettings.MetadataSettings.ImportFolderModifiedBy = True
                                columnMappingSettings.MetadataSettings.FolderModifiedBy = Strings2.ekf()
                                columnMappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.FixedValue
                                columnMappingSettings.MetadataSettings.AlternateFolderModifiedBy = Strings2.emz()


                                columnMappingSettings.MetadataSettings.FileContentType = Strings2.eok()
                                columnMappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.CreateNew
                                columnMappingSettings.MetadataSettings.AlternateFileContentType = Strings2.emz()
                                columnMappingSettings.MetadataSettings.FolderContentType = Strings2.eok()
                                columnMappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.CreateNew
                                columnMappingSettings.MetadataSettings.AlternateFolderContentType = Strings2.emz()

                                columnMappingSettings.MetadataSettings.CheckInComments = Strings2.eof()
                                columnMappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.FixedValue
                                columnMappingSettings.MetadataSettings.AlternateCheckInComments = Strings2.emz()


                                columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = Strings2.fdo()
                                columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.BasedOnColumn
                                columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
                                columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = Strings2.emz()

                                ' The template is saved before its name is added, so the entry
                                ' appears only if saving did not throw.
                                columnMappingSettings.SaveMappingSettings()
                                ColumnMappingCombo.Items.Add(Strings2.dcm())
                            End If
                            ColumnMappingCombo.SelectedIndex = ColumnMappingCombo.FindStringExact(Strings2.dcm())
                        Catch ex As Exception
                            Logging.LogManager.GetLogger().WriteToLog(Strings2.fyg(), Strings2.fyh(), ex.Message)
                        End Try
                    End If

                    ' This template is rebuilt and saved on every pass, whether or not it already
                    ' exists. Its old entry is removed first, so the name appears once, at the end
                    ' of the list.
                    Try
                        If ColumnMappingCombo.Items.Contains(Strings2.dcn()) Then
                            ColumnMappingCombo.Items.Remove(Strings2.dcn())
                        End If
                        columnMappingSettings = MappingSettings.GetDefaultMappingSettings(Strings2.dcn())
                        columnMappingSettings.MetadataSettings.ImportFileCreatedDate = True

                        columnMappingSettings.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.BasedOnColumn

                        columnMappingSettings.MetadataSettings.FileCreatedDate = Strings2.ekd()
                        columnMappingSettings.MetadataSettings.AlternateFileCreatedDate = Strings2.emz()


                        ' Unlike the Strings2.dcm() template, file modified date and file modified
                        ' by are not imported and use DoNotModify. Folder values are imported the
                        ' same way as in that template.
                        columnMappingSettings.MetadataSettings.ImportFileModifiedDate = False
                        columnMappingSettings.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.DoNotModify

                        columnMappingSettings.MetadataSettings.FileModifiedDate = Strings2.eke()
                        columnMappingSettings.MetadataSettings.AlternateFileModifiedDate = Strings2.emz()

                        columnMappingSettings.MetadataSettings.ImportFolderCreatedDate = True
                        columnMappingSettings.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.BasedOnColumn

                        columnMappingSettings.MetadataSettings.FolderCreatedDate = Strings2.ekd()
                        columnMappingSettings.MetadataSettings.AlternateFolderCreatedDate = Strings2.emz()

                        columnMappingSettings.MetadataSettings.ImportFolderModifiedDate = True
                        columnMappingSettings.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.BasedOnColumn

                        columnMappingSettings.MetadataSettings.FolderModifiedDate = Strings2.eke()
                        columnMappingSettings.MetadataSettings.AlternateFolderModifiedDate = Strings2.emz()

                        columnMappingSettings.MetadataSettings.ImportFileCreatedBy = True
                        columnMappingSettings.MetadataSettings.FileCreatedBy = Strings2.ekc()
                        columnMappingSettings.MetadataSettings.FileCreatedByOptions = SystemUserUpdateOptions.FixedValue
                        columnMappingSettings.MetadataSettings.AlternateFileCreatedBy = Strings2.emz()
                        columnMappingSettings.MetadataSettings.ImportFolderCreatedBy = True
                        columnMappingSettings.MetadataSettings.FolderCreatedBy = Strings2.ekc()
                        columnMappingSettings.MetadataSettings.FolderCreatedByOptions = SystemUserUpdateOptions.FixedValue
                        columnMappingSettings.MetadataSettings.AlternateFolderCreatedBy = Strings2.emz()

                        columnMappingSettings.MetadataSettings.ImportFileModifiedBy = False
                        columnMappingSettings.MetadataSettings.FileModifiedBy = Strings2.ekf()
                        columnMappingSettings.MetadataSettings.FileModifiedByOptions = SystemUserUpdateOptions.DoNotModify
                        columnMappingSettings.MetadataSettings.AlternateFileModifiedBy = Strings2.emz()
                        columnMappingSettings.MetadataSettings.ImportFolderModifiedBy = True
                        columnMappingSettings.MetadataSettings.FolderModifiedBy = Strings2.ekf()
                        columnMappingSettings.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.FixedValue
                        columnMappingSettings.MetadataSettings.AlternateFolderModifiedBy = Strings2.emz()

                        columnMappingSettings.MetadataSettings.FileContentType = Strings2.eok()
                        columnMappingSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.CreateNew
                        columnMappingSettings.MetadataSettings.AlternateFileContentType = Strings2.emz()
                        columnMappingSettings.MetadataSettings.FolderContentType = Strings2.eok()
                        columnMappingSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.CreateNew
                        columnMappingSettings.MetadataSettings.AlternateFolderContentType = Strings2.emz()

                        columnMappingSettings.MetadataSettings.CheckInComments = Strings2.eof()
                        columnMappingSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.FixedValue
                        columnMappingSettings.MetadataSettings.AlternateCheckInComments = Strings2.emz()


                        columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = Strings2.fdo()
                        columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.BasedOnColumn
                        columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = True
                        columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = Strings2.emz()

                        columnMappingSettings.SaveMappingSettings()

                        ' The entry is added only after a successful save. If anything above
                        ' throws, the entry removed earlier stays absent from the list.
                        ColumnMappingCombo.Items.Add(Strings2.dcn())
                    Catch ex As Exception
                        Logging.LogManager.GetLogger().WriteToLog(Strings2.fyg(), Strings2.fyh(), Strings2.fyi(), ex.Message)
                    End Try

                    ' Reads PermissionMappingCombo, which only the Strings2.dtf() branch fills, so
                    ' this check relies on that branch having run. Load and
                    ' EditTemplatesButton_Click queue dtf first.
                    If Not Directory.Exists(AppHost.AccountSettingsStore.UserMappingTemplatesPath) Or Not PermissionMappingCombo.Items.Contains(Strings2.dcm()) Then

                        If Not PermissionMappingCombo.Items.Contains(Strings2.dcm()) Then
                            ' The default permission template gets four permission pairs. The
                            ' three Boolean arguments here match the ones passed to
                            ' SaveMappingSettings below.
                            permissionMappingSettings = UserMappingSettings.GetDefaultMappingSettings(Strings2.dcm(), False, False, True)
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fyj(), Strings2.ddh()))
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fyk(), Strings2.fyl()))
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fym(), Strings2.fyn()))
                            permissionMappingSettings.PermissionsMapping.PermissionsList.Add(New MappingPermissions(Strings2.fyo(), Strings2.ddj()))

                            permissionMappingSettings.SaveMappingSettings(False, False, True)
                            PermissionMappingCombo.Items.Add(Strings2.dcm())
                        End If
                        ' Load or EditTemplatesButton_Click may later replace this selection with
                        ' the saved or previous choice.
                        PermissionMappingCombo.SelectedIndex = PermissionMappingCombo.FindStringExact(Strings2.dcm())
                    End If
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(Strings2.fyg(), Strings2.fyp(), ex.Message)
                Finally
                    ' Hidden in Finally, so the indicator also turns off after an error has been
                    ' logged.
                    processStatusUpdater.ShowAsyncProcessGif = False

                End Try
            ' Resets four combos to a single Strings2.fyq() item, then appends the folder
            ' contents. This is what guarantees the placeholder sits at index 0, which Load, Save
            ' and the hint label rely on.
            Case Strings2.dtf()
                Try
                    processStatusUpdater.ClearStatus(Strings2.fye())
                    processStatusUpdater.ShowAsyncProcessGif = True

                    DomainTemplateCombo.Items.Clear()
                    DomainTemplateCombo.Items.Add(Strings2.fyq())

                    UserTemplateCombo.Items.Clear()
                    UserTemplateCombo.Items.Add(Strings2.fyq())

                    ListCreationOptionCombo.Items.Clear()
                    ListCreationOptionCombo.Items.Add(Strings2.fyq())

                    PermissionMappingCombo.Items.Clear()
                    PermissionMappingCombo.Items.Add(Strings2.fyq())

                    ' A missing domain folder or an empty one leaves only the placeholder. Listed
                    ' names have Strings2.fht() removed.
                    If Directory.Exists(AppHost.AccountSettingsStore.DomainPath) Then
                        Dim files() As String
                        files = Directory.GetFiles(AppHost.AccountSettingsStore.DomainPath)
                        If files.Length > 0 Then
                            For Each fileName As String In files
                                Dim oFileInfo As New System.IO.FileInfo(fileName)
                                Dim sFileName As String
                                sFileName = oFileInfo.Name
                                sFileName = sFileName.Replace(Strings2.fht(), "")
                                DomainTemplateCombo.Items.Add(sFileName)
                            Next

                        End If
                    End If

                    If Directory.Exists(AppHost.AccountSettingsStore.UserMappingTemplatesPath) Then

                        Dim files() As String
                        files = Directory.GetFiles(AppHost.AccountSettingsStore.UserMappingTemplatesPath)

                        If files.Length > 0 Then
                            For Each fileName As String In files
                                Dim oFileInfo As New System.IO.FileInfo(fileName)
                                Dim sFileName As String
                                ' Only the last extension is dropped: a file "a.b.c" is shown as
                                ' "a.b".
                                sFileName = System.IO.Path.GetFileNameWithoutExtension(oFileInfo.Name)
                                PermissionMappingCombo.Items.Add(sFileName)
                            Next
                        End If
                    End If

                    If Directory.Exists(AppHost.AccountSettingsStore.ListCreationOptionTemplatesPath) Then
                        Dim files() As String
                        files = Directory.GetFiles(AppHost.AccountSettingsStore.ListCreationOptionTemplatesPath)

                        If files.Length > 0 Then
                            For Each fileName As String In files
                                Dim oFileInfo As New System.IO.FileInfo(fileName)
                                Dim sFileName As String
                                sFileName = System.IO.Path.GetFileNameWithoutExtension(oFileInfo.Name)
                                ListCreationOptionCombo.Items.Add(sFileName)
                            Next

                        End If
                    End If
                    If Directory.Exists(AppHost.AccountSettingsStore.ListColumnCreationTemplatesPath) Then
                        Dim files() As String
                        files = Directory.GetFiles(AppHost.AccountSettingsStore.ListColumnCreationTemplatesPath)

                        If files.Length > 0 Then
                            For Each fileName As String In files
                                Dim oFileInfo As New System.IO.FileInfo(fileName)
                                Dim sFileName As String
                                ' The user template list is filled from the list column creation
                                ' templates folder, with Strings2.fht() removed from each name.
                                sFileName = oFileInfo.Name
                                sFileName = sFileName.Replace(Strings2.fht(), "")
                                UserTemplateCombo.Items.Add(sFileName)
                            Next

                        End If
                    End If
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(Strings2.fyg(), Strings2.fyh(), ex.Message)
                Finally
                    ' Forces the four combos to the placeholder even after an error. Callers must
                    ' reselect afterwards, as Load and EditTemplatesButton_Click do. If this
                    ' branch runs after fyd, it also overrides the permission selection made
                    ' there.
                    DomainTemplateCombo.SelectedIndex = 0
                    UserTemplateCombo.SelectedIndex = 0
                    ListCreationOptionCombo.SelectedIndex = 0
                    PermissionMappingCombo.SelectedIndex = 0
                    processStatusUpdater.ShowAsyncProcessGif = False
                End Try
        End Select

    End Sub
    ''' <summary>
    ''' Holds the MappingSettings most recently built or loaded. The fyd branch reuses it for both
    ''' default templates, and ColumnMappingCombo_SelectionChanged replaces it with the selected
    ''' template's settings.
    ''' </summary>
    Private columnMappingSettings As Pelvera.XPlica.MappingSettings
    ''' <summary>
    ''' Loads settings for the selected template name and marks the page dirty. It reads
    ''' SelectedItem, so an item must be selected when it runs.
    ''' </summary>
    Private Sub ColumnMappingCombo_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selectedColumnMappingTemplate As String
        selectedColumnMappingTemplate = ColumnMappingCombo.SelectedItem.ToString()
        columnMappingSettings = MappingSettings.GetDefaultMappingSettings(ColumnMappingCombo.SelectedItem.ToString())
        IsDirty = True


    End Sub
    ''' <summary>
    ''' Used only by the fyd branch to build and save the default permission template.
    ''' </summary>
    Private permissionMappingSettings As Pelvera.XPlica.UserMappingSettings
    ''' <summary>
    ''' Shows the dialog modally with this page as owner. Using disposes it once it closes.
    ''' </summary>
    Private Sub CheckServiceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckServiceButton.Click

        Using frmCheckWSAvbty As New Pelvera.XPlica.UIManagement.Dialogs.CheckWebServiceExistenceDialog
            frmCheckWSAvbty.ShowDialog(Me)
        End Using
    End Sub


    ''' <summary>
    ''' Captures the current texts first, because the reload clears every combo and resets four of
    ''' them to index 0. Afterwards each combo is reselected by its old text, falling back to index
    ''' 0 if the template was renamed or deleted in the editor.
    ''' </summary>
    Private Sub EditTemplatesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTemplatesButton.Click

        Dim selectedUserTemplate As String = UserTemplateCombo.Text
        Dim selectedDomainTemplate As String = DomainTemplateCombo.Text
        Dim selectedColumnMappingTemplate As String = ColumnMappingCombo.Text
        Dim selectedListCreationOption As String = ListCreationOptionCombo.Text
        Dim selectedPermissionTemplate As String = PermissionMappingCombo.Text


        ' The editor is modal, so the reload below starts only after it closes.
        Using templateForm As New ActivityLogExport.MappingSettingsForm(True)
            templateForm.ShowDialog(Me)
        End Using

        processStatusUpdater.AddOrUpdate(Me, Strings2.dtf(), Nothing)
        processStatusUpdater.AddOrUpdate(Me, Strings2.fyd(), Nothing)

        ' For this combo, the fallback index 0 is the first listed file rather than a placeholder,
        ' because this combo has none.
        ColumnMappingCombo.SelectedIndex = ColumnMappingCombo.FindStringExact(selectedColumnMappingTemplate)
        If ColumnMappingCombo.SelectedIndex = -1 Then
            ColumnMappingCombo.SelectedIndex = 0
        End If
        UserTemplateCombo.SelectedIndex = UserTemplateCombo.FindStringExact(selectedUserTemplate)
        If UserTemplateCombo.SelectedIndex = -1 Then
            UserTemplateCombo.SelectedIndex = 0
        End If
        DomainTemplateCombo.SelectedIndex = DomainTemplateCombo.FindStringExact(selectedDomainTemplate)
        If DomainTemplateCombo.SelectedIndex = -1 Then
            DomainTemplateCombo.SelectedIndex = 0
        End If
        PermissionMappingCombo.SelectedIndex = PermissionMappingCombo.FindStringExact(selectedPermissionTemplate)
        If PermissionMappingCombo.SelectedIndex = -1 Then
            PermissionMappingCombo.SelectedIndex = 0
        End If
        ListCreationOptionCombo.SelectedIndex = ListCreationOptionCombo.FindStringExact(selectedListCreationOption)
        If ListCreationOptionCombo.SelectedIndex = -1 Then
            ListCreationOptionCombo.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The hint stays visible only while the placeholder at index 0 is selected, the same rule Load
    ''' applies.
    ''' </summary>
    Private Sub ListCreationOptionCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListCreationOptionCombo.SelectedIndexChanged
        If ListCreationOptionCombo.SelectedIndex = 0 Then
            Me.ListCreationHintLabel.Visible = True
        Else
            Me.ListCreationHintLabel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Runs on every index change, including those made by Load and by the reload. The text is
    ''' compared ignoring case, so the panel is disabled for either generated template however its
    ''' name is cased.
    ''' </summary>
    Private Sub ColumnMappingCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnMappingCombo.SelectedIndexChanged

        If String.Equals(ColumnMappingCombo.Text, Strings2.dcm(), _
                         StringComparison.InvariantCultureIgnoreCase) OrElse _
           String.Equals(ColumnMappingCombo.Text, Strings2.dcn(), _
                         StringComparison.InvariantCultureIgnoreCase) Then
            Me.MappingModePanel.Enabled = False
        Else
            Me.MappingModePanel.Enabled = True
        End If
    End Sub
End Class
End Namespace
