Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteCredentialsPage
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
        Me.SourceHeaderLabel = New System.Windows.Forms.Label()
        Me.DestinationHeaderLabel = New System.Windows.Forms.Label()
        Me.SourcePasswordBox = New System.Windows.Forms.TextBox()
        Me.SourcePasswordLabel = New System.Windows.Forms.Label()
        Me.SourceUserLabel = New System.Windows.Forms.Label()
        Me.SourceBrowseButton = New System.Windows.Forms.Button()
        Me.SourceUserComboBox = New System.Windows.Forms.ComboBox()
        Me.DestinationPasswordBox = New System.Windows.Forms.TextBox()
        Me.DestinationUserLabel = New System.Windows.Forms.Label()
        Me.DestinationPasswordLabel = New System.Windows.Forms.Label()
        Me.DestinationBrowseButton = New System.Windows.Forms.Button()
        Me.DestinationUserComboBox = New System.Windows.Forms.ComboBox()
        Me.InstructionLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.SourceHelpPictureBox = New System.Windows.Forms.PictureBox()
        Me.DestinationHelpPictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.FormViewError,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.SourceHelpPictureBox,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.DestinationHelpPictureBox,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'SourceHeaderLabel
        '
        Me.SourceHeaderLabel.AutoSize = true
        Me.SourceHeaderLabel.Font = New System.Drawing.Font(Strings2.Δ(),8.25!,System.Drawing.FontStyle.Bold,System.Drawing.GraphicsUnit.Point,CType(0,Byte))
        Me.SourceHeaderLabel.Location = New System.Drawing.Point(3, 6)
        Me.SourceHeaderLabel.Name = Strings2.gqo()
        Me.SourceHeaderLabel.Size = New System.Drawing.Size(145, 13)
        Me.SourceHeaderLabel.TabIndex = 0
        Me.SourceHeaderLabel.Text = Strings2.gqp()
        '
        'DestinationHeaderLabel
        '
        Me.DestinationHeaderLabel.AutoSize = true
        Me.DestinationHeaderLabel.Font = New System.Drawing.Font(Strings2.Δ(),8.25!,System.Drawing.FontStyle.Bold,System.Drawing.GraphicsUnit.Point,CType(0,Byte))
        Me.DestinationHeaderLabel.Location = New System.Drawing.Point(3, 124)
        Me.DestinationHeaderLabel.Name = Strings2.gqy()
        Me.DestinationHeaderLabel.Size = New System.Drawing.Size(171, 13)
        Me.DestinationHeaderLabel.TabIndex = 7
        Me.DestinationHeaderLabel.Text = Strings2.gqz()
        '
        'SourcePasswordBox
        '
        Me.SourcePasswordBox.Location = New System.Drawing.Point(120, 79)
        Me.SourcePasswordBox.Name = Strings2.grf()
        Me.SourcePasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SourcePasswordBox.Size = New System.Drawing.Size(234, 20)
        Me.SourcePasswordBox.TabIndex = 6
        Me.SourcePasswordBox.UseSystemPasswordChar = true
        '
        'SourcePasswordLabel
        '
        Me.SourcePasswordLabel.AutoSize = true
        Me.SourcePasswordLabel.Location = New System.Drawing.Point(51, 82)
        Me.SourcePasswordLabel.Name = Strings2.gre()
        Me.SourcePasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.SourcePasswordLabel.TabIndex = 5
        Me.SourcePasswordLabel.Text = Strings2.fcd()
        '
        'SourceUserLabel
        '
        Me.SourceUserLabel.AutoSize = true
        Me.SourceUserLabel.Location = New System.Drawing.Point(51, 57)
        Me.SourceUserLabel.Name = Strings2.grc()
        Me.SourceUserLabel.Size = New System.Drawing.Size(63, 13)
        Me.SourceUserLabel.TabIndex = 2
        Me.SourceUserLabel.Text = Strings2.fcc()
        '
        'SourceBrowseButton
        '
        Me.SourceBrowseButton.ImageKey = Strings2.fbz()
        Me.SourceBrowseButton.Location = New System.Drawing.Point(360, 50)
        Me.SourceBrowseButton.Name = Strings2.fhe()
        Me.SourceBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.SourceBrowseButton.TabIndex = 4
        Me.SourceBrowseButton.Text = Strings2.GetBrowseButtonText()
        Me.SourceBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SourceBrowseButton.UseVisualStyleBackColor = true
        '
        'SourceUserComboBox
        '
        Me.SourceUserComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SourceUserComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SourceUserComboBox.FormattingEnabled = true
        Me.SourceUserComboBox.Location = New System.Drawing.Point(120, 52)
        Me.SourceUserComboBox.Name = Strings2.fhf()
        Me.SourceUserComboBox.Size = New System.Drawing.Size(234, 21)
        Me.SourceUserComboBox.TabIndex = 3
        '
        'DestinationPasswordBox
        '
        Me.DestinationPasswordBox.Location = New System.Drawing.Point(120, 200)
        Me.DestinationPasswordBox.Name = Strings2.gqx()
        Me.DestinationPasswordBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.DestinationPasswordBox.Size = New System.Drawing.Size(234, 20)
        Me.DestinationPasswordBox.TabIndex = 13
        Me.DestinationPasswordBox.UseSystemPasswordChar = true
        '
        'DestinationUserLabel
        '
        Me.DestinationUserLabel.AutoSize = true
        Me.DestinationUserLabel.Location = New System.Drawing.Point(51, 176)
        Me.DestinationUserLabel.Name = Strings2.gqu()
        Me.DestinationUserLabel.Size = New System.Drawing.Size(63, 13)
        Me.DestinationUserLabel.TabIndex = 9
        Me.DestinationUserLabel.Text = Strings2.fcc()
        '
        'DestinationPasswordLabel
        '
        Me.DestinationPasswordLabel.AutoSize = true
        Me.DestinationPasswordLabel.Location = New System.Drawing.Point(51, 203)
        Me.DestinationPasswordLabel.Name = Strings2.gqw()
        Me.DestinationPasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.DestinationPasswordLabel.TabIndex = 12
        Me.DestinationPasswordLabel.Text = Strings2.fcd()
        '
        'DestinationBrowseButton
        '
        Me.DestinationBrowseButton.ImageKey = Strings2.fbz()
        Me.DestinationBrowseButton.Location = New System.Drawing.Point(360, 173)
        Me.DestinationBrowseButton.Name = Strings2.fgq()
        Me.DestinationBrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.DestinationBrowseButton.TabIndex = 11
        Me.DestinationBrowseButton.Text = Strings2.GetBrowseButtonText()
        Me.DestinationBrowseButton.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.DestinationBrowseButton.UseVisualStyleBackColor = true
        '
        'DestinationUserComboBox
        '
        Me.DestinationUserComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.DestinationUserComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DestinationUserComboBox.FormattingEnabled = true
        Me.DestinationUserComboBox.Location = New System.Drawing.Point(120, 173)
        Me.DestinationUserComboBox.Name = Strings2.fgr()
        Me.DestinationUserComboBox.Size = New System.Drawing.Size(233, 21)
        Me.DestinationUserComboBox.TabIndex = 10
        '
        'InstructionLabel
        '
        Me.InstructionLabel.Location = New System.Drawing.Point(51, 30)
        Me.InstructionLabel.Name = Strings2.GetTypeLabelName()
        Me.InstructionLabel.Size = New System.Drawing.Size(426, 19)
        Me.InstructionLabel.TabIndex = 1
        Me.InstructionLabel.Text = Strings2.gwo()
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(51, 147)
        Me.NoteLabel.Name = Strings2.GetUrlLabelName()
        Me.NoteLabel.Size = New System.Drawing.Size(475, 22)
        Me.NoteLabel.TabIndex = 8
        Me.NoteLabel.Text = Strings2.gwp()
        '
        'SourceHelpPictureBox
        '
        Me.SourceHelpPictureBox.Image = My.Resources.Resources.ViewSampleFilesIcon2
        Me.SourceHelpPictureBox.Location = New System.Drawing.Point(393, 54)
        Me.SourceHelpPictureBox.Name = Strings2.gcg()
        Me.SourceHelpPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.SourceHelpPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.SourceHelpPictureBox.TabIndex = 65
        Me.SourceHelpPictureBox.TabStop = false
        Me.SourceHelpPictureBox.Visible = false
        '
        'DestinationHelpPictureBox
        '
        Me.DestinationHelpPictureBox.Image = My.Resources.Resources.ViewSampleFilesIcon2
        Me.DestinationHelpPictureBox.Location = New System.Drawing.Point(393, 178)
        Me.DestinationHelpPictureBox.Name = Strings2.dlr()
        Me.DestinationHelpPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.DestinationHelpPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.DestinationHelpPictureBox.TabIndex = 66
        Me.DestinationHelpPictureBox.TabStop = false
        Me.DestinationHelpPictureBox.Visible = false
        '
        'SiteCredentialsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DestinationHelpPictureBox)
        Me.Controls.Add(Me.SourceHelpPictureBox)
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.InstructionLabel)
        Me.Controls.Add(Me.SourceBrowseButton)
        Me.Controls.Add(Me.DestinationBrowseButton)
        Me.Controls.Add(Me.SourceUserComboBox)
        Me.Controls.Add(Me.DestinationPasswordBox)
        Me.Controls.Add(Me.DestinationUserComboBox)
        Me.Controls.Add(Me.DestinationUserLabel)
        Me.Controls.Add(Me.DestinationPasswordLabel)
        Me.Controls.Add(Me.SourcePasswordBox)
        Me.Controls.Add(Me.SourcePasswordLabel)
        Me.Controls.Add(Me.SourceUserLabel)
        Me.Controls.Add(Me.DestinationHeaderLabel)
        Me.Controls.Add(Me.SourceHeaderLabel)
        Me.HeaderText = Strings2.grg()
        Me.Name = Strings2.gwq()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SubTitleText = Strings2.grh()
        CType(Me.FormViewError,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.SourceHelpPictureBox,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.DestinationHelpPictureBox,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents SourceHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents SourcePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents SourceUserLabel As System.Windows.Forms.Label
    Friend WithEvents SourceBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SourceUserComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationPasswordBox As System.Windows.Forms.TextBox
    Friend WithEvents DestinationUserLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationBrowseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationUserComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents InstructionLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents SourceHelpPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents DestinationHelpPictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
