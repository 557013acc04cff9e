' Implements a wizard page where the user chooses whether permissions are exported and, if so, at
' which scopes and in which format. Load copies the permission options of the task settings into
' the controls, Save copies the controls back, and Validate requires at least one scope whenever
' export is chosen. The constructor keeps the settings it is given, but a successful Load replaces
' them with the navigator's TaskSettings, so later saves write into the navigator's object. The
' navigation properties are all derived from the navigator's previous and next view names.
Namespace App.Export.Forms
Partial Class PermissionOptionsPage
    Implements WizardViews.IWizardView

    'Task settings holding the permission options of the export.
    Private _taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

    Public Sub New(ByVal text As String, ByVal taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings)
        MyBase.New(text)
        Me._taskSettings = taskSettings
        InitializeComponent()
        Me.Text = ReportStrings.PermissionPageText

        'Initialize the information icons.
        Me.UserRolePictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()
        Me.RoleUserPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()
        Me.ExportXMLPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()
        Me.InheritanceStatusPictureBox.Image = New System.Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap()

        ' Sets this flag on the settings passed to the constructor, before Load may swap the field
        ' for the navigator's settings.
        _taskSettings.PermissionOptions.IsPermission = True
    End Sub

#Region " Navigational Properties "

    '\<summary>
    '\Supports back option
    '\</summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardView.SupportsBack
        Get
            ' Back is offered only when the navigator reports a non-empty previous view name.
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    '\<summary>
    '\Supports cancel option
    '\</summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    '\<summary>
    '\Supports Finish option
    '\</summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardView.SupportsFinish
        Get
            ' Finish and Next are mutually exclusive: an empty next view name gives Finish True
            ' and Next False, and any other name gives the reverse.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    '\<summary>
    '\Supports next option
    '\</summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardView.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    '\<summary>
    '\Validate on back option
    '\</summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardView.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region

#Region " Methods "

    '\<summary>
    '\Load Method for retriving the saved values.
    '\</summary>
    Public Overrides Sub Load()
        Try
            'Get the global settings.
            Me._taskSettings = CType(Me.Navigator, ActivityReports.ExportNavigator).TaskSettings
            Me.ExportPermissionOptionRadioButton.Checked = Me._taskSettings.PermissionOptions.ExportPermission
            Me.DonotExportPermissionRadioButton.Checked = Me._taskSettings.PermissionOptions.DonotExportPermission
            ' The detail controls are refreshed only when export was saved as on; otherwise the
            ' panel is disabled and its controls keep whatever state they already had.
            If Me._taskSettings.PermissionOptions.ExportPermission = True Then
                ' The radio button was just set from the same flag, so this always enables the
                ' panel here.
                Me.PermissionsOptionPanel.Enabled = Me.ExportPermissionOptionRadioButton.Checked
                Me.ExportSitePermissionsCheckBox.Checked = Me._taskSettings.PermissionOptions.ExportSitePermissions
                Me.ExportListPermissionsCheckBox.Checked = Me._taskSettings.PermissionOptions.ExportListPermissions
                Me.ExportItemPermissionCheckBox.Checked = Me._taskSettings.PermissionOptions.ExportItemPermissions
                Me.UserRoleRadioButton.Checked = Me._taskSettings.PermissionOptions.UserRoleFormat
                Me.RoleUserRadioButton.Checked = Me._taskSettings.PermissionOptions.RoleUserFormat
                Me.CreateInheritanceColumnCheckBox.Checked = Me._taskSettings.PermissionOptions.CreateInheritedColumn
                Me.CreateMembershipandRoleCheckBox.Checked = Me._taskSettings.PermissionOptions.CreateMembersipFile
            Else
                Me.PermissionsOptionPanel.Enabled = False
            End If
        Catch ex As Exception
            ' Only the exception message is logged, and the Finally block still runs, so the page
            ' loads in whatever partial state it reached.
            Logging.LogManager.Instance().WriteToLog(ReportStrings.LoadLogSource, ReportStrings.LoadLogTitle, ex.Message)
        Finally
            MyBase.Load()
            ' Set after the base load, so the page ends up dirty whatever the base load did with
            ' the flag.
            Me.IsDirty = True
        End Try
    End Sub

    '\<summary>
    '\Save settings
    '\</summary>
    Public Overrides Sub [Save]()
        Try
            ' Every option is written whatever the export choice, so scope and format values are
            ' saved even when export is off.
            Me._taskSettings.PermissionOptions.DonotExportPermission = Me.DonotExportPermissionRadioButton.Checked
            Me._taskSettings.PermissionOptions.ExportPermission = Me.ExportPermissionOptionRadioButton.Checked
            Me._taskSettings.PermissionOptions.ExportSitePermissions = Me.ExportSitePermissionsCheckBox.Checked
            Me._taskSettings.PermissionOptions.ExportListPermissions = Me.ExportListPermissionsCheckBox.Checked
            Me._taskSettings.PermissionOptions.ExportItemPermissions = Me.ExportItemPermissionCheckBox.Checked
            Me._taskSettings.PermissionOptions.RoleUserFormat = Me.RoleUserRadioButton.Checked
            Me._taskSettings.PermissionOptions.UserRoleFormat = Me.UserRoleRadioButton.Checked
            Me._taskSettings.PermissionOptions.CreateInheritedColumn = Me.CreateInheritanceColumnCheckBox.Checked
            Me._taskSettings.PermissionOptions.CreateMembersipFile = Me.CreateMembershipandRoleCheckBox.Checked
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.SaveLogSource, ReportStrings.SaveLogTitle, ex.Message)
        Finally
            ' The navigator is marked dirty even when one of the writes above failed.
            Me.Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub
    Public Overrides Function Validate() As Boolean
        Dim isValid As Boolean = True
        If Me.ExportPermissionOptionRadioButton.Checked Then
            ' For example, with export chosen and the site, list and item boxes all unchecked, all
            ' three negations are True, the page is invalid and the error is shown.
            If Not Me.ExportSitePermissionsCheckBox.Checked And Not Me.ExportListPermissionsCheckBox.Checked And Not Me.ExportItemPermissionCheckBox.Checked Then
                isValid = False
                ' The message is anchored to the item checkbox only, as a single place for the
                ' whole group.
                Me.FormViewError.SetError(ExportItemPermissionCheckBox, ReportStrings.SelectPermissionLevelError)
            End If
        End If
        ' When "do not export" is chosen, the scope boxes are not checked at all and the page is
        ' always valid.
        Return isValid
    End Function

#End Region

    Private Sub PermissionCommandPanel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportPermissionOptionRadioButton.CheckedChanged
        ' Selecting or clearing the export option enables or disables the whole options panel.
        Me.PermissionsOptionPanel.Enabled = Me.ExportPermissionOptionRadioButton.Checked
    End Sub


    Private Sub CheckBoxChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportPermissionOptionRadioButton.CheckedChanged, ExportListPermissionsCheckBox.CheckedChanged, ExportSitePermissionsCheckBox.CheckedChanged, ExportItemPermissionCheckBox.CheckedChanged
        ' Any change to the export option or to a scope checkbox clears every error on the
        ' provider, so a message left by Validate disappears once the user edits the input.
        Me.FormViewError.Clear()
    End Sub
End Class
End Namespace
