Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PermissionOptionsPage
    Inherits WizardViews.WizardPageBase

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
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()


        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PermissionOptionsPage))
        Me.PermissionLabel = New System.Windows.Forms.Label
        Me.DonotExportPermissionRadioButton = New System.Windows.Forms.RadioButton
        Me.PermissionToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.UserRolePictureBox = New System.Windows.Forms.PictureBox
        Me.RoleUserPictureBox = New System.Windows.Forms.PictureBox
        Me.ExportXMLPictureBox = New System.Windows.Forms.PictureBox
        Me.InheritanceStatusPictureBox = New System.Windows.Forms.PictureBox
        Me.PermissionsOptionPanel = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.CreateMembershipandRoleCheckBox = New System.Windows.Forms.CheckBox
        Me.ExportItemPermissionCheckBox = New System.Windows.Forms.CheckBox
        Me.CreateInheritanceColumnCheckBox = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RoleUserRadioButton = New System.Windows.Forms.RadioButton
        Me.UserRoleRadioButton = New System.Windows.Forms.RadioButton
        Me.ExportListPermissionsCheckBox = New System.Windows.Forms.CheckBox
        Me.ExportSitePermissionsCheckBox = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ExportPermissionOptionRadioButton = New System.Windows.Forms.RadioButton
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserRolePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RoleUserPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExportXMLPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InheritanceStatusPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PermissionsOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PermissionLabel
        '
        Me.PermissionLabel.AutoSize = True
        Me.PermissionLabel.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PermissionLabel.Location = New System.Drawing.Point(3, 6)
        Me.PermissionLabel.Name = ReportStrings.PermissionLabelName
        Me.PermissionLabel.Size = New System.Drawing.Size(117, 13)
        Me.PermissionLabel.TabIndex = 0
        Me.PermissionLabel.Text = ReportStrings.PermissionLabelText
        '
        'DonotExportPermissionRadioButton
        '
        Me.DonotExportPermissionRadioButton.AutoSize = True
        Me.DonotExportPermissionRadioButton.Checked = True
        Me.DonotExportPermissionRadioButton.Location = New System.Drawing.Point(42, 33)
        Me.DonotExportPermissionRadioButton.Name = ReportStrings.DonotExportPermissionRadioButtonName
        Me.DonotExportPermissionRadioButton.Size = New System.Drawing.Size(146, 17)
        Me.DonotExportPermissionRadioButton.TabIndex = 1
        Me.DonotExportPermissionRadioButton.TabStop = True
        Me.DonotExportPermissionRadioButton.Text = ReportStrings.DonotExportPermissionText
        Me.DonotExportPermissionRadioButton.UseVisualStyleBackColor = True
        '
        'PermissionToolTip
        '
        Me.PermissionToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.PermissionToolTip.ToolTipTitle = ReportStrings.PermissionToolTipTitle
        '
        'UserRolePictureBox
        '
        Me.UserRolePictureBox.Location = New System.Drawing.Point(304, 47)
        Me.UserRolePictureBox.Name = ReportStrings.UserRolePictureBoxName
        Me.UserRolePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.UserRolePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.UserRolePictureBox.TabIndex = 14
        Me.UserRolePictureBox.TabStop = False
        Me.PermissionToolTip.SetToolTip(Me.UserRolePictureBox, ReportStrings.UserRoleToolTipText)
        '
        'RoleUserPictureBox
        '
        Me.RoleUserPictureBox.Location = New System.Drawing.Point(304, 71)
        Me.RoleUserPictureBox.Name = ReportStrings.RoleUserPictureBoxName
        Me.RoleUserPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.RoleUserPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.RoleUserPictureBox.TabIndex = 17
        Me.RoleUserPictureBox.TabStop = False
        Me.PermissionToolTip.SetToolTip(Me.RoleUserPictureBox, ReportStrings.RoleUserToolTipText)
        '
        'ExportXMLPictureBox
        '
        Me.ExportXMLPictureBox.Location = New System.Drawing.Point(421, 156)
        Me.ExportXMLPictureBox.Name = ReportStrings.ExportXMLPictureBoxName
        Me.ExportXMLPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.ExportXMLPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ExportXMLPictureBox.TabIndex = 26
        Me.ExportXMLPictureBox.TabStop = False
        Me.PermissionToolTip.SetToolTip(Me.ExportXMLPictureBox, resources.GetString(ReportStrings.ExportXMLToolTipResourceKey))
        '
        'InheritanceStatusPictureBox
        '
        Me.InheritanceStatusPictureBox.Location = New System.Drawing.Point(512, 111)
        Me.InheritanceStatusPictureBox.Name = ReportStrings.InheritanceStatusPictureBoxName
        Me.InheritanceStatusPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.InheritanceStatusPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.InheritanceStatusPictureBox.TabIndex = 27
        Me.InheritanceStatusPictureBox.TabStop = False
        Me.PermissionToolTip.SetToolTip(Me.InheritanceStatusPictureBox, ReportStrings.InheritanceStatusToolTipText)
        '
        'PermissionsOptionPanel
        '
        Me.PermissionsOptionPanel.Controls.Add(Me.InheritanceStatusPictureBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.ExportXMLPictureBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.Label4)
        Me.PermissionsOptionPanel.Controls.Add(Me.CreateMembershipandRoleCheckBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.ExportItemPermissionCheckBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.CreateInheritanceColumnCheckBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.Label3)
        Me.PermissionsOptionPanel.Controls.Add(Me.Label2)
        Me.PermissionsOptionPanel.Controls.Add(Me.RoleUserPictureBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.UserRolePictureBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.RoleUserRadioButton)
        Me.PermissionsOptionPanel.Controls.Add(Me.UserRoleRadioButton)
        Me.PermissionsOptionPanel.Controls.Add(Me.ExportListPermissionsCheckBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.ExportSitePermissionsCheckBox)
        Me.PermissionsOptionPanel.Controls.Add(Me.Label1)
        Me.PermissionsOptionPanel.Location = New System.Drawing.Point(42, 73)
        Me.PermissionsOptionPanel.Name = ReportStrings.PermissionsOptionPanelName
        Me.PermissionsOptionPanel.Size = New System.Drawing.Size(552, 205)
        Me.PermissionsOptionPanel.TabIndex = 14
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(29, 136)
        Me.Label4.Name = ReportStrings.Label4Name
        Me.Label4.Size = New System.Drawing.Size(121, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = ReportStrings.Label4Text
        '
        'CreateMembershipandRoleCheckBox
        '
        Me.CreateMembershipandRoleCheckBox.AutoSize = True
        Me.CreateMembershipandRoleCheckBox.Location = New System.Drawing.Point(47, 156)
        Me.CreateMembershipandRoleCheckBox.Name = ReportStrings.CreateMembershipandRoleCheckBoxName
        Me.CreateMembershipandRoleCheckBox.Size = New System.Drawing.Size(320, 17)
        Me.CreateMembershipandRoleCheckBox.TabIndex = 9
        Me.CreateMembershipandRoleCheckBox.Text = ReportStrings.CreateMembershipandRoleText
        Me.CreateMembershipandRoleCheckBox.UseVisualStyleBackColor = True
        '
        'ExportItemPermissionCheckBox
        '
        Me.ExportItemPermissionCheckBox.AutoSize = True
        Me.ExportItemPermissionCheckBox.Checked = True
        Me.ExportItemPermissionCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ExportItemPermissionCheckBox.Location = New System.Drawing.Point(245, 5)
        Me.ExportItemPermissionCheckBox.Name = ReportStrings.ExportItemPermissionCheckBoxName
        Me.ExportItemPermissionCheckBox.Size = New System.Drawing.Size(64, 17)
        Me.ExportItemPermissionCheckBox.TabIndex = 5
        Me.ExportItemPermissionCheckBox.Text = ReportStrings.ExportItemPermissionText
        Me.ExportItemPermissionCheckBox.UseVisualStyleBackColor = True
        '
        'CreateInheritanceColumnCheckBox
        '
        Me.CreateInheritanceColumnCheckBox.AutoSize = True
        Me.CreateInheritanceColumnCheckBox.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CreateInheritanceColumnCheckBox.Location = New System.Drawing.Point(47, 111)
        Me.CreateInheritanceColumnCheckBox.Name = ReportStrings.CreateInheritanceColumnCheckBoxName
        Me.CreateInheritanceColumnCheckBox.Size = New System.Drawing.Size(457, 17)
        Me.CreateInheritanceColumnCheckBox.TabIndex = 8
        Me.CreateInheritanceColumnCheckBox.Text = ReportStrings.CreateInheritanceColumnText
        Me.CreateInheritanceColumnCheckBox.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(29, 6)
        Me.Label3.Name = ReportStrings.Label3Name
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = ReportStrings.Label3Text
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(29, 91)
        Me.Label2.Name = ReportStrings.Label2Name
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = ReportStrings.Label2Text
        '
        'RoleUserRadioButton
        '
        Me.RoleUserRadioButton.AutoSize = True
        Me.RoleUserRadioButton.Location = New System.Drawing.Point(47, 69)
        Me.RoleUserRadioButton.Name = ReportStrings.RoleUserRadioButtonName
        Me.RoleUserRadioButton.Size = New System.Drawing.Size(239, 17)
        Me.RoleUserRadioButton.TabIndex = 7
        Me.RoleUserRadioButton.Text = ReportStrings.RoleUserFormatText
        Me.RoleUserRadioButton.UseVisualStyleBackColor = True
        '
        'UserRoleRadioButton
        '
        Me.UserRoleRadioButton.AutoSize = True
        Me.UserRoleRadioButton.Checked = True
        Me.UserRoleRadioButton.Location = New System.Drawing.Point(47, 46)
        Me.UserRoleRadioButton.Name = ReportStrings.UserRoleRadioButtonName
        Me.UserRoleRadioButton.Size = New System.Drawing.Size(239, 17)
        Me.UserRoleRadioButton.TabIndex = 6
        Me.UserRoleRadioButton.TabStop = True
        Me.UserRoleRadioButton.Text = ReportStrings.UserRoleFormatText
        Me.UserRoleRadioButton.UseVisualStyleBackColor = True
        '
        'ExportListPermissionsCheckBox
        '
        Me.ExportListPermissionsCheckBox.AutoSize = True
        Me.ExportListPermissionsCheckBox.Location = New System.Drawing.Point(197, 5)
        Me.ExportListPermissionsCheckBox.Name = ReportStrings.ExportListPermissionsCheckBoxName
        Me.ExportListPermissionsCheckBox.Size = New System.Drawing.Size(42, 17)
        Me.ExportListPermissionsCheckBox.TabIndex = 4
        Me.ExportListPermissionsCheckBox.Text = ReportStrings.ListText
        Me.ExportListPermissionsCheckBox.UseVisualStyleBackColor = True
        '
        'ExportSitePermissionsCheckBox
        '
        Me.ExportSitePermissionsCheckBox.AutoSize = True
        Me.ExportSitePermissionsCheckBox.Location = New System.Drawing.Point(147, 5)
        Me.ExportSitePermissionsCheckBox.Name = ReportStrings.ExportSitePermissionsCheckBoxName
        Me.ExportSitePermissionsCheckBox.Size = New System.Drawing.Size(44, 17)
        Me.ExportSitePermissionsCheckBox.TabIndex = 3
        Me.ExportSitePermissionsCheckBox.Text = ReportStrings.SiteText
        Me.ExportSitePermissionsCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ReportStrings.DefaultFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(29, 27)
        Me.Label1.Name = ReportStrings.Label1Name
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = ReportStrings.Label1Text
        '
        'ExportPermissionOptionRadioButton
        '
        Me.ExportPermissionOptionRadioButton.AutoSize = True
        Me.ExportPermissionOptionRadioButton.Location = New System.Drawing.Point(42, 56)
        Me.ExportPermissionOptionRadioButton.Name = ReportStrings.ExportPermissionOptionRadioButtonName
        Me.ExportPermissionOptionRadioButton.Size = New System.Drawing.Size(112, 17)
        Me.ExportPermissionOptionRadioButton.TabIndex = 2
        Me.ExportPermissionOptionRadioButton.Text = ReportStrings.ExportPermissionText
        Me.ExportPermissionOptionRadioButton.UseVisualStyleBackColor = True
        '
        'PermissionOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ExportPermissionOptionRadioButton)
        Me.Controls.Add(Me.PermissionsOptionPanel)
        Me.Controls.Add(Me.DonotExportPermissionRadioButton)
        Me.Controls.Add(Me.PermissionLabel)
        Me.Description = ReportStrings.PermissionPageDescription
        Me.Name = ReportStrings.PermissionOptionsPageName
        Me.Size = New System.Drawing.Size(628, 301)
        Me.Text = ReportStrings.PermissionPageDesignerText
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserRolePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RoleUserPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExportXMLPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InheritanceStatusPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PermissionsOptionPanel.ResumeLayout(False)
        Me.PermissionsOptionPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PermissionLabel As System.Windows.Forms.Label
    Friend WithEvents DonotExportPermissionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PermissionToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents PermissionsOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents RoleUserRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UserRoleRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportListPermissionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ExportPermissionOptionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportSitePermissionsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CreateInheritanceColumnCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CreateMembershipandRoleCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExportItemPermissionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RoleUserPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents UserRolePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExportXMLPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents InheritanceStatusPictureBox As System.Windows.Forms.PictureBox

End Class
End Namespace
