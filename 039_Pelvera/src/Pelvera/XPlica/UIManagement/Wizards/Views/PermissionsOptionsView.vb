' A wizard page that lets the user choose whether permissions are migrated and, if so, how roles,
' users and groups, and list inheritance are handled, mirroring the PermissionSettings of a
' TaskSettings object. Load copies those settings into the option buttons and panels, and Save
' copies the controls back. When no web services are available, Load instead forces the
' do-not-migrate choice, disables the migrate option and shows a message. Both methods finish in a
' Finally block that calls the base implementation, so the base runs even after an early exit or
' an error. The CheckedChanged handlers keep each dependent group or panel enabled in step with
' its option button.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.UIManagement.Wizards
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class PermissionsOptionsView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Load reads from this object's PermissionSettings and Save writes to it.
    ''' </summary>
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' When False, Load locks the page to the no-migration choice and reads none of the stored
    ''' settings.
    ''' </summary>
    Private _hasWebServices As Boolean

    ''' <summary>
    ''' The hasXPlicaServices argument is kept as _hasWebServices and decides in Load whether
    ''' migration can be offered at all.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings, ByVal hasXPlicaServices As Boolean)
        MyBase.New(viewName)
        'This call is required by the Windows Form Designer.
        _taskSettings = settings
        InitializeComponent()
        _hasWebServices = hasXPlicaServices
    End Sub

#Region "IWizardViewTransition Members"
    'If this view is the last view
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            ' Cancel is offered on this page in every state.
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Or does not short-circuit, so both sides are always evaluated. For example, a
            ' NextViewName of "Summary" with a new wizard object still gives True, so Finish is
            ' shown before the last page.
            Return Me.Navigator.NextViewName = String.Empty Or TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' The first page has an empty PreviousViewName, so Back is False there.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

#Region "View Transition Support"
    'Determines if the view should be validated when the user switches to the previous view.

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back never validates this page, so incomplete choices do not block returning
            ' to an earlier view.
            Return False
        End Get
    End Property
#End Region

#End Region

