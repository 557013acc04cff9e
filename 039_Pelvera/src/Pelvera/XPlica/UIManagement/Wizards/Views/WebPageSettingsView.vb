' Shows a migration task's site-level and list-level options as check boxes on one wizard page and
' copies them between the boxes and a TaskSettings object shared with the caller. Load turns enum
' and Boolean settings into box states, and Save turns the boxes back into settings, filling
' dependent fields with fixed values along the way. Two "select all" boxes follow their groups
' through CheckedChanged handlers that share the _isTriggered guard, which stops the handlers from
' re-entering each other. The navigation properties answer the wizard host from the Navigator's
' neighbouring view names. The exclusion buttons open ExclusionList dialogs on the same settings
' object, and Save later reads its Views and Columns collections.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model.MetadataSettings
Imports Pelvera.XPlica.Exporting.Model.WebParts
Imports Pelvera.XPlica.Exporting.Model.SPPermissionSettings

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' Wizard page whose Load and Save overrides map the settings in both directions, and whose
''' IWizardViewTransition members steer navigation.
''' </summary>
Friend Class WebPageSettingsView
    Inherits FormView
    Implements IWizardViewTransition

#Region "Private Fields"

    ''' <summary>
    ''' The settings object passed into the constructor; Save writes into it in place rather than
    ''' into a copy. When it is Nothing, Load and Save skip all mapping and only call the base
    ''' class.
    ''' </summary>
    Private _tasksettings As Exporting.Model.TaskSettings
    Private _isnew As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard shared by the site and list groups. While it is True, the group handlers
    ''' skip recomputing their select-all box, and the select-all handlers skip pushing their state
    ''' into the group.
    ''' </summary>
    Private _isTriggered As Boolean = False

#End Region

