Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseSettingsPage
    Inherits Global.ReportData.WizardPageBase

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseSettingsPage))
        Me.locationPanel = New System.Windows.Forms.Panel()
        Me.locationTextBox = New System.Windows.Forms.TextBox()
        Me.locationLabel = New System.Windows.Forms.Label()
        Me.profilePanel = New System.Windows.Forms.Panel()
        Me.SampleFilesIcon = New System.Windows.Forms.PictureBox()
        Me.ProtectCheckBox = New System.Windows.Forms.CheckBox()
        Me.passwordTextBox = New System.Windows.Forms.TextBox()
        Me.passwordLabel = New System.Windows.Forms.Label()
        Me.ProfileComboBox = New System.Windows.Forms.ComboBox()
        Me.ManageButton = New System.Windows.Forms.Button()
        Me.profileLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.useProfileRadioButton = New System.Windows.Forms.RadioButton()
        Me.useDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.locationPanel.SuspendLayout()
        Me.profilePanel.SuspendLayout()
        CType(Me.SampleFilesIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'locationPanel
        '
        Me.locationPanel.Controls.Add(Me.locationTextBox)
        Me.locationPanel.Controls.Add(Me.locationLabel)
        Me.locationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.locationPanel.Location = New System.Drawing.Point(0, 0)
        Me.locationPanel.Name = Global.App.Wizard.Strings2.ekq()
        Me.locationPanel.Size = New System.Drawing.Size(630, 26)
        Me.locationPanel.TabIndex = 0
        '
        'locationTextBox
        '
        Me.locationTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.locationTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.locationTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.locationTextBox.Location = New System.Drawing.Point(44, 2)
        Me.locationTextBox.Name = Global.App.Wizard.Strings2.cvm()
        Me.locationTextBox.ReadOnly = True
        Me.locationTextBox.Size = New System.Drawing.Size(560, 21)
        Me.locationTextBox.TabIndex = 1
        '
        'locationLabel
        '
        Me.locationLabel.AutoSize = True
        Me.locationLabel.Location = New System.Drawing.Point(3, 6)
        Me.locationLabel.Name = Global.App.Wizard.Strings2.ebh()
        Me.locationLabel.Size = New System.Drawing.Size(33, 13)
        Me.locationLabel.TabIndex = 0
        Me.locationLabel.Text = Global.App.Wizard.Strings2.ebi()
        '
        'profilePanel
        '
        Me.profilePanel.Controls.Add(Me.SampleFilesIcon)
        Me.profilePanel.Controls.Add(Me.ProtectCheckBox)
        Me.profilePanel.Controls.Add(Me.passwordTextBox)
        Me.profilePanel.Controls.Add(Me.passwordLabel)
        Me.profilePanel.Controls.Add(Me.ProfileComboBox)
        Me.profilePanel.Controls.Add(Me.ManageButton)
        Me.profilePanel.Controls.Add(Me.profileLabel)
        Me.profilePanel.Controls.Add(Me.DescriptionLabel)
        Me.profilePanel.Enabled = False
        Me.profilePanel.Location = New System.Drawing.Point(63, 137)
        Me.profilePanel.Name = Global.App.Wizard.Strings2.eav()
        Me.profilePanel.Size = New System.Drawing.Size(537, 135)
        Me.profilePanel.TabIndex = 5
        '
        'SampleFilesIcon
        '
        Me.SampleFilesIcon.Image = Global.My.Resources.Resources.ViewSampleFilesIcon
        Me.SampleFilesIcon.Location = New System.Drawing.Point(484, 108)
        Me.SampleFilesIcon.Name = Global.App.Wizard.Strings2.ekr()
        Me.SampleFilesIcon.Size = New System.Drawing.Size(18, 17)
        Me.SampleFilesIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SampleFilesIcon.TabIndex = 46
        Me.SampleFilesIcon.TabStop = False
        Me.SampleFilesIcon.Visible = False
        '
        'ProtectCheckBox
        '
        Me.ProtectCheckBox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ProtectCheckBox.Location = New System.Drawing.Point(75, 80)
        Me.ProtectCheckBox.Name = Global.App.Wizard.Strings2.eks()
        Me.ProtectCheckBox.Size = New System.Drawing.Size(461, 52)
        Me.ProtectCheckBox.TabIndex = 6
        Me.ProtectCheckBox.Text = resources.GetString(Global.App.Wizard.Strings2.ekt())
        Me.ProtectCheckBox.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ProtectCheckBox.UseVisualStyleBackColor = True
        '
        'passwordTextBox
        '
        Me.passwordTextBox.Location = New System.Drawing.Point(75, 51)
        Me.passwordTextBox.Name = Global.App.Wizard.Strings2.eax()
        Me.passwordTextBox.Size = New System.Drawing.Size(256, 21)
        Me.passwordTextBox.TabIndex = 5
        Me.passwordTextBox.UseSystemPasswordChar = True
        '
        'passwordLabel
        '
        Me.passwordLabel.AutoSize = True
        Me.passwordLabel.Location = New System.Drawing.Point(3, 54)
        Me.passwordLabel.Name = Global.App.Wizard.Strings2.eay()
        Me.passwordLabel.Size = New System.Drawing.Size(60, 13)
        Me.passwordLabel.TabIndex = 4
        Me.passwordLabel.Text = Global.App.Wizard.Strings2.eku()
        '
        'ProfileComboBox
        '
        Me.ProfileComboBox.FormattingEnabled = True
        Me.ProfileComboBox.Location = New System.Drawing.Point(75, 5)
        Me.ProfileComboBox.Name = Global.App.Wizard.Strings2.cpm()
        Me.ProfileComboBox.Size = New System.Drawing.Size(256, 21)
        Me.ProfileComboBox.TabIndex = 1
        '
        'ManageButton
        '
        Me.ManageButton.Location = New System.Drawing.Point(337, 4)
        Me.ManageButton.Name = Global.App.Wizard.Strings2.eaw()
        Me.ManageButton.Size = New System.Drawing.Size(28, 23)
        Me.ManageButton.TabIndex = 2
        Me.ManageButton.Text = Global.App.Wizard.Strings2.csv()
        Me.ManageButton.UseVisualStyleBackColor = True
        '
        'profileLabel
        '
        Me.profileLabel.AutoSize = True
        Me.profileLabel.Location = New System.Drawing.Point(3, 8)
        Me.profileLabel.Name = Global.App.Wizard.Strings2.eba()
        Me.profileLabel.Size = New System.Drawing.Size(66, 13)
        Me.profileLabel.TabIndex = 0
        Me.profileLabel.Text = Global.App.Wizard.Strings2.ekv()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(73, 29)
        Me.DescriptionLabel.Name = Global.App.Wizard.Strings2.cog()
        Me.DescriptionLabel.Size = New System.Drawing.Size(259, 13)
        Me.DescriptionLabel.TabIndex = 3
        Me.DescriptionLabel.Text = Global.App.Wizard.Strings2.csx()
        '
        'useProfileRadioButton
        '
        Me.useProfileRadioButton.AutoSize = True
        Me.useProfileRadioButton.Font = New System.Drawing.Font(Global.App.Wizard.Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.useProfileRadioButton.Location = New System.Drawing.Point(44, 81)
        Me.useProfileRadioButton.Name = Global.App.Wizard.Strings2.ebc()
        Me.useProfileRadioButton.Size = New System.Drawing.Size(324, 17)
        Me.useProfileRadioButton.TabIndex = 3
        Me.useProfileRadioButton.Text = Global.App.Wizard.Strings2.ebd()
        Me.useProfileRadioButton.UseVisualStyleBackColor = True
        '
        'useDefaultRadioButton
        '
        Me.useDefaultRadioButton.AutoSize = True
        Me.useDefaultRadioButton.Checked = True
        Me.useDefaultRadioButton.Font = New System.Drawing.Font(Global.App.Wizard.Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.useDefaultRadioButton.Location = New System.Drawing.Point(44, 32)
        Me.useDefaultRadioButton.Name = Global.App.Wizard.Strings2.ebe()
        Me.useDefaultRadioButton.Size = New System.Drawing.Size(377, 17)
        Me.useDefaultRadioButton.TabIndex = 1
        Me.useDefaultRadioButton.TabStop = True
        Me.useDefaultRadioButton.Text = Global.App.Wizard.Strings2.ebf()
        Me.useDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(60, 103)
        Me.NoteLabel.Name = Global.App.Wizard.Strings2.ь()
        Me.NoteLabel.Size = New System.Drawing.Size(543, 30)
        Me.NoteLabel.TabIndex = 4
        Me.NoteLabel.Text = Global.App.Wizard.Strings2.dyy()
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(60, 54)
        Me.HintLabel.Name = Global.App.Wizard.Strings2.ckp()
        Me.HintLabel.Size = New System.Drawing.Size(313, 13)
        Me.HintLabel.TabIndex = 2
        Me.HintLabel.Text = Global.App.Wizard.Strings2.dzg()
        '
        'HelpToolTip
        '
        Me.HelpToolTip.IsBalloon = True
        '
        'DatabaseSettingsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.profilePanel)
        Me.Controls.Add(Me.useProfileRadioButton)
        Me.Controls.Add(Me.useDefaultRadioButton)
        Me.Controls.Add(Me.locationPanel)
        Me.__n7fc9f99984959c3a45b80cfe(resources.GetString(Global.App.Wizard.Strings2.hmc()))
        Me.Name = Global.App.Wizard.Strings2.ekl()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.BYMBGZ(Global.App.Wizard.Strings2.ekw())
        Me.locationPanel.ResumeLayout(False)
        Me.locationPanel.PerformLayout()
        Me.profilePanel.ResumeLayout(False)
        Me.profilePanel.PerformLayout()
        CType(Me.SampleFilesIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents locationPanel As System.Windows.Forms.Panel
    Private WithEvents locationTextBox As System.Windows.Forms.TextBox
    Private WithEvents locationLabel As System.Windows.Forms.Label
    Private WithEvents profilePanel As System.Windows.Forms.Panel
    Private WithEvents passwordTextBox As System.Windows.Forms.TextBox
    Private WithEvents passwordLabel As System.Windows.Forms.Label
    Private WithEvents profileLabel As System.Windows.Forms.Label
    Private WithEvents useProfileRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents useDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProfileComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ManageButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SampleFilesIcon As System.Windows.Forms.PictureBox
    Friend WithEvents ProtectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
