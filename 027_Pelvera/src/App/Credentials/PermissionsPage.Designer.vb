Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PermissionsPage
    Inherits ReportData.WizardPageBase

    '''<summary>
    '''clean up any resources being used.
    '''</summary>
    '''<param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (Me.components Is Nothing) Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.ExistingOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ExistingReplaceRadio = New System.Windows.Forms.RadioButton()
        Me.ExistingSkipRadio = New System.Windows.Forms.RadioButton()
        Me.ExistingMergeRadio = New System.Windows.Forms.RadioButton()
        Me.GrantOptionsPanel = New System.Windows.Forms.Panel()
        Me.GrantAlternateRadio = New System.Windows.Forms.RadioButton()
        Me.GrantDefaultRadio = New System.Windows.Forms.RadioButton()
        Me.GrantLabel = New System.Windows.Forms.Label()
        Me.NtfsPanel = New System.Windows.Forms.Panel()
        Me.NtfsOptionsPanel = New System.Windows.Forms.Panel()
        Me.SharePanel = New System.Windows.Forms.Panel()
        Me.ShareControlsPanel = New System.Windows.Forms.Panel()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.ShareComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SharePermissionPanel = New System.Windows.Forms.Panel()
        Me.ShareHeaderLabel = New System.Windows.Forms.Label()
        Me.ShareSpecificRadio = New System.Windows.Forms.RadioButton()
        Me.ShareAllRadio = New System.Windows.Forms.RadioButton()
        Me.AssignmentDisabledRadio = New System.Windows.Forms.RadioButton()
        Me.AssignmentEnabledRadio = New System.Windows.Forms.RadioButton()
        Me.NtfsNoMappingRadio = New System.Windows.Forms.RadioButton()
        Me.NtfsCustomOption = New System.Windows.Forms.RadioButton()
        Me.MainPanel.SuspendLayout()
        Me.ExistingOptionsGroup.SuspendLayout()
        Me.GrantOptionsPanel.SuspendLayout()
        Me.NtfsPanel.SuspendLayout()
        Me.NtfsOptionsPanel.SuspendLayout()
        Me.SharePanel.SuspendLayout()
        Me.ShareControlsPanel.SuspendLayout()
        Me.SharePermissionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExistingOptionsGroup)
        Me.MainPanel.Controls.Add(Me.GrantOptionsPanel)
        Me.MainPanel.Controls.Add(Me.NtfsPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(649, 329)
        Me.MainPanel.TabIndex = 67
        '
        'ExistingOptionsGroup
        '
        Me.ExistingOptionsGroup.Controls.Add(Me.ExistingReplaceRadio)
        Me.ExistingOptionsGroup.Controls.Add(Me.ExistingSkipRadio)
        Me.ExistingOptionsGroup.Controls.Add(Me.ExistingMergeRadio)
        Me.ExistingOptionsGroup.Location = New System.Drawing.Point(56, 202)
        Me.ExistingOptionsGroup.Name = "gbExistingPermssions"
        Me.ExistingOptionsGroup.Size = New System.Drawing.Size(467, 93)
        Me.ExistingOptionsGroup.TabIndex = 93
        Me.ExistingOptionsGroup.TabStop = False
        Me.ExistingOptionsGroup.Text = "When existing permission constructor is specified:"
        '
        'ExistingReplaceRadio
        '
        Me.ExistingReplaceRadio.AutoSize = True
        Me.ExistingReplaceRadio.Location = New System.Drawing.Point(19, 66)
        Me.ExistingReplaceRadio.Name = "rbExistingPermssionsMerge"
        Me.ExistingReplaceRadio.Size = New System.Drawing.Size(262, 17)
        Me.ExistingReplaceRadio.TabIndex = 2
        Me.ExistingReplaceRadio.TabStop = True
        Me.ExistingReplaceRadio.Text = "Merge only the extra permissions on the document."
        Me.ExistingReplaceRadio.UseVisualStyleBackColor = True
        '
        'ExistingSkipRadio
        '
        Me.ExistingSkipRadio.AutoSize = True
        Me.ExistingSkipRadio.Checked = True
        Me.ExistingSkipRadio.Location = New System.Drawing.Point(19, 20)
        Me.ExistingSkipRadio.Name = "rbExistingPermssionsSkip"
        Me.ExistingSkipRadio.Size = New System.Drawing.Size(154, 17)
        Me.ExistingSkipRadio.TabIndex = 0
        Me.ExistingSkipRadio.TabStop = True
        Me.ExistingSkipRadio.Text = "Skip the existing permissions."
        Me.ExistingSkipRadio.UseVisualStyleBackColor = True
        '
        'ExistingMergeRadio
        '
        Me.ExistingMergeRadio.AutoSize = True
        Me.ExistingMergeRadio.Location = New System.Drawing.Point(19, 43)
        Me.ExistingMergeRadio.Name = "rbExistingPermssionsReplace"
        Me.ExistingMergeRadio.Size = New System.Drawing.Size(194, 17)
        Me.ExistingMergeRadio.TabIndex = 1
        Me.ExistingMergeRadio.TabStop = True
        Me.ExistingMergeRadio.Text = "Replace the existing Permissions."
        Me.ExistingMergeRadio.UseVisualStyleBackColor = True
        '
        'GrantOptionsPanel
        '
        Me.GrantOptionsPanel.Controls.Add(Me.GrantAlternateRadio)
        Me.GrantOptionsPanel.Controls.Add(Me.GrantDefaultRadio)
        Me.GrantOptionsPanel.Controls.Add(Me.GrantLabel)
        Me.GrantOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrantOptionsPanel.Location = New System.Drawing.Point(0, 166)
        Me.GrantOptionsPanel.Name = "grantPPnl"
        Me.GrantOptionsPanel.Size = New System.Drawing.Size(649, 30)
        Me.GrantOptionsPanel.TabIndex = 92
        '
        'GrantAlternateRadio
        '
        Me.GrantAlternateRadio.AutoSize = True
        Me.GrantAlternateRadio.Location = New System.Drawing.Point(549, 7)
        Me.GrantAlternateRadio.Name = "rbGrantPermissionYes"
        Me.GrantAlternateRadio.Size = New System.Drawing.Size(38, 17)
        Me.GrantAlternateRadio.TabIndex = 65
        Me.GrantAlternateRadio.Text = "Yes"
        Me.GrantAlternateRadio.UseVisualStyleBackColor = True
        '
        'GrantDefaultRadio
        '
        Me.GrantDefaultRadio.AutoSize = True
        Me.GrantDefaultRadio.Checked = True
        Me.GrantDefaultRadio.Location = New System.Drawing.Point(501, 7)
        Me.GrantDefaultRadio.Name = "rbGrantPermissionNo"
        Me.GrantDefaultRadio.Size = New System.Drawing.Size(42, 17)
        Me.GrantDefaultRadio.TabIndex = 64
        Me.GrantDefaultRadio.TabStop = True
        Me.GrantDefaultRadio.Text = "No"
        Me.GrantDefaultRadio.UseVisualStyleBackColor = True
        '
        'GrantLabel
        '
        Me.GrantLabel.AutoSize = True
        Me.GrantLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrantLabel.Location = New System.Drawing.Point(53, 9)
        Me.GrantLabel.Name = "lbGrantPermission"
        Me.GrantLabel.Size = New System.Drawing.Size(442, 13)
        Me.GrantLabel.TabIndex = 48
        Me.GrantLabel.Text = "Do you want to grant read permission on the folders level for list document works" & _
            "pace?"
        '
        'NtfsPanel
        '
        Me.NtfsPanel.Controls.Add(Me.NtfsOptionsPanel)
        Me.NtfsPanel.Controls.Add(Me.NtfsNoMappingRadio)
        Me.NtfsPanel.Controls.Add(Me.NtfsCustomOption)
        Me.NtfsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NtfsPanel.Location = New System.Drawing.Point(0, 0)
        Me.NtfsPanel.Name = "NTFSMappingPanel"
        Me.NtfsPanel.Size = New System.Drawing.Size(649, 166)
        Me.NtfsPanel.TabIndex = 68
        '
        'NtfsOptionsPanel
        '
        Me.NtfsOptionsPanel.Controls.Add(Me.SharePanel)
        Me.NtfsOptionsPanel.Controls.Add(Me.AssignmentDisabledRadio)
        Me.NtfsOptionsPanel.Controls.Add(Me.AssignmentEnabledRadio)
        Me.NtfsOptionsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NtfsOptionsPanel.Location = New System.Drawing.Point(0, 59)
        Me.NtfsOptionsPanel.Name = "pnlAssignmentOptions"
        Me.NtfsOptionsPanel.Size = New System.Drawing.Size(649, 107)
        Me.NtfsOptionsPanel.TabIndex = 92
        '
        'SharePanel
        '
        Me.SharePanel.Controls.Add(Me.ShareControlsPanel)
        Me.SharePanel.Controls.Add(Me.SharePermissionPanel)
        Me.SharePanel.Location = New System.Drawing.Point(75, 26)
        Me.SharePanel.Name = "pnlSharePermissionCotnrols"
        Me.SharePanel.Size = New System.Drawing.Size(553, 54)
        Me.SharePanel.TabIndex = 2
        '
        'ShareControlsPanel
        '
        Me.ShareControlsPanel.Controls.Add(Me.BrowseButton)
        Me.ShareControlsPanel.Controls.Add(Me.ShareComboBox)
        Me.ShareControlsPanel.Controls.Add(Me.Label2)
        Me.ShareControlsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShareControlsPanel.Location = New System.Drawing.Point(0, 27)
        Me.ShareControlsPanel.Name = "panSharePermissionTypeControls"
        Me.ShareControlsPanel.Size = New System.Drawing.Size(553, 27)
        Me.ShareControlsPanel.TabIndex = 98
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(369, 1)
        Me.BrowseButton.Name = "btnOpenPerGroup"
        Me.BrowseButton.Size = New System.Drawing.Size(35, 23)
        Me.BrowseButton.TabIndex = 59
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ShareComboBox
        '
        Me.ShareComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ShareComboBox.FormattingEnabled = True
        Me.ShareComboBox.Location = New System.Drawing.Point(153, 3)
        Me.ShareComboBox.Name = "cmbSharePermissionDeafult"
        Me.ShareComboBox.Size = New System.Drawing.Size(210, 21)
        Me.ShareComboBox.TabIndex = 58
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 15)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Existing Share permission type"
        '
        'SharePermissionPanel
        '
        Me.SharePermissionPanel.Controls.Add(Me.ShareHeaderLabel)
        Me.SharePermissionPanel.Controls.Add(Me.ShareSpecificRadio)
        Me.SharePermissionPanel.Controls.Add(Me.ShareAllRadio)
        Me.SharePermissionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SharePermissionPanel.Location = New System.Drawing.Point(0, 0)
        Me.SharePermissionPanel.Name = "pnlSharePermissionTypeOptions"
        Me.SharePermissionPanel.Size = New System.Drawing.Size(553, 27)
        Me.SharePermissionPanel.TabIndex = 97
        '
        'ShareHeaderLabel
        '
        Me.ShareHeaderLabel.AutoSize = True
        Me.ShareHeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShareHeaderLabel.Location = New System.Drawing.Point(3, 7)
        Me.ShareHeaderLabel.Name = "lblSharePermissionHeading"
        Me.ShareHeaderLabel.Size = New System.Drawing.Size(373, 13)
        Me.ShareHeaderLabel.TabIndex = 1
        Me.ShareHeaderLabel.Text = "When the document folder does not have unique permissions set on it,"
        '
        'ShareSpecificRadio
        '
        Me.ShareSpecificRadio.Location = New System.Drawing.Point(442, 5)
        Me.ShareSpecificRadio.Name = "rbSPDefaultpermsions"
        Me.ShareSpecificRadio.Size = New System.Drawing.Size(123, 17)
        Me.ShareSpecificRadio.TabIndex = 24
        Me.ShareSpecificRadio.Text = "use default Share permission."
        Me.ShareSpecificRadio.UseVisualStyleBackColor = True
        '
        'ShareAllRadio
        '
        Me.ShareAllRadio.AutoSize = True
        Me.ShareAllRadio.Checked = True
        Me.ShareAllRadio.Location = New System.Drawing.Point(382, 5)
        Me.ShareAllRadio.Name = "rbSpecifiedPermissions"
        Me.ShareAllRadio.Size = New System.Drawing.Size(50, 17)
        Me.ShareAllRadio.TabIndex = 23
        Me.ShareAllRadio.TabStop = True
        Me.ShareAllRadio.Text = "assign"
        Me.ShareAllRadio.UseVisualStyleBackColor = True
        '
        'AssignmentDisabledRadio
        '
        Me.AssignmentDisabledRadio.AutoSize = True
        Me.AssignmentDisabledRadio.Location = New System.Drawing.Point(56, 86)
        Me.AssignmentDisabledRadio.Name = "rbSharePerissions"
        Me.AssignmentDisabledRadio.Size = New System.Drawing.Size(352, 17)
        Me.AssignmentDisabledRadio.TabIndex = 1
        Me.AssignmentDisabledRadio.Text = "Grant permission on the ""Root"" and ""Folders"" at document workspace level."
        Me.AssignmentDisabledRadio.UseVisualStyleBackColor = True
        '
        'AssignmentEnabledRadio
        '
        Me.AssignmentEnabledRadio.AutoSize = True
        Me.AssignmentEnabledRadio.Checked = True
        Me.AssignmentEnabledRadio.Location = New System.Drawing.Point(56, 3)
        Me.AssignmentEnabledRadio.Name = "rbSharePermssionEnabled"
        Me.AssignmentEnabledRadio.Size = New System.Drawing.Size(83, 17)
        Me.AssignmentEnabledRadio.TabIndex = 0
        Me.AssignmentEnabledRadio.TabStop = True
        Me.AssignmentEnabledRadio.Text = ""
        Me.AssignmentEnabledRadio.UseVisualStyleBackColor = True
        '
        'NtfsNoMappingRadio
        '
        Me.NtfsNoMappingRadio.AutoSize = True
        Me.NtfsNoMappingRadio.Location = New System.Drawing.Point(18, 7)
        Me.NtfsNoMappingRadio.Name = "rbNTFSRootPermission"
        Me.NtfsNoMappingRadio.Size = New System.Drawing.Size(220, 17)
        Me.NtfsNoMappingRadio.TabIndex = 0
        Me.NtfsNoMappingRadio.TabStop = True
        Me.NtfsNoMappingRadio.Text = "Grant permission on the ""Root"" site only."
        Me.NtfsNoMappingRadio.UseVisualStyleBackColor = True
        '
        'NtfsCustomOption
        '
        Me.NtfsCustomOption.AutoSize = True
        Me.NtfsCustomOption.Checked = True
        Me.NtfsCustomOption.Location = New System.Drawing.Point(18, 33)
        Me.NtfsCustomOption.Name = "dt"
        Me.NtfsCustomOption.Size = New System.Drawing.Size(377, 17)
        Me.NtfsCustomOption.TabIndex = 65
        Me.NtfsCustomOption.TabStop = True
        Me.NtfsCustomOption.Text = "Grant NTFS permission on the root and other inner list document workspace group s" & _
            "ites."
        Me.NtfsCustomOption.UseVisualStyleBackColor = True
        '
        'PermissionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.MainPanel)
        Me.SetPageTitle("")
        Me.Name = "PermissionsOptionsPage"
        Me.Size = New System.Drawing.Size(649, 329)
        Me.SetPageDescription("")
        Me.MainPanel.ResumeLayout(False)
        Me.ExistingOptionsGroup.ResumeLayout(False)
        Me.ExistingOptionsGroup.PerformLayout()
        Me.GrantOptionsPanel.ResumeLayout(False)
        Me.GrantOptionsPanel.PerformLayout()
        Me.NtfsPanel.ResumeLayout(False)
        Me.NtfsPanel.PerformLayout()
        Me.NtfsOptionsPanel.ResumeLayout(False)
        Me.NtfsOptionsPanel.PerformLayout()
        Me.SharePanel.ResumeLayout(False)
        Me.ShareControlsPanel.ResumeLayout(False)
        Me.SharePermissionPanel.ResumeLayout(False)
        Me.SharePermissionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents NtfsCustomOption As System.Windows.Forms.RadioButton
    Friend WithEvents NtfsPanel As System.Windows.Forms.Panel
    Friend WithEvents GrantOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents GrantAlternateRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GrantDefaultRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GrantLabel As System.Windows.Forms.Label
    Friend WithEvents NtfsNoMappingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NtfsOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents AssignmentDisabledRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AssignmentEnabledRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SharePanel As System.Windows.Forms.Panel
    Friend WithEvents ShareControlsPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ShareComboBox As System.Windows.Forms.ComboBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SharePermissionPanel As System.Windows.Forms.Panel
    Friend WithEvents ShareHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ShareSpecificRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShareAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExistingReplaceRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingSkipRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingMergeRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
