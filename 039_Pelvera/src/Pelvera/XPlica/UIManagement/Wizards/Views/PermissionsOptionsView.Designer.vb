Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PermissionsOptionsView
    Inherits Pelvera.Windows.Application.UI.FormView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UpdateRoleOptionPanel = New System.Windows.Forms.Panel()
        Me.optOverwriteRole = New System.Windows.Forms.RadioButton()
        Me.IgnoreRoleOption = New System.Windows.Forms.RadioButton()
        Me.opUpdateRoleOption = New System.Windows.Forms.RadioButton()
        Me.grpRoleSettings = New System.Windows.Forms.GroupBox()
        Me.optMigrateAllRoles = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optMigrateUserGroup = New System.Windows.Forms.CheckBox()
        Me.UpdateGroupPanel = New System.Windows.Forms.Panel()
        Me.optUserOverwrite = New System.Windows.Forms.RadioButton()
        Me.IgnoreUserGroup = New System.Windows.Forms.RadioButton()
        Me.optUpdateUserGroup = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MaintainInheritanceLevel = New System.Windows.Forms.RadioButton()
        Me.optInherit = New System.Windows.Forms.RadioButton()
        Me.optBreakInheritance = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.optDonotMigratePermission = New System.Windows.Forms.RadioButton()
        Me.optMigratePermission = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblMigratePermissions = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UpdateRoleOptionPanel.SuspendLayout()
        Me.grpRoleSettings.SuspendLayout()
        Me.UpdateGroupPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'UpdateRoleOptionPanel
        '
        Me.UpdateRoleOptionPanel.Controls.Add(Me.optOverwriteRole)
        Me.UpdateRoleOptionPanel.Controls.Add(Me.IgnoreRoleOption)
        Me.UpdateRoleOptionPanel.Controls.Add(Me.opUpdateRoleOption)
        Me.UpdateRoleOptionPanel.Location = New System.Drawing.Point(48, 179)
        Me.UpdateRoleOptionPanel.Name = "UpdateRoleOptionPanel"
        Me.UpdateRoleOptionPanel.Size = New System.Drawing.Size(237, 34)
        Me.UpdateRoleOptionPanel.TabIndex = 5
        '
        'optOverwriteRole
        '
        Me.optOverwriteRole.AutoSize = True
        Me.optOverwriteRole.Location = New System.Drawing.Point(130, 7)
        Me.optOverwriteRole.Name = "optOverwriteRole"
        Me.optOverwriteRole.Size = New System.Drawing.Size(63, 17)
        Me.optOverwriteRole.TabIndex = 2
        Me.optOverwriteRole.TabStop = True
        Me.optOverwriteRole.Text = "Overwrite"
        Me.optOverwriteRole.UseVisualStyleBackColor = True
        '
        'IgnoreRoleOption
        '
        Me.IgnoreRoleOption.AutoSize = True
        Me.IgnoreRoleOption.Checked = True
        Me.IgnoreRoleOption.Location = New System.Drawing.Point(19, 7)
        Me.IgnoreRoleOption.Name = "IgnoreRoleOption"
        Me.IgnoreRoleOption.Size = New System.Drawing.Size(44, 17)
        Me.IgnoreRoleOption.TabIndex = 0
        Me.IgnoreRoleOption.TabStop = True
        Me.IgnoreRoleOption.Text = "Skip"
        Me.IgnoreRoleOption.UseVisualStyleBackColor = True
        '
        'opUpdateRoleOption
        '
        Me.opUpdateRoleOption.AutoSize = True
        Me.opUpdateRoleOption.Location = New System.Drawing.Point(69, 7)
        Me.opUpdateRoleOption.Name = "opUpdateRoleOption"
        Me.opUpdateRoleOption.Size = New System.Drawing.Size(55, 17)
        Me.opUpdateRoleOption.TabIndex = 1
        Me.opUpdateRoleOption.Text = "Update"
        Me.opUpdateRoleOption.UseVisualStyleBackColor = True
        '
        'grpRoleSettings
        '
        Me.grpRoleSettings.Controls.Add(Me.UpdateRoleOptionPanel)
        Me.grpRoleSettings.Controls.Add(Me.optMigrateAllRoles)
        Me.grpRoleSettings.Controls.Add(Me.Label1)
        Me.grpRoleSettings.Controls.Add(Me.optMigrateUserGroup)
        Me.grpRoleSettings.Controls.Add(Me.UpdateGroupPanel)
        Me.grpRoleSettings.Controls.Add(Me.Label5)
        Me.grpRoleSettings.Enabled = False
        Me.grpRoleSettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRoleSettings.Location = New System.Drawing.Point(26, 93)
        Me.grpRoleSettings.Name = "grpRoleSettings"
        Me.grpRoleSettings.Size = New System.Drawing.Size(645, 224)
        Me.grpRoleSettings.TabIndex = 4
        Me.grpRoleSettings.TabStop = False
        '
        'optMigrateAllRoles
        '
        Me.optMigrateAllRoles.Location = New System.Drawing.Point(29, 140)
        Me.optMigrateAllRoles.Name = "optMigrateAllRoles"
        Me.optMigrateAllRoles.Size = New System.Drawing.Size(452, 30)
        Me.optMigrateAllRoles.TabIndex = 4
        Me.optMigrateAllRoles.Text = "Migrate assigned roles."
        Me.optMigrateAllRoles.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "If objects exist on target"
        '
        'optMigrateUserGroup
        '
        Me.optMigrateUserGroup.Location = New System.Drawing.Point(29, 35)
        Me.optMigrateUserGroup.Name = "optMigrateUserGroup"
        Me.optMigrateUserGroup.Size = New System.Drawing.Size(464, 31)
        Me.optMigrateUserGroup.TabIndex = 1
        Me.optMigrateUserGroup.Text = "Migrate both users and groups in the assigned permissions."
        Me.optMigrateUserGroup.UseVisualStyleBackColor = True
        '
        'UpdateGroupPanel
        '
        Me.UpdateGroupPanel.Controls.Add(Me.optUserOverwrite)
        Me.UpdateGroupPanel.Controls.Add(Me.IgnoreUserGroup)
        Me.UpdateGroupPanel.Controls.Add(Me.optUpdateUserGroup)
        Me.UpdateGroupPanel.Location = New System.Drawing.Point(48, 75)
        Me.UpdateGroupPanel.Name = "UpdateGroupPanel"
        Me.UpdateGroupPanel.Size = New System.Drawing.Size(237, 34)
        Me.UpdateGroupPanel.TabIndex = 2
        '
        'optUserOverwrite
        '
        Me.optUserOverwrite.AutoSize = True
        Me.optUserOverwrite.Location = New System.Drawing.Point(130, 7)
        Me.optUserOverwrite.Name = "optUserOverwrite"
        Me.optUserOverwrite.Size = New System.Drawing.Size(63, 17)
        Me.optUserOverwrite.TabIndex = 2
        Me.optUserOverwrite.TabStop = True
        Me.optUserOverwrite.Text = "Overwrite"
        Me.optUserOverwrite.UseVisualStyleBackColor = True
        '
        'IgnoreUserGroup
        '
        Me.IgnoreUserGroup.AutoSize = True
        Me.IgnoreUserGroup.Checked = True
        Me.IgnoreUserGroup.Location = New System.Drawing.Point(19, 7)
        Me.IgnoreUserGroup.Name = "IgnoreUserGroup"
        Me.IgnoreUserGroup.Size = New System.Drawing.Size(44, 17)
        Me.IgnoreUserGroup.TabIndex = 0
        Me.IgnoreUserGroup.TabStop = True
        Me.IgnoreUserGroup.Text = "Skip"
        Me.IgnoreUserGroup.UseVisualStyleBackColor = True
        '
        'optUpdateUserGroup
        '
        Me.optUpdateUserGroup.AutoSize = True
        Me.optUpdateUserGroup.Location = New System.Drawing.Point(69, 7)
        Me.optUpdateUserGroup.Name = "optUpdateUserGroup"
        Me.optUpdateUserGroup.Size = New System.Drawing.Size(55, 17)
        Me.optUpdateUserGroup.TabIndex = 1
        Me.optUpdateUserGroup.Text = "Update"
        Me.optUpdateUserGroup.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Apply Changes"
        '
        'MaintainInheritanceLevel
        '
        Me.MaintainInheritanceLevel.AutoSize = True
        Me.MaintainInheritanceLevel.Location = New System.Drawing.Point(10, 7)
        Me.MaintainInheritanceLevel.Name = "MaintainInheritanceLevel"
        Me.MaintainInheritanceLevel.Size = New System.Drawing.Size(83, 17)
        Me.MaintainInheritanceLevel.TabIndex = 32
        Me.MaintainInheritanceLevel.TabStop = True
        Me.MaintainInheritanceLevel.Text = "Inherit level"
        Me.MaintainInheritanceLevel.UseVisualStyleBackColor = True
        '
        'optInherit
        '
        Me.optInherit.AutoSize = True
        Me.optInherit.Checked = True
        Me.optInherit.Location = New System.Drawing.Point(10, 51)
        Me.optInherit.Name = "optInherit"
        Me.optInherit.Size = New System.Drawing.Size(223, 17)
        Me.optInherit.TabIndex = 30
        Me.optInherit.TabStop = True
        Me.optInherit.Text = "Maintain inheritance on the source objects"
        Me.optInherit.UseVisualStyleBackColor = True
        '
        'optBreakInheritance
        '
        Me.optBreakInheritance.AutoSize = True
        Me.optBreakInheritance.Location = New System.Drawing.Point(10, 28)
        Me.optBreakInheritance.Name = "optBreakInheritance"
        Me.optBreakInheritance.Size = New System.Drawing.Size(194, 17)
        Me.optBreakInheritance.TabIndex = 31
        Me.optBreakInheritance.TabStop = True
        Me.optBreakInheritance.Text = "Break inheritance on target objects"
        Me.optBreakInheritance.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.MaintainInheritanceLevel)
        Me.Panel2.Controls.Add(Me.optInherit)
        Me.Panel2.Controls.Add(Me.optBreakInheritance)
        Me.Panel2.Location = New System.Drawing.Point(591, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(80, 48)
        Me.Panel2.TabIndex = 27
        Me.Panel2.Visible = False
        '
        'optDonotMigratePermission
        '
        Me.optDonotMigratePermission.AutoSize = True
        Me.optDonotMigratePermission.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDonotMigratePermission.Location = New System.Drawing.Point(13, 3)
        Me.optDonotMigratePermission.Name = "optDonotMigratePermission"
        Me.optDonotMigratePermission.Size = New System.Drawing.Size(181, 17)
        Me.optDonotMigratePermission.TabIndex = 0
        Me.optDonotMigratePermission.TabStop = True
        Me.optDonotMigratePermission.Text = "Do not migrate any permissions."
        Me.optDonotMigratePermission.UseVisualStyleBackColor = True
        '
        'optMigratePermission
        '
        Me.optMigratePermission.AutoSize = True
        Me.optMigratePermission.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMigratePermission.Location = New System.Drawing.Point(13, 49)
        Me.optMigratePermission.Name = "optMigratePermission"
        Me.optMigratePermission.Size = New System.Drawing.Size(140, 17)
        Me.optMigratePermission.TabIndex = 2
        Me.optMigratePermission.TabStop = True
        Me.optMigratePermission.Text = "Migrate permissions."
        Me.optMigratePermission.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(30, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(489, 19)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Do not migrate any permissions."
        '
        'lblMigratePermissions
        '
        Me.lblMigratePermissions.AutoSize = True
        Me.lblMigratePermissions.Location = New System.Drawing.Point(29, 72)
        Me.lblMigratePermissions.Name = "lblMigratePermissions"
        Me.lblMigratePermissions.Size = New System.Drawing.Size(502, 13)
        Me.lblMigratePermissions.TabIndex = 3
        Me.lblMigratePermissions.Text = "Migrate permission from the SharePoint lists/libraries, folders, and items to the" &
    " SharePoint lists/libraries, folders, and items."
        '
        'PermissionsOptionsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblMigratePermissions)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.optMigratePermission)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.optDonotMigratePermission)
        Me.Controls.Add(Me.grpRoleSettings)
        Me.Description = "Specify the options to migrate permissions from SharePoint objects to their corres" &
    "pondence targets."
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "PermissionsOptionsView"
        Me.Size = New System.Drawing.Size(694, 335)
        Me.Title = "Permissions Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdateRoleOptionPanel.ResumeLayout(False)
        Me.UpdateRoleOptionPanel.PerformLayout()
        Me.grpRoleSettings.ResumeLayout(False)
        Me.grpRoleSettings.PerformLayout()
        Me.UpdateGroupPanel.ResumeLayout(False)
        Me.UpdateGroupPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents UpdateRoleOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents IgnoreRoleOption As System.Windows.Forms.RadioButton
    Friend WithEvents opUpdateRoleOption As System.Windows.Forms.RadioButton
    Friend WithEvents grpRoleSettings As System.Windows.Forms.GroupBox
    Friend WithEvents optDonotMigratePermission As System.Windows.Forms.RadioButton
    Friend WithEvents optMigratePermission As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMigratePermissions As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents UpdateGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents IgnoreUserGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optUpdateUserGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optInherit As System.Windows.Forms.RadioButton
    Friend WithEvents optBreakInheritance As System.Windows.Forms.RadioButton
    Friend WithEvents optOverwriteRole As System.Windows.Forms.RadioButton
    Friend WithEvents optUserOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents BallonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MaintainInheritanceLevel As System.Windows.Forms.RadioButton
    Friend WithEvents optMigrateUserGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents optMigrateAllRoles As System.Windows.Forms.CheckBox
End Class
End Namespace
