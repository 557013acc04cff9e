Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContentTypeWizardPage
    Inherits WizardPageBase

    'Control overrides dispose to clean up the component list.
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
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderPanel = New System.Windows.Forms.Panel
        Me.FolderLabel = New System.Windows.Forms.Label
        Me.FolderCustomRadio = New System.Windows.Forms.RadioButton
        Me.FolderDefaultRadio = New System.Windows.Forms.RadioButton
        Me.FolderTypePanel = New System.Windows.Forms.Panel
        Me.FolderTypeCombo = New System.Windows.Forms.ComboBox
        Me.FolderTypeTextBox = New System.Windows.Forms.TextBox
        Me.FolderOptionCombo = New System.Windows.Forms.ComboBox
        Me.FolderGroupLabel = New System.Windows.Forms.Label
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.FileLabel = New System.Windows.Forms.Label
        Me.FileCustomRadio = New System.Windows.Forms.RadioButton
        Me.FileDefaultRadio = New System.Windows.Forms.RadioButton
        Me.FileGroupLabel = New System.Windows.Forms.Label
        Me.FileTypePanel = New System.Windows.Forms.Panel
        Me.FileTypeCombo = New System.Windows.Forms.ComboBox
        Me.FileTypeTextBox = New System.Windows.Forms.TextBox
        Me.FileOptionCombo = New System.Windows.Forms.ComboBox
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FolderPanel.SuspendLayout()
        Me.FolderTypePanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FileTypePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderPanel
        '
        Me.FolderPanel.Controls.Add(Me.FolderLabel)
        Me.FolderPanel.Controls.Add(Me.FolderCustomRadio)
        Me.FolderPanel.Controls.Add(Me.FolderDefaultRadio)
        Me.FolderPanel.Controls.Add(Me.FolderTypePanel)
        Me.FolderPanel.Controls.Add(Me.FolderOptionCombo)
        Me.FolderPanel.Controls.Add(Me.FolderGroupLabel)
        Me.FolderPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderPanel.Name = Strings2.GetFolderPanelName()
        Me.FolderPanel.Size = New System.Drawing.Size(596, 129)
        Me.FolderPanel.TabIndex = 0
        '
        'FolderLabel
        '
        Me.FolderLabel.Location = New System.Drawing.Point(61, 88)
        Me.FolderLabel.Name = Strings2.GetFolderLabelName()
        Me.FolderLabel.Size = New System.Drawing.Size(160, 18)
        Me.FolderLabel.TabIndex = 3
        Me.FolderLabel.Text = Strings2.GetMetadataColumnLabel()
        Me.FolderLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderCustomRadio
        '
        Me.FolderCustomRadio.AutoSize = True
        Me.FolderCustomRadio.Location = New System.Drawing.Point(44, 59)
        Me.FolderCustomRadio.Name = Strings2.GetFolderCustomRadioName()
        Me.FolderCustomRadio.Size = New System.Drawing.Size(170, 17)
        Me.FolderCustomRadio.TabIndex = 1
        Me.FolderCustomRadio.Text = Strings2.GetFolderCustomRadioText()
        Me.FolderCustomRadio.UseVisualStyleBackColor = True
        '
        'FolderDefaultRadio
        '
        Me.FolderDefaultRadio.AutoSize = True
        Me.FolderDefaultRadio.Checked = True
        Me.FolderDefaultRadio.Location = New System.Drawing.Point(44, 27)
        Me.FolderDefaultRadio.Name = Strings2.GetFolderDefaultRadioName()
        Me.FolderDefaultRadio.Size = New System.Drawing.Size(265, 17)
        Me.FolderDefaultRadio.TabIndex = 0
        Me.FolderDefaultRadio.TabStop = True
        Me.FolderDefaultRadio.Text = Strings2.GetFolderDefaultRadioText()
        Me.FolderDefaultRadio.UseVisualStyleBackColor = True
        '
        'FolderTypePanel
        '
        Me.FolderTypePanel.Controls.Add(Me.FolderTypeCombo)
        Me.FolderTypePanel.Controls.Add(Me.FolderTypeTextBox)
        Me.FolderTypePanel.Enabled = False
        Me.FolderTypePanel.Location = New System.Drawing.Point(235, 85)
        Me.FolderTypePanel.Name = Strings2.GetFolderTypePanelName()
        Me.FolderTypePanel.Size = New System.Drawing.Size(296, 21)
        Me.FolderTypePanel.TabIndex = 44
        '
        'FolderTypeCombo
        '
        Me.FolderTypeCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderTypeCombo.FormattingEnabled = True
        Me.FolderTypeCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderTypeCombo.Name = Strings2.GetFolderTypeComboName()
        Me.FolderTypeCombo.Size = New System.Drawing.Size(296, 21)
        Me.FolderTypeCombo.TabIndex = 0
        '
        'FolderTypeTextBox
        '
        Me.FolderTypeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderTypeTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderTypeTextBox.Name = Strings2.GetFolderTypeTextBoxName()
        Me.FolderTypeTextBox.Size = New System.Drawing.Size(296, 20)
        Me.FolderTypeTextBox.TabIndex = 1
        Me.FolderTypeTextBox.Visible = False
        '
        'FolderOptionCombo
        '
        Me.FolderOptionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderOptionCombo.Enabled = False
        Me.FolderOptionCombo.FormattingEnabled = True
        Me.FolderOptionCombo.Location = New System.Drawing.Point(235, 58)
        Me.FolderOptionCombo.Name = Strings2.GetFolderOptionComboName()
        Me.FolderOptionCombo.Size = New System.Drawing.Size(296, 21)
        Me.FolderOptionCombo.TabIndex = 2
        '
        'FolderGroupLabel
        '
        Me.FolderGroupLabel.AutoSize = True
        Me.FolderGroupLabel.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderGroupLabel.Location = New System.Drawing.Point(3, 0)
        Me.FolderGroupLabel.Name = Strings2.GetUrlLabelName()
        Me.FolderGroupLabel.Size = New System.Drawing.Size(167, 13)
        Me.FolderGroupLabel.TabIndex = 0
        Me.FolderGroupLabel.Text = Strings2.GetFolderGroupLabelText()
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.FileLabel)
        Me.FilePanel.Controls.Add(Me.FileCustomRadio)
        Me.FilePanel.Controls.Add(Me.FileDefaultRadio)
        Me.FilePanel.Controls.Add(Me.FileGroupLabel)
        Me.FilePanel.Controls.Add(Me.FileTypePanel)
        Me.FilePanel.Controls.Add(Me.FileOptionCombo)
        Me.FilePanel.Location = New System.Drawing.Point(3, 138)
        Me.FilePanel.Name = Strings2.GetFilePanelName()
        Me.FilePanel.Size = New System.Drawing.Size(596, 126)
        Me.FilePanel.TabIndex = 1
        '
        'FileLabel
        '
        Me.FileLabel.Location = New System.Drawing.Point(61, 87)
        Me.FileLabel.Name = Strings2.GetFileLabelName()
        Me.FileLabel.Size = New System.Drawing.Size(160, 18)
        Me.FileLabel.TabIndex = 4
        Me.FileLabel.Text = Strings2.GetMetadataColumnLabel()
        Me.FileLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileCustomRadio
        '
        Me.FileCustomRadio.AutoSize = True
        Me.FileCustomRadio.Location = New System.Drawing.Point(44, 57)
        Me.FileCustomRadio.Name = Strings2.GetFileCustomRadioName()
        Me.FileCustomRadio.Size = New System.Drawing.Size(178, 17)
        Me.FileCustomRadio.TabIndex = 2
        Me.FileCustomRadio.Text = Strings2.GetFileCustomRadioText()
        Me.FileCustomRadio.UseVisualStyleBackColor = True
        '
        'FileDefaultRadio
        '
        Me.FileDefaultRadio.AutoSize = True
        Me.FileDefaultRadio.Checked = True
        Me.FileDefaultRadio.Location = New System.Drawing.Point(44, 26)
        Me.FileDefaultRadio.Name = Strings2.GetFileDefaultRadioName()
        Me.FileDefaultRadio.Size = New System.Drawing.Size(256, 17)
        Me.FileDefaultRadio.TabIndex = 1
        Me.FileDefaultRadio.TabStop = True
        Me.FileDefaultRadio.Text = Strings2.GetFileDefaultRadioText()
        Me.FileDefaultRadio.UseVisualStyleBackColor = True
        '
        'FileGroupLabel
        '
        Me.FileGroupLabel.AutoSize = True
        Me.FileGroupLabel.Font = New System.Drawing.Font(Strings2.GetBoldFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileGroupLabel.Location = New System.Drawing.Point(3, 0)
        Me.FileGroupLabel.Name = Strings2.GetFileGroupLabelName()
        Me.FileGroupLabel.Size = New System.Drawing.Size(191, 13)
        Me.FileGroupLabel.TabIndex = 0
        Me.FileGroupLabel.Text = Strings2.GetFileGroupLabelText()
        '
        'FileTypePanel
        '
        Me.FileTypePanel.Controls.Add(Me.FileTypeCombo)
        Me.FileTypePanel.Controls.Add(Me.FileTypeTextBox)
        Me.FileTypePanel.Enabled = False
        Me.FileTypePanel.Location = New System.Drawing.Point(235, 84)
        Me.FileTypePanel.Name = Strings2.GetFileTypePanelName()
        Me.FileTypePanel.Size = New System.Drawing.Size(296, 21)
        Me.FileTypePanel.TabIndex = 4
        '
        'FileTypeCombo
        '
        Me.FileTypeCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileTypeCombo.FormattingEnabled = True
        Me.FileTypeCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileTypeCombo.Name = Strings2.GetFileTypeComboName()
        Me.FileTypeCombo.Size = New System.Drawing.Size(296, 21)
        Me.FileTypeCombo.TabIndex = 0
        '
        'FileTypeTextBox
        '
        Me.FileTypeTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileTypeTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileTypeTextBox.Name = Strings2.GetFileTypeTextBoxName()
        Me.FileTypeTextBox.Size = New System.Drawing.Size(296, 20)
        Me.FileTypeTextBox.TabIndex = 1
        Me.FileTypeTextBox.Visible = False
        '
        'FileOptionCombo
        '
        Me.FileOptionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileOptionCombo.Enabled = False
        Me.FileOptionCombo.FormattingEnabled = True
        Me.FileOptionCombo.Location = New System.Drawing.Point(235, 57)
        Me.FileOptionCombo.Name = Strings2.GetFileOptionComboName()
        Me.FileOptionCombo.Size = New System.Drawing.Size(296, 21)
        Me.FileOptionCombo.TabIndex = 3
        '
        'ContentTypeWizardPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FolderPanel)
        Me.Controls.Add(Me.FilePanel)
        Me.SetHeaderText(Strings2.GetHeaderText())
        Me.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = Strings2.GetPageName()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetThumbnailLargeImage(Strings2.GetThumbnailLargeImage())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FolderPanel.ResumeLayout(False)
        Me.FolderPanel.PerformLayout()
        Me.FolderTypePanel.ResumeLayout(False)
        Me.FolderTypePanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FileTypePanel.ResumeLayout(False)
        Me.FileTypePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FolderPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderCustomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderDefaultRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderTypePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderOptionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderGroupLabel As System.Windows.Forms.Label
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FileCustomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileDefaultRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FileGroupLabel As System.Windows.Forms.Label
    Friend WithEvents FileTypePanel As System.Windows.Forms.Panel
    Friend WithEvents FileTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileTypeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileOptionCombo As System.Windows.Forms.ComboBox

End Class
End Namespace