#Region "Constructor"
    ''' <summary>
    ''' The settings are stored before InitializeComponent, and the icons are assigned after it,
    ''' because the picture boxes exist only once InitializeComponent has run.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        _tasksettings = settings
        Me.InitializeComponent()
        ' Turns the system Information icon into a 16x16 bitmap for each of the two picture boxes.
        Me.imgSelectedSite.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
        Me.ListRootPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
    End Sub
#End Region

#Region "Other Methods"
    Public Overrides Sub Load()
        Try
            Me.IsDirty = True
            ' Each box assignment below raises CheckedChanged, which can ripple into the
            ' select-all boxes, so window painting is locked for the whole mapping. The Finally
            ' block releases the lock with IntPtr.Zero even if a setting throws.
            Pelvera.Windows.Application.UI.Native.GridView.LockWindowUpdate(Me.Handle)
            If Not _tasksettings Is Nothing Then

                'Webpage settings
                If _tasksettings.WebPageOption.MasterPageOption = Exporting.Model.WebPageOptions.MasterPageOptions.DoesMigrateMasterPages Then
                    Me.chkMasterPages.Checked = True
                Else
                    Me.chkMasterPages.Checked = False
                End If
                If _tasksettings.WebPageOption.ThemeOption = Exporting.Model.WebPageOptions.ThemeOptions.DoesMigrateThemes Then
                    Me.chkThemes.Checked = True
                Else
                    Me.chkThemes.Checked = False
                End If
                If _tasksettings.WebPageOption.HomePageOption = Exporting.Model.WebPageOptions.HomePageOptions.DoesMigrateHomePages Then
                    Me.chkHomePage.Checked = True
                Else
                    Me.chkHomePage.Checked = False
                End If
                If _tasksettings.WebPageOption.RetainTopLinks = True Then
                    Me.TopLinksCheckBox.Checked = True
                Else
                    Me.TopLinksCheckBox.Checked = False
                End If
                If _tasksettings.WebPageOption.RetainQuickLaunch = True Then
                    Me.QuickLaunchCheckBox.Checked = True
                Else
                    Me.QuickLaunchCheckBox.Checked = False
                End If
                If _tasksettings.WebPageOption.MigrateContentTypes = True Then
                    Me.ChkSiteContentTypes.Checked = True
                Else
                    Me.ChkSiteContentTypes.Checked = False
                End If
                If _tasksettings.WebPageOption.MigrateRootDocuments = True Then
                    Me.chkSiteRootDocuments.Checked = True
                Else
                    Me.chkSiteRootDocuments.Checked = False
                End If

                'List category
                If _tasksettings.ListOption.RetainQuickLaunch = True Then
                    Me.ListQuickCheckBox.Checked = True
                Else
                    Me.ListQuickCheckBox.Checked = False
                End If
                If _tasksettings.ListOption.MigrateRootDocuments = True Then
                    Me.chkListRootDocuments.Checked = True
                Else
                    Me.chkListRootDocuments.Checked = False
                End If

                'Webparts categoty
                If _tasksettings.Webparts.option = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts Then
                    ' A task whose IsUpgradedTask is False shows both web part boxes checked
                    ' whenever web parts are migrated, whatever optionType holds. For example,
                    ' Save stores SiteOption when only chkWebparts is ticked, but for a
                    ' non-upgraded task that setting reloads with chkListWebPart ticked too.
                    If (_tasksettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.AllWebpart) OrElse _tasksettings.IsUpgradedTask = False Then
                        Me.chkWebparts.Checked = True
                        Me.chkListWebPart.Checked = True
                    ElseIf _tasksettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.SiteOption Then
                        Me.chkWebparts.Checked = True
                        Me.chkListWebPart.Checked = False
                    ElseIf _tasksettings.Webparts.optionType = Pelvera.XPlica.Exporting.Model.WebParts.WebpartOptionsType.ListOption Then
                        Me.chkWebparts.Checked = False
                        Me.chkListWebPart.Checked = True
                    Else
                        Me.chkWebparts.Checked = False
                        Me.chkListWebPart.Checked = False
                    End If
                Else
                    Me.chkWebparts.Checked = False
                    Me.chkListWebPart.Checked = False
                End If


                'start Workflow category
                If _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows Then
                    Me.chkWorkflows.Checked = True
                    Me.chkWorkflowHistory.Checked = _tasksettings.SharePointContentOptions.SiteWorkflowHistory
                ElseIf _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DontMigrateAnyWorkflows Then
                    Me.chkWorkflows.Checked = False
                End If

                ' Only DoesMigrateWorkflows combined with a known WorkflowType ticks any box.
                ' Every other combination lands in the Else branch, which clears both workflow
                ' boxes but leaves the history boxes as they were; those boxes are then disabled
                ' through the workflow handlers.
                If _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows AndAlso _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.Both Then
                    Me.chkWorkflows.Checked = True
                    Me.chkListWorkflows.Checked = True
                    Me.chkWorkflowHistory.Checked = _tasksettings.SharePointContentOptions.SiteWorkflowHistory
                    Me.chkListWorkflowHistory.Checked = _tasksettings.SharePointContentOptions.ListWorkflowHistory
                ElseIf _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows AndAlso _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.SiteOnly Then
                    Me.chkWorkflows.Checked = True
                    Me.chkListWorkflows.Checked = False
                    Me.chkWorkflowHistory.Checked = _tasksettings.SharePointContentOptions.SiteWorkflowHistory
                ElseIf _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows AndAlso _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.ListOnly Then
                    Me.chkWorkflows.Checked = False
                    Me.chkListWorkflows.Checked = True
                    Me.chkListWorkflowHistory.Checked = _tasksettings.SharePointContentOptions.ListWorkflowHistory
                Else
                    Me.chkWorkflows.Checked = False
                    Me.chkListWorkflows.Checked = False
                End If


                'Alert category

                If _tasksettings.SharePointContentOptions.AlertOption = Exporting.Model.SPContentOptions.AlertOptions.DoesMigrateAlerts Then
                    Me.chkAlerts.Checked = True
                Else
                    Me.chkAlerts.Checked = False
                End If

                'permission category

                If _tasksettings.PermissionSettings.option = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission Then
                    If _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.SiteAndListOption Then
                        chkPermissions.Checked = True
                        chkListPermission.Checked = True
                    ElseIf _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.SiteOption Then
                        chkPermissions.Checked = True
                        chkListPermission.Checked = False
                    ElseIf _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.ListOption Then
                        chkPermissions.Checked = False
                        chkListPermission.Checked = True
                    Else
                        chkPermissions.Checked = False
                        chkListPermission.Checked = False
                    End If
                Else
                    Me.chkPermissions.Checked = False
                    Me.chkListPermission.Checked = False
                End If

                'Metadata setting
                If _tasksettings.Metadata.ExportSharePointColumns <> Exporting.Model.ExportSharePointColumnsOptions._False Then
                    Me.ChkColumns.Checked = True
                    If _tasksettings.Metadata.ExportSharePointColumns <> Exporting.Model.ExportSharePointColumnsOptions.ExcludeSharePointColumns Then
                        _tasksettings.Metadata.doesExcludeColumns = False
                    End If
                Else
                    Me.ChkColumns.Checked = False
                End If

                ' Same rule for views: any mode other than ExcludeSharePointViews resets
                ' doesExcludeViews to False on the shared settings object.
                If _tasksettings.Metadata.ExportSharePointViews <> Exporting.Model.ExportSharePointViewsOptions._False Then
                    Me.chkViews.Checked = True
                    If _tasksettings.Metadata.ExportSharePointViews <> Exporting.Model.ExportSharePointViewsOptions.ExcludeSharePointViews Then
                        _tasksettings.Metadata.doesExcludeViews = False
                    End If
                Else
                    Me.chkViews.Checked = False
                End If

                'File retain category

                If _tasksettings.ListOption.RetainListItemID = True Then
                    Me.chkRetainListItemID.Checked = True
                Else
                    Me.chkRetainListItemID.Checked = False
                End If

                If _tasksettings.ListOption.RetainDocumentId = True Then
                    Me.chkRetainDocumentID.Checked = True
                Else
                    Me.chkRetainDocumentID.Checked = False
                End If

                If _tasksettings.SiteOptions.ActivateFeature = True Then
                    Me.ChkFeatures.Checked = True
                Else
                    Me.ChkFeatures.Checked = False
                End If
                ' ChkContentTypes reads the list-level MigrateContentTypes, while
                ' ChkSiteContentTypes above reads the WebPageOption one; the two settings are
                ' separate.
                If _tasksettings.ListOption.MigrateContentTypes = True Then
                    Me.ChkContentTypes.Checked = True
                Else
                    Me.ChkContentTypes.Checked = False
                End If

            End If

        Catch ex As Exception
            ' The exception is logged with its message only and is not rethrown. Boxes set before
            ' the failure keep their new states, and later boxes keep whatever state they had.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.avv, ba.Д, ex.Message)
        Finally
            Pelvera.Windows.Application.UI.Native.GridView.LockWindowUpdate(IntPtr.Zero)
            ' Runs in Finally after the paint lock is released, so the base Load happens whether
            ' or not the mapping succeeded.
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Accepts every combination of boxes, including all of them unchecked, and marks the view
    ''' dirty each time it is asked.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Me.IsDirty = True
        Return True
    End Function
    Public Overrides Sub Save()

        Try
            If Not _tasksettings Is Nothing Then

                'web Page
                If chkMasterPages.Checked Then

                    _tasksettings.WebPageOption.MasterPageOption = Exporting.Model.WebPageOptions.MasterPageOptions.DoesMigrateMasterPages
                Else
                    _tasksettings.WebPageOption.MasterPageOption = Exporting.Model.WebPageOptions.MasterPageOptions.DontMigrateMasterPages
                End If

                If chkThemes.Checked Then

                    _tasksettings.WebPageOption.ThemeOption = Exporting.Model.WebPageOptions.ThemeOptions.DoesMigrateThemes
                Else
                    _tasksettings.WebPageOption.ThemeOption = Exporting.Model.WebPageOptions.ThemeOptions.DontMigrateThemes
                End If

                If chkHomePage.Checked Then

                    _tasksettings.WebPageOption.HomePageOption = Exporting.Model.WebPageOptions.HomePageOptions.DoesMigrateHomePages
                Else
                    _tasksettings.WebPageOption.HomePageOption = Exporting.Model.WebPageOptions.HomePageOptions.DontMigrateHomePages
                End If

                If Me.TopLinksCheckBox.Checked Then

                    _tasksettings.WebPageOption.RetainTopLinks = True
                Else
                    _tasksettings.WebPageOption.RetainTopLinks = False
                End If

                If Me.QuickLaunchCheckBox.Checked Then

                    _tasksettings.WebPageOption.RetainQuickLaunch = True
                Else
                    _tasksettings.WebPageOption.RetainQuickLaunch = False
                End If

                'content type option showing in Site content type
                If Me.ChkSiteContentTypes.Checked Then
                    _tasksettings.WebPageOption.MigrateContentTypes = True
                Else
                    _tasksettings.WebPageOption.MigrateContentTypes = False
                End If

                'root document option showing in Site root documents
                If Me.chkSiteRootDocuments.Checked Then
                    _tasksettings.WebPageOption.MigrateRootDocuments = True
                Else
                    _tasksettings.WebPageOption.MigrateRootDocuments = False
                End If

                ''List setting


                'QuickLaunchCheckBox
                If Me.ListQuickCheckBox.Checked Then

                    _tasksettings.ListOption.RetainQuickLaunch = True
                Else
                    _tasksettings.ListOption.RetainQuickLaunch = False
                End If


                If Me.chkListRootDocuments.Checked Then
                    _tasksettings.ListOption.MigrateRootDocuments = True
                Else
                    _tasksettings.ListOption.MigrateRootDocuments = False
                End If


                'Site setting

                If Me.ChkFeatures.Checked Then
                    _tasksettings.SiteOptions.ActivateFeature = True
                Else
                    _tasksettings.SiteOptions.ActivateFeature = False
                End If


                'start Webpart category
                If chkWebparts.Checked And chkListWebPart.Checked Then

                    _tasksettings.Webparts.option = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.optionType = Exporting.Model.WebParts.WebpartOptionsType.AllWebpart
                    _tasksettings.Webparts.landingPage = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.formWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.pageWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.listViewWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                ElseIf chkWebparts.Checked Then

                    _tasksettings.Webparts.option = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.optionType = Exporting.Model.WebParts.WebpartOptionsType.SiteOption
                    _tasksettings.Webparts.landingPage = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.formWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.pageWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.listViewWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts

                ElseIf chkListWebPart.Checked Then
                    _tasksettings.Webparts.option = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.optionType = Exporting.Model.WebParts.WebpartOptionsType.ListOption
                    _tasksettings.Webparts.landingPage = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.formWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.pageWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts
                    _tasksettings.Webparts.listViewWebparts = Exporting.Model.WebParts.WebpartOptions.MigrateWebparts

                Else
                    _tasksettings.Webparts.option = Exporting.Model.WebParts.WebpartOptions.DontMigrateWebparts
                    _tasksettings.Webparts.optionType = Exporting.Model.WebParts.WebpartOptionsType.NoOption
                    _tasksettings.Webparts.landingPage = Exporting.Model.WebParts.WebpartOptions.DontMigrateWebparts
                    _tasksettings.Webparts.formWebparts = Exporting.Model.WebParts.WebpartOptions.DontMigrateWebparts
                    _tasksettings.Webparts.pageWebparts = Exporting.Model.WebParts.WebpartOptions.DontMigrateWebparts
                    _tasksettings.Webparts.listViewWebparts = Exporting.Model.WebParts.WebpartOptions.DontMigrateWebparts
                    _tasksettings.Webparts.webPartAction = Exporting.Model.WebParts.ExistingWebpartSettings.AskMe

                End If


                '' start Workflow category
                If chkWorkflows.Checked AndAlso chkListWorkflows.Checked Then

                    _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows
                    _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.Both
                    _tasksettings.SharePointContentOptions.SiteWorkflowHistory = Me.chkWorkflowHistory.Checked
                    _tasksettings.SharePointContentOptions.ListWorkflowHistory = Me.chkListWorkflowHistory.Checked


                ElseIf chkWorkflows.Checked Then

                    _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows
                    _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.SiteOnly
                    _tasksettings.SharePointContentOptions.SiteWorkflowHistory = Me.chkWorkflowHistory.Checked

                ElseIf chkListWorkflows.Checked Then

                    _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DoesMigrateWorkflows
                    _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.ListOnly
                    _tasksettings.SharePointContentOptions.ListWorkflowHistory = Me.chkListWorkflowHistory.Checked

                Else
                    _tasksettings.SharePointContentOptions.WorkflowType = Exporting.Model.SPContentOptions.WorkflowTypes.Both
                    _tasksettings.SharePointContentOptions.WorkflowOption = Exporting.Model.SPContentOptions.WorkflowSettings.DontMigrateAnyWorkflows
                    _tasksettings.SharePointContentOptions.ExistingWorkflows = Exporting.Model.SPContentOptions.WorkflowsConflict.Askme

                End If

                'Start Alert category
                If Me.chkAlerts.Checked Then
                    _tasksettings.SharePointContentOptions.AlertOption = Exporting.Model.SPContentOptions.AlertOptions.DoesMigrateAlerts
                Else
                    _tasksettings.SharePointContentOptions.AlertOption = Exporting.Model.SPContentOptions.AlertOptions.DontMigrateAlerts
                    _tasksettings.SharePointContentOptions.ExistingAlerts = Exporting.Model.SPContentOptions.AlertsConflict.Askme
                End If

                'start permission category
                If chkPermissions.Checked And chkListPermission.Checked Then

                    _tasksettings.PermissionSettings.option = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission
                    _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.SiteAndListOption
                    _tasksettings.PermissionSettings.migrateRoles = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission
                    _tasksettings.PermissionSettings.migrateUserAndUserGroups = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission

                ElseIf chkPermissions.Checked Then

                    _tasksettings.PermissionSettings.option = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission
                    _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.SiteOption
                    _tasksettings.PermissionSettings.migrateRoles = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission
                    _tasksettings.PermissionSettings.migrateUserAndUserGroups = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission

                ElseIf chkListPermission.Checked Then

                    _tasksettings.PermissionSettings.option = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission
                    _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.ListOption
                    _tasksettings.PermissionSettings.migrateRoles = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission
                    _tasksettings.PermissionSettings.migrateUserAndUserGroups = Exporting.Model.SPPermissionSettings.PermissionOption.MigratePermission

                Else
                    _tasksettings.PermissionSettings.option = Exporting.Model.SPPermissionSettings.PermissionOption.DontMigratePermission
                    _tasksettings.PermissionSettings.optionType = Exporting.Model.SPPermissionSettings.PermissionOptionType.NoOption
                    _tasksettings.PermissionSettings.migrateRoles = Exporting.Model.SPPermissionSettings.PermissionOption.DontMigratePermission
                    _tasksettings.PermissionSettings.migrateRolesIfAvailable = Exporting.Model.SPPermissionSettings.updateObjectsOption.AlwasyUpdate
                    _tasksettings.PermissionSettings.migrateUserAndUserGroups = Exporting.Model.SPPermissionSettings.PermissionOption.DontMigratePermission
                    _tasksettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = Exporting.Model.SPPermissionSettings.updateObjectsOption.AlwasyUpdate

                End If


                'metadata categoty
                If Me.chkViews.Checked = True Then

                    If _tasksettings.Metadata.doesExcludeViews = True AndAlso _tasksettings.Metadata.Views.Count > 0 Then 'If user excludes only few Views
                        _tasksettings.Metadata.ExportSharePointViews = Exporting.Model.ExportSharePointViewsOptions.ExcludeSharePointViews

                    ElseIf _tasksettings.Metadata.doesExcludeViews = False AndAlso _tasksettings.Metadata.Views.Count > 0 Then
                        _tasksettings.Metadata.ExportSharePointViews = Exporting.Model.ExportSharePointViewsOptions.ExportSelectedSharePointViews

                    Else
                        _tasksettings.Metadata.ExportSharePointViews = Exporting.Model.ExportSharePointViewsOptions.ExportAllSharePointViews

                    End If

                Else
                    _tasksettings.Metadata.ExportSharePointViews = Exporting.Model.ExportSharePointViewsOptions._False
                    _tasksettings.Metadata.viewOption = Exporting.Model.MetadataSettings.ExistingViewSettingsOptions.Askme
                End If

                ' Uses the same three-way choice as views, driven by doesExcludeColumns and
                ' Columns.Count.
                If Me.ChkColumns.Checked = True Then

                    If _tasksettings.Metadata.doesExcludeColumns = True AndAlso _tasksettings.Metadata.Columns.Count > 0 Then 'If user excludes only few Columns
                        _tasksettings.Metadata.ExportSharePointColumns = Exporting.Model.ExportSharePointColumnsOptions.ExcludeSharePointColumns

                    ElseIf _tasksettings.Metadata.doesExcludeColumns = False AndAlso _tasksettings.Metadata.Columns.Count > 0 Then
                        _tasksettings.Metadata.ExportSharePointColumns = Exporting.Model.ExportSharePointColumnsOptions.ExportSelectedSharePointColumns
                    Else
                        _tasksettings.Metadata.ExportSharePointColumns = Exporting.Model.ExportSharePointColumnsOptions.ExportAllSharePointColumns

                    End If
                Else
                    _tasksettings.Metadata.ExportSharePointColumns = Exporting.Model.ExportSharePointColumnsOptions._False

                    _tasksettings.Metadata.Columns.Clear()

                End If
                ''file retain category

                If Me.chkRetainDocumentID.Checked = True Then
                    _tasksettings.ListOption.RetainDocumentId = True
                Else
                    _tasksettings.ListOption.RetainDocumentId = False
                End If

                If Me.chkRetainListItemID.Checked = True Then
                    _tasksettings.ListOption.RetainListItemID = True
                Else
                    _tasksettings.ListOption.RetainListItemID = False
                End If

                If Me.ChkContentTypes.Checked Then
                    _tasksettings.ListOption.MigrateContentTypes = True
                Else
                    _tasksettings.ListOption.MigrateContentTypes = False
                End If
                ' Runs on every Save regardless of the boxes: version export is set to all
                ' versions, the start and end of the range get the same value, and the N range is
                ' zeroed.
                _tasksettings.FileOptions.VersionType = Exporting.Model.FileOptions.ExportVersionType.AllVersions
                _tasksettings.FileOptions.VersionStartRange = ba.aru
                _tasksettings.FileOptions.VersionEndRange = ba.aru
                _tasksettings.FileOptions.VersionNRange = 0

                'end save
            End If

        Catch ex As Exception
            ' As in Load, the error is logged and swallowed. The settings may be partly updated,
            ' with categories before the failure written and later ones unchanged.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.avv, ba.wf, ex.Message)
        Finally
            ' The base Save runs even when the mapping above failed.
            MyBase.Save()
        End Try
    End Sub

