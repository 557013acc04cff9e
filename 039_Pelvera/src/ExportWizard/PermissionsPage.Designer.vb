Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PermissionsPage
    Inherits WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        RolesPanel = New System.Windows.Forms.Panel()
        RolesSkipRadio = New System.Windows.Forms.RadioButton()
        RolesUpdateRadio = New System.Windows.Forms.RadioButton()
        RolesReplaceRadio = New System.Windows.Forms.RadioButton()
        PermissionsGroup = New System.Windows.Forms.GroupBox()
        RolesCheckBox = New System.Windows.Forms.CheckBox()
        RolesHeadingLabel = New System.Windows.Forms.Label()
        UsersCheckBox = New System.Windows.Forms.CheckBox()
        UsersPanel = New System.Windows.Forms.Panel()
        UsersSkipRadio = New System.Windows.Forms.RadioButton()
        UsersUpdateRadio = New System.Windows.Forms.RadioButton()
        UsersReplaceRadio = New System.Windows.Forms.RadioButton()
        UsersHeadingLabel = New System.Windows.Forms.Label()
        InheritanceDefaultRadio = New System.Windows.Forms.RadioButton()
        InheritanceIgnoreRadio = New System.Windows.Forms.RadioButton()
        InheritanceBreakRadio = New System.Windows.Forms.RadioButton()
        InheritancePanel = New System.Windows.Forms.Panel()
        NoPermissionsRadio = New System.Windows.Forms.RadioButton()
        MigratePermissionsRadio = New System.Windows.Forms.RadioButton()
        TitleLabel = New System.Windows.Forms.Label()
        InfoLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        RolesPanel.SuspendLayout()
        PermissionsGroup.SuspendLayout()
        UsersPanel.SuspendLayout()
        InheritancePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOption
        '
        RolesPanel.Controls.Add(RolesSkipRadio)
        RolesPanel.Controls.Add(RolesUpdateRadio)
        RolesPanel.Controls.Add(RolesReplaceRadio)
        RolesPanel.Location = New System.Drawing.Point(48, 179)
        RolesPanel.Name = "pnlOption"
        RolesPanel.Size = New System.Drawing.Size(237, 34)
        RolesPanel.TabIndex = 5
        '
        'rdoOverwrite
        '
        RolesSkipRadio.AutoSize = True
        RolesSkipRadio.Location = New System.Drawing.Point(130, 7)
        RolesSkipRadio.Name = "rdoOverwrite"
        RolesSkipRadio.Size = New System.Drawing.Size(63, 17)
        RolesSkipRadio.TabIndex = 2
        RolesSkipRadio.TabStop = True
        RolesSkipRadio.Text = "Replace"
        RolesSkipRadio.UseVisualStyleBackColor = True
        '
        'rdoAppend
        '
        RolesUpdateRadio.AutoSize = True
        RolesUpdateRadio.Checked = True
        RolesUpdateRadio.Location = New System.Drawing.Point(19, 7)
        RolesUpdateRadio.Name = "rdoAppend"
        RolesUpdateRadio.Size = New System.Drawing.Size(44, 17)
        RolesUpdateRadio.TabIndex = 0
        RolesUpdateRadio.TabStop = True
        RolesUpdateRadio.Text = "Skip"
        RolesUpdateRadio.UseVisualStyleBackColor = True
        '
        'rdoSkip
        '
        RolesReplaceRadio.AutoSize = True
        RolesReplaceRadio.Location = New System.Drawing.Point(69, 7)
        RolesReplaceRadio.Name = "rdoSkip"
        RolesReplaceRadio.Size = New System.Drawing.Size(55, 17)
        RolesReplaceRadio.TabIndex = 1
        RolesReplaceRadio.Text = "Merge"
        RolesReplaceRadio.UseVisualStyleBackColor = True
        '
        'grpPermDetails
        '
        PermissionsGroup.Controls.Add(RolesPanel)
        PermissionsGroup.Controls.Add(RolesCheckBox)
        PermissionsGroup.Controls.Add(RolesHeadingLabel)
        PermissionsGroup.Controls.Add(UsersCheckBox)
        PermissionsGroup.Controls.Add(UsersPanel)
        PermissionsGroup.Controls.Add(UsersHeadingLabel)
        PermissionsGroup.Enabled = False
        PermissionsGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        PermissionsGroup.Location = New System.Drawing.Point(26, 93)
        PermissionsGroup.Name = "grpPermDetails"
        PermissionsGroup.Size = New System.Drawing.Size(645, 224)
        PermissionsGroup.TabIndex = 4
        PermissionsGroup.TabStop = False
        '
        'chkAddMembership
        '
        RolesCheckBox.Location = New System.Drawing.Point(29, 140)
        RolesCheckBox.Name = "chkAddMembership"
        RolesCheckBox.Size = New System.Drawing.Size(452, 30)
        RolesCheckBox.TabIndex = 4
        RolesCheckBox.Text = "If any security groups or users are available in the target, add a reference in t" & _
            "he security groups on the source server."
        RolesCheckBox.UseVisualStyleBackColor = True
        '
        'lblDirectoryAccessMode
        '
        RolesHeadingLabel.AutoSize = True
        RolesHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        RolesHeadingLabel.Location = New System.Drawing.Point(3, 118)
        RolesHeadingLabel.Name = "lblDirectoryAccessMode"
        RolesHeadingLabel.Size = New System.Drawing.Size(111, 13)
        RolesHeadingLabel.TabIndex = 3
        RolesHeadingLabel.Text = "Permission Options"
        '
        'chkMigrateGlobalGroup
        '
        UsersCheckBox.Location = New System.Drawing.Point(29, 35)
        UsersCheckBox.Name = "chkMigrateGlobalGroup"
        UsersCheckBox.Size = New System.Drawing.Size(464, 31)
        UsersCheckBox.TabIndex = 1
        UsersCheckBox.Text = "Migrate Permissions regardless of inheritance"
        UsersCheckBox.UseVisualStyleBackColor = True
        '
        'pnlIncludeOption
        '
        UsersPanel.Controls.Add(UsersSkipRadio)
        UsersPanel.Controls.Add(UsersUpdateRadio)
        UsersPanel.Controls.Add(UsersReplaceRadio)
        UsersPanel.Location = New System.Drawing.Point(48, 75)
        UsersPanel.Name = "pnlIncludeOption"
        UsersPanel.Size = New System.Drawing.Size(237, 34)
        UsersPanel.TabIndex = 2
        '
        'rdoOverwriteGlobalGroup
        '
        UsersSkipRadio.AutoSize = True
        UsersSkipRadio.Location = New System.Drawing.Point(130, 7)
        UsersSkipRadio.Name = "rdoOverwriteGlobalGroup"
        UsersSkipRadio.Size = New System.Drawing.Size(63, 17)
        UsersSkipRadio.TabIndex = 2
        UsersSkipRadio.TabStop = True
        UsersSkipRadio.Text = "Replace"
        UsersSkipRadio.UseVisualStyleBackColor = True
        '
        'rdoAppendGlobalGroup
        '
        UsersUpdateRadio.AutoSize = True
        UsersUpdateRadio.Checked = True
        UsersUpdateRadio.Location = New System.Drawing.Point(19, 7)
        UsersUpdateRadio.Name = "rdoAppendGlobalGroup"
        UsersUpdateRadio.Size = New System.Drawing.Size(44, 17)
        UsersUpdateRadio.TabIndex = 0
        UsersUpdateRadio.TabStop = True
        UsersUpdateRadio.Text = "Skip"
        UsersUpdateRadio.UseVisualStyleBackColor = True
        '
        'rdoSkipGlobalGroup
        '
        UsersReplaceRadio.AutoSize = True
        UsersReplaceRadio.Location = New System.Drawing.Point(69, 7)
        UsersReplaceRadio.Name = "rdoSkipGlobalGroup"
        UsersReplaceRadio.Size = New System.Drawing.Size(55, 17)
        UsersReplaceRadio.TabIndex = 1
        UsersReplaceRadio.Text = "Merge"
        UsersReplaceRadio.UseVisualStyleBackColor = True
        '
        'lblMigrateUserAndSecurityGroupOptions
        '
        UsersHeadingLabel.AutoSize = True
        UsersHeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        UsersHeadingLabel.Location = New System.Drawing.Point(3, 13)
        UsersHeadingLabel.Name = "lblMigrateUserAndSecurityGroupOptions"
        UsersHeadingLabel.Size = New System.Drawing.Size(88, 13)
        UsersHeadingLabel.TabIndex = 0
        UsersHeadingLabel.Text = "Global Settings"
        '
        'rdoNoMigrate
        '
        InheritanceDefaultRadio.AutoSize = True
        InheritanceDefaultRadio.Location = New System.Drawing.Point(10, 7)
        InheritanceDefaultRadio.Name = "rdoNoMigrate"
        InheritanceDefaultRadio.Size = New System.Drawing.Size(83, 17)
        InheritanceDefaultRadio.TabIndex = 32
        InheritanceDefaultRadio.TabStop = True
        InheritanceDefaultRadio.Text = "No Migrate"
        InheritanceDefaultRadio.UseVisualStyleBackColor = True
        '
        'rdoBreakInheritThenAssignPermissions
        '
        InheritanceIgnoreRadio.AutoSize = True
        InheritanceIgnoreRadio.Checked = True
        InheritanceIgnoreRadio.Location = New System.Drawing.Point(10, 51)
        InheritanceIgnoreRadio.Name = "rdoBreakInheritThenAssignPermissions"
        InheritanceIgnoreRadio.Size = New System.Drawing.Size(223, 17)
        InheritanceIgnoreRadio.TabIndex = 30
        InheritanceIgnoreRadio.TabStop = True
        InheritanceIgnoreRadio.Text = "Break inheritance, then assign permissions"
        InheritanceIgnoreRadio.UseVisualStyleBackColor = True
        '
        'rdoInheritPermissionFromParentWeb
        '
        InheritanceBreakRadio.AutoSize = True
        InheritanceBreakRadio.Location = New System.Drawing.Point(10, 28)
        InheritanceBreakRadio.Name = "rdoInheritPermissionFromParentWeb"
        InheritanceBreakRadio.Size = New System.Drawing.Size(194, 17)
        InheritanceBreakRadio.TabIndex = 31
        InheritanceBreakRadio.TabStop = True
        InheritanceBreakRadio.Text = "Inherit permissions from parent web"
        InheritanceBreakRadio.UseVisualStyleBackColor = True
        '
        'grpAllPermissionOptions
        '
        InheritancePanel.Controls.Add(InheritanceDefaultRadio)
        InheritancePanel.Controls.Add(InheritanceIgnoreRadio)
        InheritancePanel.Controls.Add(InheritanceBreakRadio)
        InheritancePanel.Location = New System.Drawing.Point(591, 18)
        InheritancePanel.Name = "grpAllPermissionOptions"
        InheritancePanel.Size = New System.Drawing.Size(80, 48)
        InheritancePanel.TabIndex = 27
        InheritancePanel.Visible = False
        '
        'rdoAllPermissions
        '
        NoPermissionsRadio.AutoSize = True
        NoPermissionsRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        NoPermissionsRadio.Location = New System.Drawing.Point(13, 3)
        NoPermissionsRadio.Name = "rdoAllPermissions"
        NoPermissionsRadio.Size = New System.Drawing.Size(181, 17)
        NoPermissionsRadio.TabIndex = 0
        NoPermissionsRadio.TabStop = True
        NoPermissionsRadio.Text = "Migrate all permission settings"
        NoPermissionsRadio.UseVisualStyleBackColor = True
        '
        'rdoCustomPermissions
        '
        MigratePermissionsRadio.AutoSize = True
        MigratePermissionsRadio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        MigratePermissionsRadio.Location = New System.Drawing.Point(13, 49)
        MigratePermissionsRadio.Name = "rdoCustomPermissions"
        MigratePermissionsRadio.Size = New System.Drawing.Size(140, 17)
        MigratePermissionsRadio.TabIndex = 2
        MigratePermissionsRadio.TabStop = True
        MigratePermissionsRadio.Text = "Customize Permissions"
        MigratePermissionsRadio.UseVisualStyleBackColor = True
        '
        'lblChooseLevel
        '
        TitleLabel.Location = New System.Drawing.Point(30, 26)
        TitleLabel.Name = "lblChooseLevel"
        TitleLabel.Size = New System.Drawing.Size(489, 19)
        TitleLabel.TabIndex = 1
        TitleLabel.Text = "Choose how far below the top level of the site (site collection, web, etc.) to mig" & _
            "rate permissions"
        '
        'lblDirectoryAccessPermissonOptions
        '
        InfoLabel.AutoSize = True
        InfoLabel.Location = New System.Drawing.Point(29, 72)
        InfoLabel.Name = "lblDirectoryAccessPermissonOptions"
        InfoLabel.Size = New System.Drawing.Size(502, 13)
        InfoLabel.TabIndex = 3
        InfoLabel.Text = "Choose whether to migrate every permission on servers or only permissions below t" & _
            "he defined level"
        '
        'SPPermissionOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(InfoLabel)
        Me.Controls.Add(TitleLabel)
        Me.Controls.Add(MigratePermissionsRadio)
        Me.Controls.Add(InheritancePanel)
        Me.Controls.Add(NoPermissionsRadio)
        Me.Controls.Add(PermissionsGroup)
        Me.Description = Strings2.GetPageDescription()
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "AdditionalFileOptions"
        Me.Size = New System.Drawing.Size(694, 335)
        Me.ViewName = "SharePointpermissiom"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        RolesPanel.ResumeLayout(False)
        RolesPanel.PerformLayout()
        PermissionsGroup.ResumeLayout(False)
        PermissionsGroup.PerformLayout()
        UsersPanel.ResumeLayout(False)
        UsersPanel.PerformLayout()
        InheritancePanel.ResumeLayout(False)
        InheritancePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RolesPanel As System.Windows.Forms.Panel
    Friend WithEvents RolesUpdateRadio As RadioButton
    Friend WithEvents RolesReplaceRadio As RadioButton
    Friend WithEvents PermissionsGroup As GroupBox
    Friend WithEvents NoPermissionsRadio As RadioButton
    Friend WithEvents MigratePermissionsRadio As RadioButton
    Friend WithEvents TitleLabel As Label
    Friend WithEvents InfoLabel As Label
    Friend WithEvents RolesHeadingLabel As Label
    Friend WithEvents InheritancePanel As Panel
    Friend WithEvents UsersPanel As Panel
    Friend WithEvents UsersUpdateRadio As RadioButton
    Friend WithEvents UsersReplaceRadio As RadioButton
    Friend WithEvents InheritanceIgnoreRadio As RadioButton
    Friend WithEvents InheritanceBreakRadio As RadioButton
    Friend WithEvents RolesSkipRadio As RadioButton
    Friend WithEvents UsersSkipRadio As RadioButton
    Friend WithEvents HelpToolTip As ToolTip
    Friend WithEvents InheritanceDefaultRadio As RadioButton
    Friend WithEvents UsersCheckBox As CheckBox
    Friend WithEvents UsersHeadingLabel As Label
    Friend WithEvents RolesCheckBox As CheckBox
End Class
End Namespace
