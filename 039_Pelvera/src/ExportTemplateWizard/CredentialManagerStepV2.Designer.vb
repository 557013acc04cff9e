Namespace ExportTemplateWizard
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class CredentialManagerStepV2
        Inherits WizardViews.WizardPageBase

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
            Me.HeadingLabel = New System.Windows.Forms.Label()
            Me.DestinationPanel = New System.Windows.Forms.Panel()
            Me.DestinationHintLabel = New System.Windows.Forms.Label()
            Me.DestinationProviderOption = New System.Windows.Forms.RadioButton()
            Me.DestinationPasswordBox = New System.Windows.Forms.TextBox()
            Me.DestinationUserLabel = New System.Windows.Forms.Label()
            Me.DestinationPasswordLabel = New System.Windows.Forms.Label()
            Me.DestinationUserPanel = New System.Windows.Forms.Panel()
            Me.DestinationBrowseButton = New System.Windows.Forms.Button()
            Me.DestinationUserComboBox = New System.Windows.Forms.ComboBox()
            Me.DestinationUseUserContextOption = New System.Windows.Forms.RadioButton()
            Me.NoteLabel = New System.Windows.Forms.Label()
            Me.SourcePanel = New System.Windows.Forms.Panel()
            Me.SourceHintLabel = New System.Windows.Forms.Label()
            Me.SourceProviderOption = New System.Windows.Forms.RadioButton()
            Me.SourcePasswordBox = New System.Windows.Forms.TextBox()
            Me.SourcePasswordLabel = New System.Windows.Forms.Label()
            Me.SourceUserLabel = New System.Windows.Forms.Label()
            Me.SourceUserPanel = New System.Windows.Forms.Panel()
            Me.SourceBrowseButton = New System.Windows.Forms.Button()
            Me.SourceUserComboBox = New System.Windows.Forms.ComboBox()
            Me.SourceUseUserContextOption = New System.Windows.Forms.RadioButton()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.DestinationPanel.SuspendLayout()
            Me.DestinationUserPanel.SuspendLayout()
            Me.SourcePanel.SuspendLayout()
            Me.SourceUserPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'HeadingLabel
            '
            Me.HeadingLabel.AutoSize = True
            Me.HeadingLabel.Font = New System.Drawing.Font(ReportStrings.ΐ(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.HeadingLabel.Location = New System.Drawing.Point(4, 0)
            Me.HeadingLabel.Name = ReportStrings.gck()
            Me.HeadingLabel.Size = New System.Drawing.Size(145, 13)
            Me.HeadingLabel.TabIndex = 6
            Me.HeadingLabel.Text = ReportStrings.gcl()
            '
            'DestinationPanel
            '
            Me.DestinationPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.DestinationPanel.Controls.Add(Me.DestinationHintLabel)
            Me.DestinationPanel.Controls.Add(Me.DestinationProviderOption)
            Me.DestinationPanel.Controls.Add(Me.DestinationPasswordBox)
            Me.DestinationPanel.Controls.Add(Me.DestinationUserLabel)
            Me.DestinationPanel.Controls.Add(Me.DestinationPasswordLabel)
            Me.DestinationPanel.Controls.Add(Me.DestinationUserPanel)
            Me.DestinationPanel.Controls.Add(Me.DestinationUseUserContextOption)
            Me.DestinationPanel.Location = New System.Drawing.Point(30, 183)
            Me.DestinationPanel.Name = ReportStrings.gcm()
            Me.DestinationPanel.Size = New System.Drawing.Size(577, 155)
            Me.DestinationPanel.TabIndex = 9
            '
            'DestinationHintLabel
            '
            Me.DestinationHintLabel.AutoSize = True
            Me.DestinationHintLabel.Location = New System.Drawing.Point(20, 118)
            Me.DestinationHintLabel.Name = ReportStrings.cxi()
            Me.DestinationHintLabel.Size = New System.Drawing.Size(438, 13)
            Me.DestinationHintLabel.TabIndex = 24
            Me.DestinationHintLabel.Text = ReportStrings.dpa()
            '
            'DestinationProviderOption
            '
            Me.DestinationProviderOption.AutoSize = True
            Me.DestinationProviderOption.Font = New System.Drawing.Font(ReportStrings.ΐ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DestinationProviderOption.Location = New System.Drawing.Point(3, 98)
            Me.DestinationProviderOption.Name = ReportStrings.gcn()
            Me.DestinationProviderOption.Size = New System.Drawing.Size(447, 17)
            Me.DestinationProviderOption.TabIndex = 23
            Me.DestinationProviderOption.TabStop = True
            Me.DestinationProviderOption.Text = ReportStrings.gcg()
            Me.DestinationProviderOption.UseVisualStyleBackColor = True
            '
            'DestinationPasswordBox
            '
            Me.DestinationPasswordBox.Location = New System.Drawing.Point(138, 60)
            Me.DestinationPasswordBox.Name = ReportStrings.gco()
            Me.DestinationPasswordBox.Size = New System.Drawing.Size(223, 20)
            Me.DestinationPasswordBox.TabIndex = 22
            Me.DestinationPasswordBox.UseSystemPasswordChar = True
            '
            'DestinationUserLabel
            '
            Me.DestinationUserLabel.AutoSize = True
            Me.DestinationUserLabel.Location = New System.Drawing.Point(56, 34)
            Me.DestinationUserLabel.Name = ReportStrings.gcp()
            Me.DestinationUserLabel.Size = New System.Drawing.Size(63, 13)
            Me.DestinationUserLabel.TabIndex = 21
            Me.DestinationUserLabel.Text = ReportStrings.ese()
            '
            'DestinationPasswordLabel
            '
            Me.DestinationPasswordLabel.AutoSize = True
            Me.DestinationPasswordLabel.Location = New System.Drawing.Point(56, 63)
            Me.DestinationPasswordLabel.Name = ReportStrings.gcq()
            Me.DestinationPasswordLabel.Size = New System.Drawing.Size(56, 13)
            Me.DestinationPasswordLabel.TabIndex = 21
            Me.DestinationPasswordLabel.Text = ReportStrings.esf()
            '
            'DestinationUserPanel
            '
            Me.DestinationUserPanel.Controls.Add(Me.DestinationBrowseButton)
            Me.DestinationUserPanel.Controls.Add(Me.DestinationUserComboBox)
            Me.DestinationUserPanel.Location = New System.Drawing.Point(136, 29)
            Me.DestinationUserPanel.Name = ReportStrings.gcr()
            Me.DestinationUserPanel.Size = New System.Drawing.Size(273, 27)
            Me.DestinationUserPanel.TabIndex = 17
            '
            'DestinationBrowseButton
            '
            Me.DestinationBrowseButton.ImageKey = ReportStrings.esb()
            Me.DestinationBrowseButton.Location = New System.Drawing.Point(231, 2)
            Me.DestinationBrowseButton.Name = ReportStrings.ewt()
            Me.DestinationBrowseButton.Size = New System.Drawing.Size(27, 24)
            Me.DestinationBrowseButton.TabIndex = 17
            Me.DestinationBrowseButton.Text = ReportStrings.dph()
            Me.DestinationBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Me.DestinationBrowseButton.UseVisualStyleBackColor = True
            '
            'DestinationUserComboBox
            '
            Me.DestinationUserComboBox.FormattingEnabled = True
            Me.DestinationUserComboBox.Location = New System.Drawing.Point(3, 3)
            Me.DestinationUserComboBox.Name = ReportStrings.ewu()
            Me.DestinationUserComboBox.Size = New System.Drawing.Size(222, 21)
            Me.DestinationUserComboBox.TabIndex = 1
            '
            'DestinationUseUserContextOption
            '
            Me.DestinationUseUserContextOption.AutoSize = True
            Me.DestinationUseUserContextOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
            Me.DestinationUseUserContextOption.Font = New System.Drawing.Font(ReportStrings.ΐ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DestinationUseUserContextOption.Location = New System.Drawing.Point(3, 3)
            Me.DestinationUseUserContextOption.Name = ReportStrings.gcs()
            Me.DestinationUseUserContextOption.Size = New System.Drawing.Size(335, 17)
            Me.DestinationUseUserContextOption.TabIndex = 16
            Me.DestinationUseUserContextOption.Text = ReportStrings.gcf()
            Me.DestinationUseUserContextOption.UseVisualStyleBackColor = True
            '
            'NoteLabel
            '
            Me.NoteLabel.AutoSize = True
            Me.NoteLabel.Font = New System.Drawing.Font(ReportStrings.ΐ(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.NoteLabel.Location = New System.Drawing.Point(3, 166)
            Me.NoteLabel.Name = ReportStrings.gct()
            Me.NoteLabel.Size = New System.Drawing.Size(171, 13)
            Me.NoteLabel.TabIndex = 7
            Me.NoteLabel.Text = ReportStrings.gcu()
            '
            'SourcePanel
            '
            Me.SourcePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.SourcePanel.Controls.Add(Me.SourceHintLabel)
            Me.SourcePanel.Controls.Add(Me.SourceProviderOption)
            Me.SourcePanel.Controls.Add(Me.SourcePasswordBox)
            Me.SourcePanel.Controls.Add(Me.SourcePasswordLabel)
            Me.SourcePanel.Controls.Add(Me.SourceUserLabel)
            Me.SourcePanel.Controls.Add(Me.SourceUserPanel)
            Me.SourcePanel.Controls.Add(Me.SourceUseUserContextOption)
            Me.SourcePanel.Location = New System.Drawing.Point(30, 17)
            Me.SourcePanel.Name = ReportStrings.gcv()
            Me.SourcePanel.Size = New System.Drawing.Size(577, 145)
            Me.SourcePanel.TabIndex = 8
            '
            'SourceHintLabel
            '
            Me.SourceHintLabel.AutoSize = True
            Me.SourceHintLabel.Location = New System.Drawing.Point(20, 120)
            Me.SourceHintLabel.Name = ReportStrings.dby()
            Me.SourceHintLabel.Size = New System.Drawing.Size(438, 13)
            Me.SourceHintLabel.TabIndex = 23
            Me.SourceHintLabel.Text = ReportStrings.dpa()
            '
            'SourceProviderOption
            '
            Me.SourceProviderOption.AutoSize = True
            Me.SourceProviderOption.Font = New System.Drawing.Font(ReportStrings.ΐ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SourceProviderOption.Location = New System.Drawing.Point(3, 100)
            Me.SourceProviderOption.Name = ReportStrings.gcw()
            Me.SourceProviderOption.Size = New System.Drawing.Size(426, 17)
            Me.SourceProviderOption.TabIndex = 22
            Me.SourceProviderOption.TabStop = True
            Me.SourceProviderOption.Text = ReportStrings.fok()
            Me.SourceProviderOption.UseVisualStyleBackColor = True
            '
            'SourcePasswordBox
            '
            Me.SourcePasswordBox.Location = New System.Drawing.Point(131, 60)
            Me.SourcePasswordBox.Name = ReportStrings.gcx()
            Me.SourcePasswordBox.Size = New System.Drawing.Size(223, 20)
            Me.SourcePasswordBox.TabIndex = 20
            Me.SourcePasswordBox.UseSystemPasswordChar = True
            '
            'SourcePasswordLabel
            '
            Me.SourcePasswordLabel.AutoSize = True
            Me.SourcePasswordLabel.Location = New System.Drawing.Point(49, 63)
            Me.SourcePasswordLabel.Name = ReportStrings.gcy()
            Me.SourcePasswordLabel.Size = New System.Drawing.Size(56, 13)
            Me.SourcePasswordLabel.TabIndex = 10
            Me.SourcePasswordLabel.Text = ReportStrings.esf()
            '
            'SourceUserLabel
            '
            Me.SourceUserLabel.AutoSize = True
            Me.SourceUserLabel.Location = New System.Drawing.Point(49, 33)
            Me.SourceUserLabel.Name = ReportStrings.gcz()
            Me.SourceUserLabel.Size = New System.Drawing.Size(63, 13)
            Me.SourceUserLabel.TabIndex = 19
            Me.SourceUserLabel.Text = ReportStrings.ese()
            '
            'SourceUserPanel
            '
            Me.SourceUserPanel.Controls.Add(Me.SourceBrowseButton)
            Me.SourceUserPanel.Controls.Add(Me.SourceUserComboBox)
            Me.SourceUserPanel.Location = New System.Drawing.Point(129, 29)
            Me.SourceUserPanel.Name = ReportStrings.gda()
            Me.SourceUserPanel.Size = New System.Drawing.Size(273, 27)
            Me.SourceUserPanel.TabIndex = 17
            '
            'SourceBrowseButton
            '
            Me.SourceBrowseButton.ImageKey = ReportStrings.esb()
            Me.SourceBrowseButton.Location = New System.Drawing.Point(231, 2)
            Me.SourceBrowseButton.Name = ReportStrings.exf()
            Me.SourceBrowseButton.Size = New System.Drawing.Size(27, 24)
            Me.SourceBrowseButton.TabIndex = 16
            Me.SourceBrowseButton.Text = ReportStrings.dph()
            Me.SourceBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
            Me.SourceBrowseButton.UseVisualStyleBackColor = True
            '
            'SourceUserComboBox
            '
            Me.SourceUserComboBox.FormattingEnabled = True
            Me.SourceUserComboBox.Location = New System.Drawing.Point(2, 3)
            Me.SourceUserComboBox.Name = ReportStrings.exg()
            Me.SourceUserComboBox.Size = New System.Drawing.Size(223, 21)
            Me.SourceUserComboBox.TabIndex = 1
            '
            'SourceUseUserContextOption
            '
            Me.SourceUseUserContextOption.AutoSize = True
            Me.SourceUseUserContextOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
            Me.SourceUseUserContextOption.Font = New System.Drawing.Font(ReportStrings.ΐ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SourceUseUserContextOption.Location = New System.Drawing.Point(3, 3)
            Me.SourceUseUserContextOption.Name = ReportStrings.gdb()
            Me.SourceUseUserContextOption.Size = New System.Drawing.Size(314, 17)
            Me.SourceUseUserContextOption.TabIndex = 16
            Me.SourceUseUserContextOption.Text = ReportStrings.fod()
            Me.SourceUseUserContextOption.UseVisualStyleBackColor = True
            '
            'CredentialManagerStepV2
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.HeadingLabel)
            Me.Controls.Add(Me.DestinationPanel)
            Me.Controls.Add(Me.SourcePanel)
            Me.Controls.Add(Me.NoteLabel)
            Me.Footer = ReportStrings.gdc()
            Me.Font = New System.Drawing.Font(ReportStrings.evv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = ReportStrings.gcj()
            Me.Size = New System.Drawing.Size(631, 341)
            Me.Title = ReportStrings.gdd()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.DestinationPanel.ResumeLayout(False)
            Me.DestinationPanel.PerformLayout()
            Me.DestinationUserPanel.ResumeLayout(False)
            Me.SourcePanel.ResumeLayout(False)
            Me.SourcePanel.PerformLayout()
            Me.SourceUserPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents HeadingLabel As System.Windows.Forms.Label
        Friend WithEvents DestinationPanel As System.Windows.Forms.Panel
        Friend WithEvents DestinationUserPanel As System.Windows.Forms.Panel
        Friend WithEvents DestinationBrowseButton As System.Windows.Forms.Button
        Friend WithEvents DestinationUserComboBox As System.Windows.Forms.ComboBox
        Private WithEvents DestinationUseUserContextOption As System.Windows.Forms.RadioButton
        Friend WithEvents NoteLabel As System.Windows.Forms.Label
        Friend WithEvents SourcePanel As System.Windows.Forms.Panel
        Friend WithEvents SourceUserPanel As System.Windows.Forms.Panel
        Friend WithEvents SourceBrowseButton As System.Windows.Forms.Button
        Friend WithEvents SourceUserComboBox As System.Windows.Forms.ComboBox
        Private WithEvents SourceUseUserContextOption As System.Windows.Forms.RadioButton
        Friend WithEvents SourceUserLabel As System.Windows.Forms.Label
        Friend WithEvents DestinationPasswordBox As System.Windows.Forms.TextBox
        Friend WithEvents DestinationUserLabel As System.Windows.Forms.Label
        Friend WithEvents DestinationPasswordLabel As System.Windows.Forms.Label
        Friend WithEvents SourcePasswordBox As System.Windows.Forms.TextBox
        Friend WithEvents SourcePasswordLabel As System.Windows.Forms.Label
        Friend WithEvents DestinationHintLabel As System.Windows.Forms.Label
        Friend WithEvents DestinationProviderOption As System.Windows.Forms.RadioButton
        Friend WithEvents SourceHintLabel As System.Windows.Forms.Label
        Friend WithEvents SourceProviderOption As System.Windows.Forms.RadioButton

    End Class
End Namespace
