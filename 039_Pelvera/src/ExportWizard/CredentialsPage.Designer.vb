Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CredentialsPage
    Inherits WizardViews.WizardPageBase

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.DestinationPanel = New System.Windows.Forms.Panel()
        Me.DestinationAuthPanel = New System.Windows.Forms.Panel()
        Me.DestinationAuthCombo = New System.Windows.Forms.ComboBox()
        Me.DestinationAuthLabel = New System.Windows.Forms.Label()
        Me.DestinationCredentialsPanel = New System.Windows.Forms.Panel()
        Me.DestinationUserLabel = New System.Windows.Forms.Label()
        Me.DestinationUserPanel = New System.Windows.Forms.Panel()
        Me.DestinationBrowseButton = New System.Windows.Forms.Button()
        Me.DestinationUserCombo = New System.Windows.Forms.ComboBox()
        Me.DestinationPasswordLabel = New System.Windows.Forms.Label()
        Me.DestinationPasswordBox = New System.Windows.Forms.TextBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.SourceAuthPanel = New System.Windows.Forms.Panel()
        Me.SourceAuthCombo = New System.Windows.Forms.ComboBox()
        Me.SourceAuthLabel = New System.Windows.Forms.Label()
        Me.SourceCredentialsPanel = New System.Windows.Forms.Panel()
        Me.SourceUserLabel = New System.Windows.Forms.Label()
        Me.SourceUserPanel = New System.Windows.Forms.Panel()
        Me.SourceBrowseButton = New System.Windows.Forms.Button()
        Me.SourceUserCombo = New System.Windows.Forms.ComboBox()
        Me.SourcePasswordLabel = New System.Windows.Forms.Label()
        Me.SourcePasswordBox = New System.Windows.Forms.TextBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DestinationPanel.SuspendLayout()
        Me.DestinationAuthPanel.SuspendLayout()
        Me.DestinationCredentialsPanel.SuspendLayout()
        Me.DestinationUserPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.SourceAuthPanel.SuspendLayout()
        Me.SourceCredentialsPanel.SuspendLayout()
        Me.SourceUserPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font(Strings2.Δ(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(4, 0)
        Me.TitleLabel.Name = Strings2.gqo()
        Me.TitleLabel.Size = New System.Drawing.Size(145, 13)
        Me.TitleLabel.TabIndex = 6
        Me.TitleLabel.Text = Strings2.gqp()
        '
        'DestinationPanel
        '
        Me.DestinationPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DestinationPanel.Controls.Add(Me.DestinationAuthPanel)
        Me.DestinationPanel.Controls.Add(Me.DestinationCredentialsPanel)
        Me.DestinationPanel.Location = New System.Drawing.Point(30, 183)
        Me.DestinationPanel.Name = Strings2.gqq()
        Me.DestinationPanel.Size = New System.Drawing.Size(577, 155)
        Me.DestinationPanel.TabIndex = 9
        '
        'DestinationAuthPanel
        '
        Me.DestinationAuthPanel.Controls.Add(Me.DestinationAuthCombo)
        Me.DestinationAuthPanel.Controls.Add(Me.DestinationAuthLabel)
        Me.DestinationAuthPanel.Location = New System.Drawing.Point(42, 18)
        Me.DestinationAuthPanel.Name = Strings2.ΐ()
        Me.DestinationAuthPanel.Size = New System.Drawing.Size(394, 34)
        Me.DestinationAuthPanel.TabIndex = 28
        '
        'DestinationAuthCombo
        '
        Me.DestinationAuthCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DestinationAuthCombo.FormattingEnabled = True
        Me.DestinationAuthCombo.Items.AddRange(New Object() {Strings2.GetAuthenticationOptionOne(), Strings2.GetAuthenticationOptionTwo(), Strings2.GetAuthenticationOptionThree(), Strings2.GetAuthenticationOptionFour()})
        Me.DestinationAuthCombo.Location = New System.Drawing.Point(88, 10)
        Me.DestinationAuthCombo.Name = Strings2.gqr()
        Me.DestinationAuthCombo.Size = New System.Drawing.Size(225, 21)
        Me.DestinationAuthCombo.TabIndex = 4
        '
        'DestinationAuthLabel
        '
        Me.DestinationAuthLabel.AutoSize = True
        Me.DestinationAuthLabel.Location = New System.Drawing.Point(8, 13)
        Me.DestinationAuthLabel.Name = Strings2.GetTypeLabelName()
        Me.DestinationAuthLabel.Size = New System.Drawing.Size(78, 13)
        Me.DestinationAuthLabel.TabIndex = 23
        Me.DestinationAuthLabel.Text = Strings2.gqs()
        '
        'DestinationCredentialsPanel
        '
        Me.DestinationCredentialsPanel.Controls.Add(Me.DestinationUserLabel)
        Me.DestinationCredentialsPanel.Controls.Add(Me.DestinationUserPanel)
        Me.DestinationCredentialsPanel.Controls.Add(Me.DestinationPasswordLabel)
        Me.DestinationCredentialsPanel.Controls.Add(Me.DestinationPasswordBox)
        Me.DestinationCredentialsPanel.Location = New System.Drawing.Point(42, 51)
        Me.DestinationCredentialsPanel.Name = Strings2.gqt()
        Me.DestinationCredentialsPanel.Size = New System.Drawing.Size(394, 77)
        Me.DestinationCredentialsPanel.TabIndex = 27
        '
        'DestinationUserLabel
        '
        Me.DestinationUserLabel.AutoSize = True
        Me.DestinationUserLabel.Location = New System.Drawing.Point(7, 12)
        Me.DestinationUserLabel.Name = Strings2.gqu()
        Me.DestinationUserLabel.Size = New System.Drawing.Size(63, 13)
        Me.DestinationUserLabel.TabIndex = 21
        Me.DestinationUserLabel.Text = Strings2.fcc()
        '
        'DestinationUserPanel
        '
        Me.DestinationUserPanel.Controls.Add(Me.DestinationBrowseButton)
        Me.DestinationUserPanel.Controls.Add(Me.DestinationUserCombo)
        Me.DestinationUserPanel.Location = New System.Drawing.Point(3, 4)
        Me.DestinationUserPanel.Name = Strings2.gqv()
        Me.DestinationUserPanel.Size = New System.Drawing.Size(356, 27)
        Me.DestinationUserPanel.TabIndex = 17
        '
        'DestinationBrowseButton
        '
        Me.DestinationBrowseButton.ImageKey = Strings2.fbz()
        Me.DestinationBrowseButton.Location = New System.Drawing.Point(314, 2)
        Me.DestinationBrowseButton.Name = Strings2.fgq()
        Me.DestinationBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.DestinationBrowseButton.TabIndex = 6
        Me.DestinationBrowseButton.Text = Strings2.GetBrowseButtonText()
        Me.DestinationBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DestinationBrowseButton.UseVisualStyleBackColor = True
        '
        'DestinationUserCombo
        '
        Me.DestinationUserCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DestinationUserCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DestinationUserCombo.FormattingEnabled = True
        Me.DestinationUserCombo.Location = New System.Drawing.Point(84, 3)
        Me.DestinationUserCombo.Name = Strings2.fgr()
        Me.DestinationUserCombo.Size = New System.Drawing.Size(225, 21)
        Me.DestinationUserCombo.TabIndex = 5
        '
        'DestinationPasswordLabel
        '
        Me.DestinationPasswordLabel.AutoSize = True
        Me.DestinationPasswordLabel.Location = New System.Drawing.Point(7, 40)
        Me.DestinationPasswordLabel.Name = Strings2.gqw()
        Me.DestinationPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.DestinationPasswordLabel.TabIndex = 21
        Me.DestinationPasswordLabel.Text = Strings2.fcd()
        '
        'DestinationPasswordBox
        '
        Me.DestinationPasswordBox.Location = New System.Drawing.Point(87, 37)
        Me.DestinationPasswordBox.Name = Strings2.gqx()
        Me.DestinationPasswordBox.Size = New System.Drawing.Size(225, 20)
        Me.DestinationPasswordBox.TabIndex = 7
        Me.DestinationPasswordBox.UseSystemPasswordChar = True
        '
        'NoteLabel
        '
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Font = New System.Drawing.Font(Strings2.Δ(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(3, 166)
        Me.NoteLabel.Name = Strings2.gqy()
        Me.NoteLabel.Size = New System.Drawing.Size(171, 13)
        Me.NoteLabel.TabIndex = 7
        Me.NoteLabel.Text = Strings2.gqz()
        '
        'SourcePanel
        '
        Me.SourcePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourcePanel.Controls.Add(Me.SourceAuthPanel)
        Me.SourcePanel.Controls.Add(Me.SourceCredentialsPanel)
        Me.SourcePanel.Location = New System.Drawing.Point(30, 17)
        Me.SourcePanel.Name = Strings2.gra()
        Me.SourcePanel.Size = New System.Drawing.Size(577, 145)
        Me.SourcePanel.TabIndex = 8
        '
        'SourceAuthPanel
        '
        Me.SourceAuthPanel.Controls.Add(Me.SourceAuthCombo)
        Me.SourceAuthPanel.Controls.Add(Me.SourceAuthLabel)
        Me.SourceAuthPanel.Location = New System.Drawing.Point(42, 11)
        Me.SourceAuthPanel.Name = Strings2.Ζ()
        Me.SourceAuthPanel.Size = New System.Drawing.Size(394, 31)
        Me.SourceAuthPanel.TabIndex = 27
        '
        'SourceAuthCombo
        '
        Me.SourceAuthCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SourceAuthCombo.FormattingEnabled = True
        Me.SourceAuthCombo.Items.AddRange(New Object() {Strings2.GetAuthenticationOptionOne(), Strings2.GetAuthenticationOptionTwo(), Strings2.GetAuthenticationOptionThree(), Strings2.GetAuthenticationOptionFour()})
        Me.SourceAuthCombo.Location = New System.Drawing.Point(87, 7)
        Me.SourceAuthCombo.Name = Strings2.fhc()
        Me.SourceAuthCombo.Size = New System.Drawing.Size(225, 21)
        Me.SourceAuthCombo.TabIndex = 0
        '
        'SourceAuthLabel
        '
        Me.SourceAuthLabel.AutoSize = True
        Me.SourceAuthLabel.Location = New System.Drawing.Point(7, 10)
        Me.SourceAuthLabel.Name = Strings2.GetUrlLabelName()
        Me.SourceAuthLabel.Size = New System.Drawing.Size(78, 13)
        Me.SourceAuthLabel.TabIndex = 24
        Me.SourceAuthLabel.Text = Strings2.GetUrlLabelText()
        '
        'SourceCredentialsPanel
        '
        Me.SourceCredentialsPanel.Controls.Add(Me.SourceUserLabel)
        Me.SourceCredentialsPanel.Controls.Add(Me.SourceUserPanel)
        Me.SourceCredentialsPanel.Controls.Add(Me.SourcePasswordLabel)
        Me.SourceCredentialsPanel.Controls.Add(Me.SourcePasswordBox)
        Me.SourceCredentialsPanel.Location = New System.Drawing.Point(42, 44)
        Me.SourceCredentialsPanel.Name = Strings2.grb()
        Me.SourceCredentialsPanel.Size = New System.Drawing.Size(394, 74)
        Me.SourceCredentialsPanel.TabIndex = 26
        '
        'SourceUserLabel
        '
        Me.SourceUserLabel.AutoSize = True
        Me.SourceUserLabel.Location = New System.Drawing.Point(7, 12)
        Me.SourceUserLabel.Name = Strings2.grc()
        Me.SourceUserLabel.Size = New System.Drawing.Size(63, 13)
        Me.SourceUserLabel.TabIndex = 19
        Me.SourceUserLabel.Text = Strings2.fcc()
        '
        'SourceUserPanel
        '
        Me.SourceUserPanel.Controls.Add(Me.SourceBrowseButton)
        Me.SourceUserPanel.Controls.Add(Me.SourceUserCombo)
        Me.SourceUserPanel.Location = New System.Drawing.Point(3, 4)
        Me.SourceUserPanel.Name = Strings2.grd()
        Me.SourceUserPanel.Size = New System.Drawing.Size(388, 27)
        Me.SourceUserPanel.TabIndex = 17
        '
        'SourceBrowseButton
        '
        Me.SourceBrowseButton.ImageKey = Strings2.fbz()
        Me.SourceBrowseButton.Location = New System.Drawing.Point(314, 2)
        Me.SourceBrowseButton.Name = Strings2.fhe()
        Me.SourceBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.SourceBrowseButton.TabIndex = 2
        Me.SourceBrowseButton.Text = Strings2.GetBrowseButtonText()
        Me.SourceBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SourceBrowseButton.UseVisualStyleBackColor = True
        '
        'SourceUserCombo
        '
        Me.SourceUserCombo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SourceUserCombo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SourceUserCombo.FormattingEnabled = True
        Me.SourceUserCombo.Location = New System.Drawing.Point(84, 3)
        Me.SourceUserCombo.Name = Strings2.fhf()
        Me.SourceUserCombo.Size = New System.Drawing.Size(225, 21)
        Me.SourceUserCombo.TabIndex = 1
        '
        'SourcePasswordLabel
        '
        Me.SourcePasswordLabel.AutoSize = True
        Me.SourcePasswordLabel.Location = New System.Drawing.Point(7, 40)
        Me.SourcePasswordLabel.Name = Strings2.gre()
        Me.SourcePasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.SourcePasswordLabel.TabIndex = 10
        Me.SourcePasswordLabel.Text = Strings2.fcd()
        '
        'SourcePasswordBox
        '
        Me.SourcePasswordBox.Location = New System.Drawing.Point(87, 37)
        Me.SourcePasswordBox.Name = Strings2.grf()
        Me.SourcePasswordBox.Size = New System.Drawing.Size(225, 20)
        Me.SourcePasswordBox.TabIndex = 3
        Me.SourcePasswordBox.UseSystemPasswordChar = True
        '
        'CredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.DestinationPanel)
        Me.Controls.Add(Me.SourcePanel)
        Me.Controls.Add(Me.NoteLabel)
        Me.__n7fc9f99984959c3a45b80cfe(Strings2.grg())
        Me.Font = New System.Drawing.Font(Strings2.ffq(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = Strings2.gqn()
        Me.Size = New System.Drawing.Size(631, 341)
        Me.BYMBGZ(Strings2.grh())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DestinationPanel.ResumeLayout(False)
        Me.DestinationAuthPanel.ResumeLayout(False)
        Me.DestinationAuthPanel.PerformLayout()
        Me.DestinationCredentialsPanel.ResumeLayout(False)
        Me.DestinationCredentialsPanel.PerformLayout()
        Me.DestinationUserPanel.ResumeLayout(False)
        Me.SourcePanel.ResumeLayout(False)
        Me.SourceAuthPanel.ResumeLayout(False)
        Me.SourceAuthPanel.PerformLayout()
        Me.SourceCredentialsPanel.ResumeLayout(False)
        Me.SourceCredentialsPanel.PerformLayout()
        Me.SourceUserPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationUserPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationBrowseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationUserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents SourceUserPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SourceUserCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SourceUserLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationUserLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents SourcePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationAuthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationAuthLabel As System.Windows.Forms.Label
    Friend WithEvents SourceAuthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents SourceAuthLabel As System.Windows.Forms.Label
    Friend WithEvents SourceCredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationCredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents DestinationAuthPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceAuthPanel As System.Windows.Forms.Panel
End Class
End Namespace