#Region "View Semantics"

    Public Overrides Sub Load()
        Try
            ' Exit Sub leaves the Try, but the Finally block still runs, so the base Load is
            ' called in this branch too.
            If Not _hasWebServices Then
                Me.optDonotMigratePermission.Checked = True
                Me.optMigratePermission.Enabled = False
                Me.lblMigratePermissions.Enabled = False
                ShowErrorMessage(optDonotMigratePermission, ErrorMessage.INVALID_XPLICA_USRERROR, ErrorMessage.INVALID_XPLICA_USRERRORTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' With services present, the migrate option and its label are enabled before the
            ' stored choice is restored.
            Me.optMigratePermission.Enabled = True
            Me.lblMigratePermissions.Enabled = True
            ' Any value other than yes selects the do-not-migrate button.
            If _taskSettings.PermissionSettings.option = SPPermissionSettings.PermissionOption.yes Then
                Me.optMigratePermission.Checked = True
            Else
                Me.optDonotMigratePermission.Checked = True
            End If
            ' The panel's Enabled is set directly, not left to the CheckedChanged handler.
            ' Assigning Checked its current value raises no CheckedChanged, so the handler would
            ' not run in that case. When roles are off, the role sub-option buttons keep whatever
            ' state they already had.
            If _taskSettings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.no Then
                Me.optMigrateAllRoles.Checked = False
                UpdateRoleOptionPanel.Enabled = False
            Else
                Me.optMigrateAllRoles.Checked = True
                UpdateRoleOptionPanel.Enabled = True
                ' This is a three-way mapping, and any value other than doNotUpdateIfAvailable or
                ' updateIfAvailable, such as OverWriteIfAvailable, selects the overwrite button.
                If _taskSettings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.doNotUpdateIfAvailable Then
                    Me.IgnoreRoleOption.Checked = True
                ElseIf _taskSettings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.updateIfAvailable Then
                    Me.opUpdateRoleOption.Checked = True
                Else
                    Me.optOverwriteRole.Checked = True
                End If
            End If

            ' Users and groups follow the same pattern as roles, with their own panel and
            ' sub-options.
            If _taskSettings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.no Then
                Me.optMigrateUserGroup.Checked = False
                UpdateGroupPanel.Enabled = False
            Else
                Me.optMigrateUserGroup.Checked = True
                UpdateGroupPanel.Enabled = True
                If _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.doNotUpdateIfAvailable Then
                    Me.IgnoreUserGroup.Checked = True
                ElseIf _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.updateIfAvailable Then
                    Me.optUpdateUserGroup.Checked = True
                Else
                    Me.optUserOverwrite.Checked = True
                End If
            End If

            ' Here the break option is tested explicitly, and every other value, including
            ' maintainInheritance, falls through to the maintain button.
            If _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.assignPermissionsOnTarget Then
                Me.optInherit.Checked = True
            ElseIf _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.breakInheritance Then
                Me.optBreakInheritance.Checked = True
            Else
                Me.MaintainInheritanceLevel.Checked = True
            End If

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the page may be left only partly filled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorMessage.FORMVIEW_LOAD_ERR, ErrorMessage.PERMISSIONSOPTIONS_VIEW, ex.Message)
        Finally
            ' This is in Finally, so it runs on every path, including the no-services exit and
            ' exceptions, before the base Load.
            Pelvera.Windows.Application.GridView.LockWindowUpdate(IntPtr.Zero)
            MyBase.Load()

        End Try
    End Sub

    ''' <summary>
    ''' This is the inverse of Load. Each Else branch catches whatever the earlier tests did not
    ''' match, so a choice round-trips as long as exactly one button in each group is checked.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            If (Me.optMigratePermission.Checked) Then
                _taskSettings.PermissionSettings.option = SPPermissionSettings.PermissionOption.yes
                If Me.optMigrateAllRoles.Checked = False Then
                    _taskSettings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.no
                Else
                    _taskSettings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.yes
                End If

                ' The sub-options are saved even when migrateRoles is no. If neither Ignore nor
                ' Update is checked, OverWriteIfAvailable is stored.
                If Me.IgnoreRoleOption.Checked Then
                    _taskSettings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.doNotUpdateIfAvailable
                ElseIf Me.opUpdateRoleOption.Checked Then
                    _taskSettings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.updateIfAvailable
                Else
                    _taskSettings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.OverWriteIfAvailable
                End If


                If Me.optMigrateUserGroup.Checked = False Then
                    _taskSettings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.no
                Else
                    _taskSettings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.yes
                End If

                If Me.IgnoreUserGroup.Checked Then
                    _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.doNotUpdateIfAvailable
                ElseIf Me.optUpdateUserGroup.Checked Then
                    _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.updateIfAvailable
                Else
                    _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.OverWriteIfAvailable
                End If


                ' The order here is Inherit, then Maintain, else Break, while Load tests Break
                ' before defaulting to Maintain. The two agree only when one button is checked.
                If Me.optInherit.Checked Then
                    _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.assignPermissionsOnTarget
                ElseIf Me.MaintainInheritanceLevel.Checked Then
                    _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.maintainInheritance
                Else
                    _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.breakInheritance
                End If
            Else
                ' With migration off, every field is reset to a fixed value, so earlier
                ' sub-choices do not persist in the settings.
                _taskSettings.PermissionSettings.option = SPPermissionSettings.PermissionOption.no
                _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance = SPPermissionSettings.ListInheritanceOption.maintainInheritance
                _taskSettings.PermissionSettings.migrateRoles = SPPermissionSettings.PermissionOption.no
                _taskSettings.PermissionSettings.migrateRolesIfAvailable = SPPermissionSettings.updateObjectsOption.doNotUpdateIfAvailable
                _taskSettings.PermissionSettings.migrateUserAndUserGroups = SPPermissionSettings.PermissionOption.no
                _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable = SPPermissionSettings.updateObjectsOption.doNotUpdateIfAvailable
            End If
        Catch ex As Exception
            ' The error is logged and swallowed, and the base Save still runs in Finally, possibly
            ' with settings only partly updated.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorMessage.FORMVIEW_SAVE_ERR, ErrorMessage.PERMISSIONSOPTIONS_VIEW, ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The whole role-settings group is usable only while the migrate option is checked.
    ''' </summary>
    Private Sub optMigratePermission_CheckedChanged(sender As Object, e As EventArgs) Handles optMigratePermission.CheckedChanged
        Me.grpRoleSettings.Enabled = Me.optMigratePermission.Checked

    End Sub

    ''' <summary>
    ''' The role update choices apply only when roles are migrated.
    ''' </summary>
    Private Sub optMigrateAllRoles_CheckedChanged(sender As Object, e As EventArgs) Handles optMigrateAllRoles.CheckedChanged
        Me.UpdateRoleOptionPanel.Enabled = Me.optMigrateAllRoles.Checked
    End Sub

    ''' <summary>
    ''' The user and group update choices apply only when users and groups are migrated.
    ''' </summary>
    Private Sub optMigrateUserGroup_CheckedChanged(sender As Object, e As EventArgs) Handles optMigrateUserGroup.CheckedChanged
        Me.UpdateGroupPanel.Enabled = Me.optMigrateUserGroup.Checked
    End Sub

End Class
End Namespace