#End Region

#Region "IWizard Members"
    ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the Navigator names a previous view.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsFinish
        Get
            ' The non-short-circuit Or means GetWizardObjectIsNewValue is always called. Finish is
            ' offered on the last page, or on any page when that call returns False for the parent
            ' form.
            Return Me.Navigator.NextViewName = String.Empty Or (Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm))
        End Get
    End Property

    ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardView.SupportsNext
        Get
            ' Next is offered only when the Navigator names a following view.
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Always False, so the host is told that moving back from this page needs no validation.
    ''' </summary>
    ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region


#Region "FeatureExclusion"

    Private Sub ChkFeatures_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkFeatures.CheckedChanged
        ' Only CheckedChanged updates the button, so its state follows the box from the first
        ' change onwards.
        Me.FeatureExclusionButton.Enabled = Me.ChkFeatures.Checked
    End Sub

    ''' <summary>
    ''' For features only, AddExclusionList is called first when ExcludeManager reports
    ''' doesCustomized as False. The view and column buttons open their dialogs without this step.
    ''' </summary>
    Private Sub ExclusionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FeatureExclusionButton.Click
        If Not _tasksettings.ExcludeManager.doesCustomized Then
            _tasksettings.AddExclusionList()
        End If
        ' The modal dialog edits the same settings object, and Using disposes it once it closes.
        Using expForm As New ExclusionList(Exporting.Model.ElementType.Feature, _tasksettings)
            expForm.ShowDialog()
        End Using
    End Sub

    Private Sub ViewExclusionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewExclusionButton.Click
        Using expForm As New ExclusionList(Exporting.Model.ElementType.Views, _tasksettings)
            expForm.ShowDialog()
        End Using
    End Sub

    Private Sub ColumnExclusionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnExclusionButton.Click
        Using expForm As New ExclusionList(Exporting.Model.ElementType.Column, _tasksettings)
            expForm.ShowDialog()
        End Using
    End Sub

    Private Sub chkViews_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkViews.CheckedChanged
        ' The views exclusion dialog can only be opened while views are ticked.
        Me.ViewExclusionButton.Enabled = chkViews.Checked
    End Sub


    Private Sub ChkColumns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkColumns.CheckedChanged
        ' The columns exclusion dialog can only be opened while columns are ticked.
        Me.ColumnExclusionButton.Enabled = ChkColumns.Checked
    End Sub


#End Region

    Private Sub chkWorkflows_CheckedChanged(sender As Object, e As EventArgs) Handles chkWorkflows.CheckedChanged
        ' The history box is only disabled, not cleared; Save reads it only when its workflow box
        ' is ticked.
        chkWorkflowHistory.Enabled = chkWorkflows.Checked
    End Sub
    Private Sub chkListWorkflows_CheckedChanged(sender As Object, e As EventArgs) Handles chkListWorkflows.CheckedChanged
        chkListWorkflowHistory.Enabled = chkListWorkflows.Checked
    End Sub

    ''' <summary>
    ''' Tests the same twelve site boxes that SiteSelectAllCheckBox_CheckedChanged sets and
    ''' Site_CheckedChanged listens to. Adding a site box means updating all three lists.
    ''' </summary>
    Private Sub DoCheckSelectAll()

        If chkMasterPages.Checked = True AndAlso chkHomePage.Checked = True AndAlso chkThemes.Checked = True _
            AndAlso chkWebparts.Checked = True AndAlso chkAlerts.Checked = True AndAlso chkPermissions.Checked = True _
             AndAlso ChkFeatures.Checked = True AndAlso ChkSiteContentTypes.Checked = True AndAlso chkSiteRootDocuments.Checked = True _
             AndAlso TopLinksCheckBox.Checked = True AndAlso QuickLaunchCheckBox.Checked = True _
             AndAlso chkWorkflows.Checked = True Then
            ' Set without the guard. When the value changes, the select-all handler writes True
            ' into every site box, and because each is already True, WinForms raises no further
            ' CheckedChanged events.
            Me.SiteSelectAllCheckBox.Checked = True
        Else
            ' The guard stops the select-all handler from copying False into the other boxes. For
            ' example, unticking Themes while all twelve are ticked clears select-all, but the
            ' other eleven boxes stay ticked.
            _isTriggered = True
            Me.SiteSelectAllCheckBox.Checked = False
            _isTriggered = False
        End If

    End Sub

    ''' <summary>
    ''' Same as DoCheckSelectAll for the ten list boxes used by ListSelectAllCheckBox_CheckedChanged
    ''' and List_CheckedChanged.
    ''' </summary>
    Private Sub DoCheckListSelectAll()

        If chkListWebPart.Checked = True AndAlso chkViews.Checked = True AndAlso chkListPermission.Checked = True _
             AndAlso ChkColumns.Checked = True AndAlso ChkContentTypes.Checked = True _
             AndAlso chkRetainListItemID.Checked = True AndAlso chkListRootDocuments.Checked = True _
             AndAlso chkRetainDocumentID.Checked = True AndAlso ListQuickCheckBox.Checked = True _
             AndAlso chkListWorkflows.Checked = True Then
            Me.ListSelectAllCheckBox.Checked = True
        Else
            ' The guard keeps the other list boxes as they are while select-all is cleared.
            _isTriggered = True
            Me.ListSelectAllCheckBox.Checked = False
            _isTriggered = False
        End If

    End Sub

    ''' <summary>
    ''' Runs only on a change the user makes to select-all. The guard is essential here: ticking
    ''' select-all while the boxes are clear would otherwise make the first box's handler recompute
    ''' select-all as False mid-loop, and every later box would copy that False.
    ''' </summary>
    Private Sub SiteSelectAllCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SiteSelectAllCheckBox.CheckedChanged
        If Not _isTriggered Then
            _isTriggered = True
            Me.chkMasterPages.Checked = SiteSelectAllCheckBox.Checked
            Me.chkHomePage.Checked = SiteSelectAllCheckBox.Checked
            Me.chkThemes.Checked = SiteSelectAllCheckBox.Checked
            Me.chkWebparts.Checked = SiteSelectAllCheckBox.Checked
            Me.chkAlerts.Checked = SiteSelectAllCheckBox.Checked
            Me.chkPermissions.Checked = SiteSelectAllCheckBox.Checked
            ' Handlers that ignore the guard still run for some of these boxes, such as the
            ' features and workflow handlers that enable related buttons and history boxes.
            Me.ChkFeatures.Checked = SiteSelectAllCheckBox.Checked
            Me.ChkSiteContentTypes.Checked = SiteSelectAllCheckBox.Checked
            Me.chkSiteRootDocuments.Checked = SiteSelectAllCheckBox.Checked
            Me.TopLinksCheckBox.Checked = SiteSelectAllCheckBox.Checked
            Me.QuickLaunchCheckBox.Checked = SiteSelectAllCheckBox.Checked
            Me.chkWorkflows.Checked = SiteSelectAllCheckBox.Checked
            _isTriggered = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the site handler for the ten list boxes, under the same shared guard.
    ''' </summary>
    Private Sub ListSelectAllCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ListSelectAllCheckBox.CheckedChanged
        If Not _isTriggered Then
            _isTriggered = True
            Me.chkListWebPart.Checked = ListSelectAllCheckBox.Checked
            Me.chkViews.Checked = ListSelectAllCheckBox.Checked
            Me.chkListPermission.Checked = ListSelectAllCheckBox.Checked
            Me.ChkColumns.Checked = ListSelectAllCheckBox.Checked
            Me.ChkContentTypes.Checked = ListSelectAllCheckBox.Checked
            Me.chkRetainListItemID.Checked = ListSelectAllCheckBox.Checked
            Me.chkListRootDocuments.Checked = ListSelectAllCheckBox.Checked
            Me.chkRetainDocumentID.Checked = ListSelectAllCheckBox.Checked
            Me.ListQuickCheckBox.Checked = ListSelectAllCheckBox.Checked
            Me.chkListWorkflows.Checked = ListSelectAllCheckBox.Checked
            _isTriggered = False
        End If
    End Sub


    ''' <summary>
    ''' One handler for all twelve site boxes. Changes raised while the guard is set, by select-all
    ''' propagation or the guarded clear, are ignored.
    ''' </summary>
    Private Sub Site_CheckedChanged(sender As Object, e As EventArgs) Handles TopLinksCheckBox.CheckedChanged, QuickLaunchCheckBox.CheckedChanged, ChkSiteContentTypes.CheckedChanged _
         , chkSiteRootDocuments.CheckedChanged, chkMasterPages.CheckedChanged, chkHomePage.CheckedChanged, chkThemes.CheckedChanged _
         , chkWebparts.CheckedChanged, chkWorkflows.CheckedChanged, chkAlerts.CheckedChanged, chkPermissions.CheckedChanged _
         , ChkFeatures.CheckedChanged
        If Not _isTriggered Then
            DoCheckSelectAll()
        End If
    End Sub

    ''' <summary>
    ''' One handler for all ten list boxes; it is ignored under the same guard.
    ''' </summary>
    Private Sub List_CheckedChanged(sender As Object, e As EventArgs) Handles chkListWebPart.CheckedChanged, chkViews.CheckedChanged, chkListPermission.CheckedChanged, ChkColumns.CheckedChanged _
        , ChkContentTypes.CheckedChanged, chkRetainListItemID.CheckedChanged, chkListRootDocuments.CheckedChanged, chkRetainDocumentID.CheckedChanged, ListQuickCheckBox.CheckedChanged _
        , chkListWorkflows.CheckedChanged
        If Not _isTriggered Then
            DoCheckListSelectAll()
        End If
    End Sub


End Class

End Namespace
