Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsPage
    Inherits ReportData.WizardPageBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CredentialsPage))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.FooterLabel = New System.Windows.Forms.Label
        Me.HelpPictureBox = New System.Windows.Forms.PictureBox
        Me.pnlLogin = New System.Windows.Forms.Panel
        Me.ManageButton = New System.Windows.Forms.Button
        Me.ProfileComboBox = New System.Windows.Forms.ComboBox
        Me.HintLabel = New System.Windows.Forms.Label
        Me.txtUserPassword = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.rdAssignPermLevel = New System.Windows.Forms.RadioButton
        Me.SubtitleLabel = New System.Windows.Forms.Label
        Me.rdinheritFromPermLavel = New System.Windows.Forms.RadioButton
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.HelpPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.FooterLabel)
        Me.Panel1.Controls.Add(Me.HelpPictureBox)
        Me.Panel1.Controls.Add(Me.pnlLogin)
        Me.Panel1.Controls.Add(Me.DescriptionLabel)
        Me.Panel1.Controls.Add(Me.rdAssignPermLevel)
        Me.Panel1.Controls.Add(Me.SubtitleLabel)
        Me.Panel1.Controls.Add(Me.rdinheritFromPermLavel)
        Me.Panel1.Controls.Add(Me.TitleLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = App.Wizard.Strings2.esg()
        Me.Panel1.Size = New System.Drawing.Size(630, 307)
        Me.Panel1.TabIndex = 20
        '
        'FooterLabel
        '
        Me.FooterLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FooterLabel.Location = New System.Drawing.Point(62, 233)
        Me.FooterLabel.Name = App.Wizard.Strings2.ckp()
        Me.FooterLabel.Size = New System.Drawing.Size(555, 26)
        Me.FooterLabel.TabIndex = 51
        Me.FooterLabel.Text = App.Wizard.Strings2.esh()
        '
        'HelpPictureBox
        '
        Me.HelpPictureBox.Image = Global.My.Resources.Resources.ViewSampleFilesIcon
        Me.HelpPictureBox.Location = New System.Drawing.Point(422, 126)
        Me.HelpPictureBox.Name = App.Wizard.Strings2.ekr()
        Me.HelpPictureBox.Size = New System.Drawing.Size(18, 17)
        Me.HelpPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.HelpPictureBox.TabIndex = 46
        Me.HelpPictureBox.TabStop = False
        Me.HelpPictureBox.Visible = False
        '
        'pnlLogin
        '
        Me.pnlLogin.Controls.Add(Me.ManageButton)
        Me.pnlLogin.Controls.Add(Me.ProfileComboBox)
        Me.pnlLogin.Controls.Add(Me.HintLabel)
        Me.pnlLogin.Controls.Add(Me.txtUserPassword)
        Me.pnlLogin.Controls.Add(Me.lblPassword)
        Me.pnlLogin.Controls.Add(Me.lblUserName)
        Me.pnlLogin.Enabled = False
        Me.pnlLogin.Location = New System.Drawing.Point(114, 148)
        Me.pnlLogin.Name = App.Wizard.Strings2.eav()
        Me.pnlLogin.Size = New System.Drawing.Size(373, 81)
        Me.pnlLogin.TabIndex = 49
        '
        'ManageButton
        '
        Me.ManageButton.ImageKey = App.Wizard.Strings2.cst()
        Me.ManageButton.Location = New System.Drawing.Point(338, 4)
        Me.ManageButton.Name = App.Wizard.Strings2.csu()
        Me.ManageButton.Size = New System.Drawing.Size(28, 23)
        Me.ManageButton.TabIndex = 16
        Me.ManageButton.Text = App.Wizard.Strings2.csv()
        Me.ManageButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ManageButton.UseVisualStyleBackColor = True
        '
        'ProfileComboBox
        '
        Me.ProfileComboBox.FormattingEnabled = True
        Me.ProfileComboBox.Location = New System.Drawing.Point(75, 5)
        Me.ProfileComboBox.Name = App.Wizard.Strings2.cpm()
        Me.ProfileComboBox.Size = New System.Drawing.Size(257, 21)
        Me.ProfileComboBox.TabIndex = 1
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(73, 29)
        Me.HintLabel.Name = App.Wizard.Strings2.ђ()
        Me.HintLabel.Size = New System.Drawing.Size(259, 13)
        Me.HintLabel.TabIndex = 9
        Me.HintLabel.Text = App.Wizard.Strings2.csx()
        '
        'txtUserPassword
        '
        Me.txtUserPassword.Location = New System.Drawing.Point(75, 50)
        Me.txtUserPassword.Name = App.Wizard.Strings2.eax()
        Me.txtUserPassword.Size = New System.Drawing.Size(257, 21)
        Me.txtUserPassword.TabIndex = 10
        Me.txtUserPassword.UseSystemPasswordChar = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(3, 53)
        Me.lblPassword.Name = App.Wizard.Strings2.eay()
        Me.lblPassword.Size = New System.Drawing.Size(57, 13)
        Me.lblPassword.TabIndex = 2
        Me.lblPassword.Text = App.Wizard.Strings2.ctb()
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(3, 8)
        Me.lblUserName.Name = App.Wizard.Strings2.eba()
        Me.lblUserName.Size = New System.Drawing.Size(62, 13)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = App.Wizard.Strings2.ctc()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionLabel.Location = New System.Drawing.Point(62, 99)
        Me.DescriptionLabel.Name = App.Wizard.Strings2.ь()
        Me.DescriptionLabel.Size = New System.Drawing.Size(555, 45)
        Me.DescriptionLabel.TabIndex = 48
        Me.DescriptionLabel.Text = resources.GetString(App.Wizard.Strings2.esi())
        '
        'rdAssignPermLevel
        '
        Me.rdAssignPermLevel.AutoSize = True
        Me.rdAssignPermLevel.Font = New System.Drawing.Font(App.Wizard.Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdAssignPermLevel.Location = New System.Drawing.Point(45, 78)
        Me.rdAssignPermLevel.Name = App.Wizard.Strings2.ebc()
        Me.rdAssignPermLevel.Size = New System.Drawing.Size(324, 17)
        Me.rdAssignPermLevel.TabIndex = 47
        Me.rdAssignPermLevel.Text = App.Wizard.Strings2.esj()
        Me.rdAssignPermLevel.UseVisualStyleBackColor = True
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.AutoSize = True
        Me.SubtitleLabel.Location = New System.Drawing.Point(62, 51)
        Me.SubtitleLabel.Name = App.Wizard.Strings2.cks()
        Me.SubtitleLabel.Size = New System.Drawing.Size(313, 13)
        Me.SubtitleLabel.TabIndex = 46
        Me.SubtitleLabel.Text = App.Wizard.Strings2.dzg()
        '
        'rdinheritFromPermLavel
        '
        Me.rdinheritFromPermLavel.AutoSize = True
        Me.rdinheritFromPermLavel.Checked = True
        Me.rdinheritFromPermLavel.Font = New System.Drawing.Font(App.Wizard.Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdinheritFromPermLavel.Location = New System.Drawing.Point(45, 31)
        Me.rdinheritFromPermLavel.Name = App.Wizard.Strings2.ebe()
        Me.rdinheritFromPermLavel.Size = New System.Drawing.Size(377, 17)
        Me.rdinheritFromPermLavel.TabIndex = 45
        Me.rdinheritFromPermLavel.TabStop = True
        Me.rdinheritFromPermLavel.Text = App.Wizard.Strings2.esk()
        Me.rdinheritFromPermLavel.UseVisualStyleBackColor = True
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font(App.Wizard.Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(3, 4)
        Me.TitleLabel.Name = App.Wizard.Strings2.esl()
        Me.TitleLabel.Size = New System.Drawing.Size(162, 13)
        Me.TitleLabel.TabIndex = 5
        Me.TitleLabel.Text = App.Wizard.Strings2.esm()
        '
        'HelpToolTip
        '
        Me.HelpToolTip.IsBalloon = True
        '
        'CredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.Panel1)
        SetPageTitle(App.Wizard.Strings2.esn())
        Me.Name = App.Wizard.Strings2.eso()
        Me.Size = New System.Drawing.Size(630, 307)
        SetPageDescription(App.Wizard.Strings2.esp())
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.HelpPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents HelpPictureBox As System.Windows.Forms.PictureBox
    Private WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents ManageButton As System.Windows.Forms.Button
    Friend WithEvents ProfileComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Private WithEvents txtUserPassword As System.Windows.Forms.TextBox
    Private WithEvents lblPassword As System.Windows.Forms.Label
    Private WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Private WithEvents rdAssignPermLevel As System.Windows.Forms.RadioButton
    Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
    Private WithEvents rdinheritFromPermLavel As System.Windows.Forms.RadioButton
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents FooterLabel As System.Windows.Forms.Label
End Class
End Namespace
