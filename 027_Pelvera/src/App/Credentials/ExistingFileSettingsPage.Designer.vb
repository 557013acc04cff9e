Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExistingFileSettingsPage
    Inherits ReportData.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExistingFileSettingsPage))
        Me.OverwriteOption = New System.Windows.Forms.RadioButton
        Me.CheckedOutOption = New System.Windows.Forms.RadioButton
        Me.IgnoreOption = New System.Windows.Forms.RadioButton
        Me.HeaderPanel = New System.Windows.Forms.Panel
        Me.PrimaryNameLabel = New System.Windows.Forms.Label
        Me.SecondaryNameLabel = New System.Windows.Forms.Label
        Me.SecondaryNamePanel = New System.Windows.Forms.Panel
        Me.SecondaryNameTextBox = New System.Windows.Forms.TextBox
        Me.PrimaryNamePanel = New System.Windows.Forms.Panel
        Me.PrimaryNameTextBox = New System.Windows.Forms.TextBox
        Me.RenameOption = New System.Windows.Forms.RadioButton
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.ApplyAllCheckBox = New System.Windows.Forms.CheckBox
        Me.PromptGroupBox = New System.Windows.Forms.GroupBox
        Me.AutoCheckOutCheckBox = New System.Windows.Forms.CheckBox
        Me.LeftPanel = New System.Windows.Forms.Panel
        Me.CheckedOutUserGroup = New System.Windows.Forms.GroupBox
        Me.CheckedOutNoneOption = New System.Windows.Forms.RadioButton
        Me.CheckedOutSelfOption = New System.Windows.Forms.RadioButton
        Me.CheckedOutOtherOption = New System.Windows.Forms.RadioButton
        Me.CheckedOutPanel = New System.Windows.Forms.Panel
        Me.LegacyOptionCheckBox = New System.Windows.Forms.CheckBox
        Me.HeaderPanel.SuspendLayout()
        Me.SecondaryNamePanel.SuspendLayout()
        Me.PrimaryNamePanel.SuspendLayout()
        Me.PromptGroupBox.SuspendLayout()
        Me.CheckedOutUserGroup.SuspendLayout()
        Me.CheckedOutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OverwriteOption
        '
        Me.OverwriteOption.AutoSize = True
        Me.OverwriteOption.Checked = True
        Me.OverwriteOption.Location = New System.Drawing.Point(18, 26)
        Me.OverwriteOption.Name = App.Wizard.Strings2.eys
        Me.OverwriteOption.Size = New System.Drawing.Size(106, 17)
        Me.OverwriteOption.TabIndex = 1
        Me.OverwriteOption.TabStop = True
        Me.OverwriteOption.Text = App.Wizard.Strings2.eyt
        Me.OverwriteOption.UseVisualStyleBackColor = True
        '
        'CheckedOutOption
        '
        Me.CheckedOutOption.AutoSize = True
        Me.CheckedOutOption.Location = New System.Drawing.Point(18, 95)
        Me.CheckedOutOption.Name = App.Wizard.Strings2.eyu
        Me.CheckedOutOption.Size = New System.Drawing.Size(119, 17)
        Me.CheckedOutOption.TabIndex = 3
        Me.CheckedOutOption.TabStop = True
        Me.CheckedOutOption.Text = App.Wizard.Strings2.eyv
        Me.CheckedOutOption.UseVisualStyleBackColor = True
        '
        'IgnoreOption
        '
        Me.IgnoreOption.AutoSize = True
        Me.IgnoreOption.Location = New System.Drawing.Point(18, 49)
        Me.IgnoreOption.Name = App.Wizard.Strings2.eyw
        Me.IgnoreOption.Size = New System.Drawing.Size(73, 17)
        Me.IgnoreOption.TabIndex = 2
        Me.IgnoreOption.TabStop = True
        Me.IgnoreOption.Text = App.Wizard.Strings2.eyx
        Me.IgnoreOption.UseVisualStyleBackColor = True
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.PrimaryNameLabel)
        Me.HeaderPanel.Controls.Add(Me.SecondaryNameLabel)
        Me.HeaderPanel.Controls.Add(Me.SecondaryNamePanel)
        Me.HeaderPanel.Controls.Add(Me.PrimaryNamePanel)
        Me.HeaderPanel.Controls.Add(Me.RenameOption)
        Me.HeaderPanel.Controls.Add(Me.DescriptionLabel)
        Me.HeaderPanel.Controls.Add(Me.OverwriteOption)
        Me.HeaderPanel.Controls.Add(Me.IgnoreOption)
        Me.HeaderPanel.Controls.Add(Me.CheckedOutOption)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = App.Wizard.Strings2.eyy
        Me.HeaderPanel.Size = New System.Drawing.Size(630, 123)
        Me.HeaderPanel.TabIndex = 0
        '
        'PrimaryNameLabel
        '
        Me.PrimaryNameLabel.AutoSize = True
        Me.PrimaryNameLabel.Location = New System.Drawing.Point(328, 74)
        Me.PrimaryNameLabel.Name = App.Wizard.Strings2.cks
        Me.PrimaryNameLabel.Size = New System.Drawing.Size(109, 13)
        Me.PrimaryNameLabel.TabIndex = 9
        Me.PrimaryNameLabel.Text = App.Wizard.Strings2.eyz
        '
        'SecondaryNameLabel
        '
        Me.SecondaryNameLabel.Location = New System.Drawing.Point(462, 93)
        Me.SecondaryNameLabel.Name = App.Wizard.Strings2.ckp
        Me.SecondaryNameLabel.Size = New System.Drawing.Size(168, 19)
        Me.SecondaryNameLabel.TabIndex = 8
        Me.SecondaryNameLabel.Text = App.Wizard.Strings2.eza
        '
        'SecondaryNamePanel
        '
        Me.SecondaryNamePanel.Controls.Add(Me.SecondaryNameTextBox)
        Me.SecondaryNamePanel.Location = New System.Drawing.Point(443, 69)
        Me.SecondaryNamePanel.Name = App.Wizard.Strings2.ezb
        Me.SecondaryNamePanel.Size = New System.Drawing.Size(100, 21)
        Me.SecondaryNamePanel.TabIndex = 7
        '
        'SecondaryNameTextBox
        '
        Me.SecondaryNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SecondaryNameTextBox.Enabled = False
        Me.SecondaryNameTextBox.Location = New System.Drawing.Point(0, 0)
        Me.SecondaryNameTextBox.Name = App.Wizard.Strings2.ezc
        Me.SecondaryNameTextBox.Size = New System.Drawing.Size(100, 21)
        Me.SecondaryNameTextBox.TabIndex = 6
        '
        'PrimaryNamePanel
        '
        Me.PrimaryNamePanel.Controls.Add(Me.PrimaryNameTextBox)
        Me.PrimaryNamePanel.Location = New System.Drawing.Point(227, 69)
        Me.PrimaryNamePanel.Name = App.Wizard.Strings2.ezd
        Me.PrimaryNamePanel.Size = New System.Drawing.Size(100, 21)
        Me.PrimaryNamePanel.TabIndex = 5
        '
        'PrimaryNameTextBox
        '
        Me.PrimaryNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrimaryNameTextBox.Enabled = False
        Me.PrimaryNameTextBox.Location = New System.Drawing.Point(0, 0)
        Me.PrimaryNameTextBox.Name = App.Wizard.Strings2.eze
        Me.PrimaryNameTextBox.Size = New System.Drawing.Size(100, 21)
        Me.PrimaryNameTextBox.TabIndex = 6
        '
        'RenameOption
        '
        Me.RenameOption.AutoSize = True
        Me.RenameOption.Location = New System.Drawing.Point(18, 72)
        Me.RenameOption.Name = App.Wizard.Strings2.ezf
        Me.RenameOption.Size = New System.Drawing.Size(207, 17)
        Me.RenameOption.TabIndex = 4
        Me.RenameOption.TabStop = True
        Me.RenameOption.Text = App.Wizard.Strings2.ezg
        Me.RenameOption.UseVisualStyleBackColor = True
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(5, 6)
        Me.DescriptionLabel.Name = App.Wizard.Strings2.ezh
        Me.DescriptionLabel.Size = New System.Drawing.Size(340, 13)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = App.Wizard.Strings2.ezi
        '
        'ApplyAllCheckBox
        '
        Me.ApplyAllCheckBox.AutoSize = True
        Me.ApplyAllCheckBox.Location = New System.Drawing.Point(356, 221)
        Me.ApplyAllCheckBox.Name = App.Wizard.Strings2.ezj
        Me.ApplyAllCheckBox.Size = New System.Drawing.Size(271, 17)
        Me.ApplyAllCheckBox.TabIndex = 3
        Me.ApplyAllCheckBox.Text = App.Wizard.Strings2.ezk
        Me.ApplyAllCheckBox.UseVisualStyleBackColor = True
        '
        'PromptGroupBox
        '
        Me.PromptGroupBox.Controls.Add(Me.AutoCheckOutCheckBox)
        Me.PromptGroupBox.Location = New System.Drawing.Point(3, 220)
        Me.PromptGroupBox.Name = App.Wizard.Strings2.ªҰ
        Me.PromptGroupBox.Size = New System.Drawing.Size(615, 65)
        Me.PromptGroupBox.TabIndex = 3
        Me.PromptGroupBox.TabStop = False
        Me.PromptGroupBox.Text = App.Wizard.Strings2.ªұ
        Me.PromptGroupBox.Visible = False
        '
        'AutoCheckOutCheckBox
        '
        Me.AutoCheckOutCheckBox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AutoCheckOutCheckBox.Location = New System.Drawing.Point(16, 26)
        Me.AutoCheckOutCheckBox.Name = App.Wizard.Strings2.ªҲ
        Me.AutoCheckOutCheckBox.Size = New System.Drawing.Size(593, 31)
        Me.AutoCheckOutCheckBox.TabIndex = 1
        Me.AutoCheckOutCheckBox.Text = resources.GetString(App.Wizard.Strings2.ªҳ)
        Me.AutoCheckOutCheckBox.UseVisualStyleBackColor = True
        Me.AutoCheckOutCheckBox.Visible = False
        '
        'LeftPanel
        '
        Me.LeftPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.LeftPanel.Location = New System.Drawing.Point(0, 0)
        Me.LeftPanel.Name = App.Wizard.Strings2.ezl
        Me.LeftPanel.Size = New System.Drawing.Size(30, 95)
        Me.LeftPanel.TabIndex = 0
        '
        'CheckedOutUserGroup
        '
        Me.CheckedOutUserGroup.Controls.Add(Me.CheckedOutNoneOption)
        Me.CheckedOutUserGroup.Controls.Add(Me.CheckedOutSelfOption)
        Me.CheckedOutUserGroup.Controls.Add(Me.CheckedOutOtherOption)
        Me.CheckedOutUserGroup.Location = New System.Drawing.Point(36, 0)
        Me.CheckedOutUserGroup.Name = App.Wizard.Strings2.eya
        Me.CheckedOutUserGroup.Size = New System.Drawing.Size(449, 90)
        Me.CheckedOutUserGroup.TabIndex = 2
        Me.CheckedOutUserGroup.TabStop = False
        Me.CheckedOutUserGroup.Text = App.Wizard.Strings2.eyb
        '
        'CheckedOutNoneOption
        '
        Me.CheckedOutNoneOption.AutoSize = True
        Me.CheckedOutNoneOption.Location = New System.Drawing.Point(21, 67)
        Me.CheckedOutNoneOption.Name = App.Wizard.Strings2.eyc
        Me.CheckedOutNoneOption.Size = New System.Drawing.Size(181, 17)
        Me.CheckedOutNoneOption.TabIndex = 2
        Me.CheckedOutNoneOption.TabStop = True
        Me.CheckedOutNoneOption.Text = App.Wizard.Strings2.eyd
        Me.CheckedOutNoneOption.UseVisualStyleBackColor = True
        '
        'CheckedOutSelfOption
        '
        Me.CheckedOutSelfOption.AutoSize = True
        Me.CheckedOutSelfOption.Checked = True
        Me.CheckedOutSelfOption.Location = New System.Drawing.Point(21, 21)
        Me.CheckedOutSelfOption.Name = App.Wizard.Strings2.eye
        Me.CheckedOutSelfOption.Size = New System.Drawing.Size(79, 17)
        Me.CheckedOutSelfOption.TabIndex = 0
        Me.CheckedOutSelfOption.TabStop = True
        Me.CheckedOutSelfOption.Text = App.Wizard.Strings2.eyf
        Me.CheckedOutSelfOption.UseVisualStyleBackColor = True
        '
        'CheckedOutOtherOption
        '
        Me.CheckedOutOtherOption.AutoSize = True
        Me.CheckedOutOtherOption.Location = New System.Drawing.Point(21, 44)
        Me.CheckedOutOtherOption.Name = App.Wizard.Strings2.eyg
        Me.CheckedOutOtherOption.Size = New System.Drawing.Size(143, 17)
        Me.CheckedOutOtherOption.TabIndex = 1
        Me.CheckedOutOtherOption.TabStop = True
        Me.CheckedOutOtherOption.Text = App.Wizard.Strings2.eyh
        Me.CheckedOutOtherOption.UseVisualStyleBackColor = True
        '
        'CheckedOutPanel
        '
        Me.CheckedOutPanel.Controls.Add(Me.CheckedOutUserGroup)
        Me.CheckedOutPanel.Controls.Add(Me.LeftPanel)
        Me.CheckedOutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckedOutPanel.Enabled = False
        Me.CheckedOutPanel.Location = New System.Drawing.Point(0, 123)
        Me.CheckedOutPanel.Name = App.Wizard.Strings2.ezm
        Me.CheckedOutPanel.Size = New System.Drawing.Size(630, 95)
        Me.CheckedOutPanel.TabIndex = 1
        '
        'LegacyOptionCheckBox
        '
        Me.LegacyOptionCheckBox.AutoSize = True
        Me.LegacyOptionCheckBox.Location = New System.Drawing.Point(18, 285)
        Me.LegacyOptionCheckBox.Name = App.Wizard.Strings2.ezn
        Me.LegacyOptionCheckBox.Size = New System.Drawing.Size(330, 17)
        Me.LegacyOptionCheckBox.TabIndex = 4
        Me.LegacyOptionCheckBox.Text = App.Wizard.Strings2.ezo
        Me.LegacyOptionCheckBox.UseVisualStyleBackColor = True
        Me.LegacyOptionCheckBox.Visible = False
        '
        'ExistingFileSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.LegacyOptionCheckBox)
        Me.Controls.Add(Me.PromptGroupBox)
        Me.Controls.Add(Me.ApplyAllCheckBox)
        Me.Controls.Add(Me.CheckedOutPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Description = App.Wizard.Strings2.ezp
        Me.Name = App.Wizard.Strings2.ezq
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = App.Wizard.Strings2.ezr
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        Me.SecondaryNamePanel.ResumeLayout(False)
        Me.SecondaryNamePanel.PerformLayout()
        Me.PrimaryNamePanel.ResumeLayout(False)
        Me.PrimaryNamePanel.PerformLayout()
        Me.PromptGroupBox.ResumeLayout(False)
        Me.CheckedOutUserGroup.ResumeLayout(False)
        Me.CheckedOutUserGroup.PerformLayout()
        Me.CheckedOutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OverwriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreOption As System.Windows.Forms.RadioButton
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents ApplyAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PromptGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents LeftPanel As System.Windows.Forms.Panel
    Friend WithEvents CheckedOutUserGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CheckedOutNoneOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutSelfOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutOtherOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutPanel As System.Windows.Forms.Panel
    Friend WithEvents AutoCheckOutCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LegacyOptionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PrimaryNamePanel As System.Windows.Forms.Panel
    Friend WithEvents RenameOption As System.Windows.Forms.RadioButton
    Friend WithEvents SecondaryNamePanel As System.Windows.Forms.Panel
    Friend WithEvents SecondaryNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrimaryNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondaryNameLabel As System.Windows.Forms.Label
    Friend WithEvents PrimaryNameLabel As System.Windows.Forms.Label
End Class
End Namespace
