' Shows and edits the permission part of an export task's settings as one wizard page. Load copies
' the values in TaskSettings.PermissionSettings into radio buttons, check boxes and panels, and
' Save writes the control states back into the same object, so both methods must keep the same
' mapping between controls and enum values. Validate rejects the migrate choice when the page was
' built with permissions disallowed. CheckedChanged handlers enable each option group only while
' the radio or check box that governs it is checked. Finish, Back and Next availability come from
' the navigator's neighbouring view names.
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting

Namespace ExportWizard
Friend Partial Class PermissionsPage
    Implements IWizardPage

    ''' <summary>
    ''' Task settings given to the constructor; Load reads its PermissionSettings and Save writes
    ''' them.
    ''' </summary>
    Private settings As TaskSettings

    ''' <summary>
    ''' Fixed at construction; when False, Validate refuses the migrate choice.
    ''' </summary>
    Private ReadOnly permissionsAllowed As Boolean

    ''' <summary>
    ''' The settings field is assigned before InitializeComponent, and permissionsAllowed after it;
    ''' neither is read until Load or Validate runs.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal task As TaskSettings, ByVal allowPermissions As Boolean)
        MyBase.New(viewName)
        settings = task
        InitializeComponent()
        permissionsAllowed = allowPermissions
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' An empty next view name marks the last page, so Finish is offered only there and
            ' Next only elsewhere.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Not Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Not Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Any exception while reading the settings is logged by its message and swallowed, so the page
    ''' still opens with whatever controls were set before the failure.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' Only the exact Migrate value checks the migrate radio; every other value selects no
            ' permissions.
            If settings.PermissionSettings.option = SPPermissionSettings.PermissionOption.Migrate Then
                MigratePermissionsRadio.Checked = True
            Else
                NoPermissionsRadio.Checked = True
            End If
            ' The panel is enabled here as well as in the check box handler, because setting
            ' Checked raises CheckedChanged only when the value actually changes.
            If settings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.DoNotMigrate Then
                RolesCheckBox.Checked = False
                RolesPanel.Enabled = False
            Else
                RolesCheckBox.Checked = True
                RolesPanel.Enabled = True
                ' Stored values map to radios as Ignore to RolesUpdateRadio, Update to
                ' RolesReplaceRadio, and any other value, such as Overwrite, to RolesSkipRadio;
                ' Save uses the reverse mapping.
                If settings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.Ignore Then
                    RolesUpdateRadio.Checked = True
                ElseIf settings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.Update Then
                    RolesReplaceRadio.Checked = True
                Else
                    RolesSkipRadio.Checked = True
                End If
            End If
            If settings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.DoNotMigrate Then
                UsersCheckBox.Checked = False
                UsersPanel.Enabled = False
            Else
                UsersCheckBox.Checked = True
                UsersPanel.Enabled = True
                ' Same mapping as for roles: Ignore selects UsersUpdateRadio, Update selects
                ' UsersReplaceRadio, and any other value selects UsersSkipRadio.
                If settings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.Ignore Then
                    UsersUpdateRadio.Checked = True
                ElseIf settings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.Update Then
                    UsersReplaceRadio.Checked = True
                Else
                    UsersSkipRadio.Checked = True
                End If
            End If

            ' BreakInheritance selects InheritanceIgnoreRadio and Inherit selects
            ' InheritanceBreakRadio; any other value, such as MaintainAsInSource, falls to
            ' InheritanceDefaultRadio, and Save maps them back the same way.
            If settings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.BreakInheritance Then
                InheritanceIgnoreRadio.Checked = True
            ElseIf settings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.Inherit Then
                InheritanceBreakRadio.Checked = True
            Else
                InheritanceDefaultRadio.Checked = True
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetLoadLogContext(), Strings2.GetLogSource(), ex.Message)
        Finally
            ' Sits in Finally so it runs whether or not the settings could be read, before the
            ' base Load.
            AppHost.GridHelper.Release(IntPtr.Zero)
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions are logged by message and swallowed, and MyBase.Save runs in every case.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            If MigratePermissionsRadio.Checked Then

                settings.PermissionSettings.option = SPPermissionSettings.PermissionOption.Migrate
                If RolesCheckBox.Checked = False Then
                    settings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.DoNotMigrate
                Else
                    settings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.Migrate
                End If
                ' The sub-option is written whether or not the roles check box is ticked, but Load
                ' reads it back only when roles migrate.
                If RolesUpdateRadio.Checked Then
                    settings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.Ignore
                ElseIf RolesReplaceRadio.Checked Then
                    settings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.Update
                Else
                    ' With neither the update nor the replace radio checked, the skip radio is
                    ' assumed and stored as Overwrite.
                    settings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.Overwrite
                End If
                If UsersCheckBox.Checked = False Then
                    settings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.DoNotMigrate
                Else
                    settings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.Migrate
                End If
                If UsersUpdateRadio.Checked Then
                    settings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.Ignore
                ElseIf UsersReplaceRadio.Checked Then
                    settings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.Update
                Else
                    settings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.Overwrite
                End If

                ' Inheritance choice: the ignore radio stores BreakInheritance, the default radio
                ' MaintainAsInSource, and otherwise the break radio stores Inherit.
                If InheritanceIgnoreRadio.Checked Then
                    settings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.BreakInheritance
                ElseIf InheritanceDefaultRadio.Checked Then
                    settings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.MaintainAsInSource
                Else
                    settings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.Inherit
                End If
            Else
                ' Choosing no permissions resets every field to fixed values, discarding any role,
                ' user or inheritance choices on the page: both object kinds DoNotMigrate, both
                ' if-available options Ignore, inheritance MaintainAsInSource.
                settings.PermissionSettings.option = SPPermissionSettings.PermissionOption.DoNotMigrate
                settings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.MaintainAsInSource
                settings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.DoNotMigrate
                settings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.Ignore
                settings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.DoNotMigrate
                settings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.Ignore
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetSaveLogContext(), Strings2.GetSaveLogSource(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Fails only when migrate is chosen but the page was constructed with allowPermissions False;
    ''' it switches to no permissions before showing the warning, so the next attempt passes.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If MigratePermissionsRadio.Checked = True AndAlso permissionsAllowed = False Then
            NoPermissionsRadio.Checked = True
            ShowValidationMessage(NoPermissionsRadio, Strings2.GetPermissionsNotAllowedMessage(), Strings2.GetPermissionsNotAllowedCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Because CheckedChanged also fires when this radio is cleared, selecting NoPermissionsRadio
    ''' disables the whole permissions group too.
    ''' </summary>
    Private Sub rdoCustomPermissions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigratePermissionsRadio.CheckedChanged
        PermissionsGroup.Enabled = MigratePermissionsRadio.Checked
    End Sub

    ''' <summary>
    ''' Keeps the roles radios usable only while the roles check box is ticked.
    ''' </summary>
    Private Sub chkAddOnlySecurityGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RolesCheckBox.CheckedChanged
        RolesPanel.Enabled = RolesCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Keeps the user radios usable only while the users check box is ticked.
    ''' </summary>
    Private Sub chkAddUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersCheckBox.CheckedChanged
        UsersPanel.Enabled = UsersCheckBox.Checked
    End Sub


End Class
End Namespace
