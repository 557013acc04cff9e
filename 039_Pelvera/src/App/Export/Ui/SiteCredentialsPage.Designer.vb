Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteCredentialsPage
    Inherits WizardFramework.WizardPageBase
    Implements WizardFramework.IWizardStep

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiteCredentialsPage))
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.DestinationPanel = New System.Windows.Forms.Panel
        Me.DestinationHelpIcon = New System.Windows.Forms.PictureBox
        Me.DestinationPasswordTextBox = New System.Windows.Forms.TextBox
        Me.DestinationUserLabel = New System.Windows.Forms.Label
        Me.DestinationPasswordLabel = New System.Windows.Forms.Label
        Me.DestinationUserPanel = New System.Windows.Forms.Panel
        Me.DestinationBrowseButton = New System.Windows.Forms.Button
        Me.DestinationUserComboBox = New System.Windows.Forms.ComboBox
        Me.DestinationStoredCredentialRadioButton = New System.Windows.Forms.RadioButton
        Me.DestinationEffectiveAccountRadioButton = New System.Windows.Forms.RadioButton
        Me.SourceHeaderLabel = New System.Windows.Forms.Label
        Me.SourcePanel = New System.Windows.Forms.Panel
        Me.SourceHelpIcon = New System.Windows.Forms.PictureBox
        Me.SourcePasswordTextBox = New System.Windows.Forms.TextBox
        Me.SourcePasswordLabel = New System.Windows.Forms.Label
        Me.SourceUserLabel = New System.Windows.Forms.Label
        Me.SourceUserPanel = New System.Windows.Forms.Panel
        Me.SourceBrowseButton = New System.Windows.Forms.Button
        Me.SourceUserComboBox = New System.Windows.Forms.ComboBox
        Me.SourceStoredCredentialRadioButton = New System.Windows.Forms.RadioButton
        Me.SourceEffectiveAccountRadioButton = New System.Windows.Forms.RadioButton
        Me.DestinationPanel.SuspendLayout()
        CType(Me.DestinationHelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DestinationUserPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        CType(Me.SourceHelpIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SourceUserPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(4, 0)
        Me.TitleLabel.Name = ResourceStrings.bxg()
        Me.TitleLabel.Size = New System.Drawing.Size(145, 13)
        Me.TitleLabel.TabIndex = 6
        Me.TitleLabel.Text = ResourceStrings.bxh()
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationPanel.Controls.Add(Me.DestinationHelpIcon)
        Me.DestinationPanel.Controls.Add(Me.DestinationPasswordTextBox)
        Me.DestinationPanel.Controls.Add(Me.DestinationUserLabel)
        Me.DestinationPanel.Controls.Add(Me.DestinationPasswordLabel)
        Me.DestinationPanel.Controls.Add(Me.DestinationUserPanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationStoredCredentialRadioButton)
        Me.DestinationPanel.Controls.Add(Me.DestinationEffectiveAccountRadioButton)
        Me.DestinationPanel.Location = New System.Drawing.Point(30, 167)
        Me.DestinationPanel.Name = ResourceStrings.bxi()
        Me.DestinationPanel.Size = New System.Drawing.Size(576, 125)
        Me.DestinationPanel.TabIndex = 9
        '
        'DestinationHelpIcon
        '
        Me.DestinationHelpIcon.Image = My.Resources.Resources.ViewSampleFilesIcon
        Me.DestinationHelpIcon.Location = New System.Drawing.Point(542, 30)
        Me.DestinationHelpIcon.Name = ResourceStrings.bxj()
        Me.DestinationHelpIcon.Size = New System.Drawing.Size(16, 16)
        Me.DestinationHelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.DestinationHelpIcon.TabIndex = 22
        Me.DestinationHelpIcon.TabStop = False
        '
        'DestinationPasswordTextBox
        '
        Me.DestinationPasswordTextBox.Location = New System.Drawing.Point(138, 94)
        Me.DestinationPasswordTextBox.Name = ResourceStrings.bxk()
        Me.DestinationPasswordTextBox.Size = New System.Drawing.Size(223, 20)
        Me.DestinationPasswordTextBox.TabIndex = 22
        Me.DestinationPasswordTextBox.UseSystemPasswordChar = True
        '
        'DestinationUserLabel
        '
        Me.DestinationUserLabel.AutoSize = True
        Me.DestinationUserLabel.Location = New System.Drawing.Point(56, 68)
        Me.DestinationUserLabel.Name = ResourceStrings.bxl()
        Me.DestinationUserLabel.Size = New System.Drawing.Size(63, 13)
        Me.DestinationUserLabel.TabIndex = 21
        Me.DestinationUserLabel.Text = ResourceStrings.bxb()
        '
        'DestinationPasswordLabel
        '
        Me.DestinationPasswordLabel.AutoSize = True
        Me.DestinationPasswordLabel.Location = New System.Drawing.Point(56, 97)
        Me.DestinationPasswordLabel.Name = ResourceStrings.bxm()
        Me.DestinationPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.DestinationPasswordLabel.TabIndex = 21
        Me.DestinationPasswordLabel.Text = ResourceStrings.bxn()
        '
        'DestinationUserPanel
        '
        Me.DestinationUserPanel.Controls.Add(Me.DestinationBrowseButton)
        Me.DestinationUserPanel.Controls.Add(Me.DestinationUserComboBox)
        Me.DestinationUserPanel.Enabled = False
        Me.DestinationUserPanel.Location = New System.Drawing.Point(136, 63)
        Me.DestinationUserPanel.Name = ResourceStrings.erq()
        Me.DestinationUserPanel.Size = New System.Drawing.Size(273, 27)
        Me.DestinationUserPanel.TabIndex = 17
        '
        'DestinationBrowseButton
        '
        Me.DestinationBrowseButton.ImageKey = ResourceStrings.bxo()
        Me.DestinationBrowseButton.Location = New System.Drawing.Point(231, 2)
        Me.DestinationBrowseButton.Name = ResourceStrings.bxp()
        Me.DestinationBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.DestinationBrowseButton.TabIndex = 17
        Me.DestinationBrowseButton.Text = ResourceStrings.bmk()
        Me.DestinationBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DestinationBrowseButton.UseVisualStyleBackColor = True
        '
        'DestinationUserComboBox
        '
        Me.DestinationUserComboBox.FormattingEnabled = True
        Me.DestinationUserComboBox.Location = New System.Drawing.Point(3, 3)
        Me.DestinationUserComboBox.Name = ResourceStrings.bxq()
        Me.DestinationUserComboBox.Size = New System.Drawing.Size(222, 21)
        Me.DestinationUserComboBox.TabIndex = 1
        '
        'DestinationStoredCredentialRadioButton
        '
        Me.DestinationStoredCredentialRadioButton.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DestinationStoredCredentialRadioButton.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationStoredCredentialRadioButton.Location = New System.Drawing.Point(3, 28)
        Me.DestinationStoredCredentialRadioButton.Name = ResourceStrings.bxr()
        Me.DestinationStoredCredentialRadioButton.Size = New System.Drawing.Size(544, 32)
        Me.DestinationStoredCredentialRadioButton.TabIndex = 16
        Me.DestinationStoredCredentialRadioButton.Text = ResourceStrings.bxs()
        Me.DestinationStoredCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'DestinationEffectiveAccountRadioButton
        '
        Me.DestinationEffectiveAccountRadioButton.AutoSize = True
        Me.DestinationEffectiveAccountRadioButton.Checked = True
        Me.DestinationEffectiveAccountRadioButton.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationEffectiveAccountRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.DestinationEffectiveAccountRadioButton.Name = ResourceStrings.bxt()
        Me.DestinationEffectiveAccountRadioButton.Size = New System.Drawing.Size(381, 17)
        Me.DestinationEffectiveAccountRadioButton.TabIndex = 15
        Me.DestinationEffectiveAccountRadioButton.TabStop = True
        Me.DestinationEffectiveAccountRadioButton.Text = ResourceStrings.bwx()
        Me.DestinationEffectiveAccountRadioButton.UseVisualStyleBackColor = True
        '
        'SourceHeaderLabel
        '
        Me.SourceHeaderLabel.AutoSize = True
        Me.SourceHeaderLabel.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceHeaderLabel.Location = New System.Drawing.Point(3, 148)
        Me.SourceHeaderLabel.Name = ResourceStrings.bxu()
        Me.SourceHeaderLabel.Size = New System.Drawing.Size(171, 13)
        Me.SourceHeaderLabel.TabIndex = 7
        Me.SourceHeaderLabel.Text = ResourceStrings.bxv()
        '
        'SourcePanel
        '
        Me.SourcePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourcePanel.Controls.Add(Me.SourceHelpIcon)
        Me.SourcePanel.Controls.Add(Me.SourcePasswordTextBox)
        Me.SourcePanel.Controls.Add(Me.SourcePasswordLabel)
        Me.SourcePanel.Controls.Add(Me.SourceUserLabel)
        Me.SourcePanel.Controls.Add(Me.SourceUserPanel)
        Me.SourcePanel.Controls.Add(Me.SourceStoredCredentialRadioButton)
        Me.SourcePanel.Controls.Add(Me.SourceEffectiveAccountRadioButton)
        Me.SourcePanel.Location = New System.Drawing.Point(30, 18)
        Me.SourcePanel.Name = ResourceStrings.bxw()
        Me.SourcePanel.Size = New System.Drawing.Size(576, 125)
        Me.SourcePanel.TabIndex = 8
        '
        'SourceHelpIcon
        '
        Me.SourceHelpIcon.Image = CType(resources.GetObject(ResourceStrings.bxx()), System.Drawing.Image)
        Me.SourceHelpIcon.InitialImage = Nothing
        Me.SourceHelpIcon.Location = New System.Drawing.Point(542, 30)
        Me.SourceHelpIcon.Name = ResourceStrings.bxy()
        Me.SourceHelpIcon.Size = New System.Drawing.Size(16, 16)
        Me.SourceHelpIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SourceHelpIcon.TabIndex = 21
        Me.SourceHelpIcon.TabStop = False
        '
        'SourcePasswordTextBox
        '
        Me.SourcePasswordTextBox.Location = New System.Drawing.Point(138, 94)
        Me.SourcePasswordTextBox.Name = ResourceStrings.bxz()
        Me.SourcePasswordTextBox.Size = New System.Drawing.Size(223, 20)
        Me.SourcePasswordTextBox.TabIndex = 20
        Me.SourcePasswordTextBox.UseSystemPasswordChar = True
        '
        'SourcePasswordLabel
        '
        Me.SourcePasswordLabel.AutoSize = True
        Me.SourcePasswordLabel.Location = New System.Drawing.Point(56, 97)
        Me.SourcePasswordLabel.Name = ResourceStrings.bya()
        Me.SourcePasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.SourcePasswordLabel.TabIndex = 10
        Me.SourcePasswordLabel.Text = ResourceStrings.bxn()
        '
        'SourceUserLabel
        '
        Me.SourceUserLabel.AutoSize = True
        Me.SourceUserLabel.Location = New System.Drawing.Point(56, 68)
        Me.SourceUserLabel.Name = ResourceStrings.byb()
        Me.SourceUserLabel.Size = New System.Drawing.Size(63, 13)
        Me.SourceUserLabel.TabIndex = 19
        Me.SourceUserLabel.Text = ResourceStrings.bxb()
        '
        'SourceUserPanel
        '
        Me.SourceUserPanel.Controls.Add(Me.SourceBrowseButton)
        Me.SourceUserPanel.Controls.Add(Me.SourceUserComboBox)
        Me.SourceUserPanel.Enabled = False
        Me.SourceUserPanel.Location = New System.Drawing.Point(136, 63)
        Me.SourceUserPanel.Name = ResourceStrings.byc()
        Me.SourceUserPanel.Size = New System.Drawing.Size(273, 27)
        Me.SourceUserPanel.TabIndex = 17
        '
        'SourceBrowseButton
        '
        Me.SourceBrowseButton.ImageKey = ResourceStrings.bxo()
        Me.SourceBrowseButton.Location = New System.Drawing.Point(231, 2)
        Me.SourceBrowseButton.Name = ResourceStrings.byd()
        Me.SourceBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.SourceBrowseButton.TabIndex = 16
        Me.SourceBrowseButton.Text = ResourceStrings.bmk()
        Me.SourceBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SourceBrowseButton.UseVisualStyleBackColor = True
        '
        'SourceUserComboBox
        '
        Me.SourceUserComboBox.FormattingEnabled = True
        Me.SourceUserComboBox.Location = New System.Drawing.Point(2, 3)
        Me.SourceUserComboBox.Name = ResourceStrings.bye()
        Me.SourceUserComboBox.Size = New System.Drawing.Size(223, 21)
        Me.SourceUserComboBox.TabIndex = 1
        '
        'SourceStoredCredentialRadioButton
        '
        Me.SourceStoredCredentialRadioButton.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SourceStoredCredentialRadioButton.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceStoredCredentialRadioButton.Location = New System.Drawing.Point(3, 28)
        Me.SourceStoredCredentialRadioButton.Name = ResourceStrings.byf()
        Me.SourceStoredCredentialRadioButton.Size = New System.Drawing.Size(530, 31)
        Me.SourceStoredCredentialRadioButton.TabIndex = 16
        Me.SourceStoredCredentialRadioButton.Text = ResourceStrings.byg()
        Me.SourceStoredCredentialRadioButton.UseVisualStyleBackColor = True
        '
        'SourceEffectiveAccountRadioButton
        '
        Me.SourceEffectiveAccountRadioButton.AutoSize = True
        Me.SourceEffectiveAccountRadioButton.Checked = True
        Me.SourceEffectiveAccountRadioButton.Font = New System.Drawing.Font(ResourceStrings.bcu(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceEffectiveAccountRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.SourceEffectiveAccountRadioButton.Name = ResourceStrings.byh()
        Me.SourceEffectiveAccountRadioButton.Size = New System.Drawing.Size(360, 17)
        Me.SourceEffectiveAccountRadioButton.TabIndex = 15
        Me.SourceEffectiveAccountRadioButton.TabStop = True
        Me.SourceEffectiveAccountRadioButton.Text = ResourceStrings.bge()
        Me.SourceEffectiveAccountRadioButton.UseVisualStyleBackColor = True
        '
        'SiteCredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.DestinationPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.SourceHeaderLabel)
        Me.Description = ResourceStrings.byi()
        Me.Font = New System.Drawing.Font(ResourceStrings.bap(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = ResourceStrings.bxf()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = ResourceStrings.byj()
        Me.DestinationPanel.ResumeLayout(False)
        Me.DestinationPanel.PerformLayout()
        CType(Me.DestinationHelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DestinationUserPanel.ResumeLayout(False)
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        CType(Me.SourceHelpIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SourceUserPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationUserPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationBrowseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationUserComboBox As System.Windows.Forms.ComboBox
    Private WithEvents DestinationStoredCredentialRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents DestinationEffectiveAccountRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SourceHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceUserPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SourceUserComboBox As System.Windows.Forms.ComboBox
    Private WithEvents SourceStoredCredentialRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents SourceEffectiveAccountRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SourceUserLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationUserLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SourcePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationHelpIcon As System.Windows.Forms.PictureBox
    Friend WithEvents SourceHelpIcon As System.Windows.Forms.PictureBox

End Class
End Namespace
