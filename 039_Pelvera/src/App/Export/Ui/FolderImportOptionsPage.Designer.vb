Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderImportOptionsPage
    Inherits WizardFramework.WizardPageBase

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderImportOptionsPage))
        Me.NoRootFolderRadio = New System.Windows.Forms.RadioButton
        Me.CreateRootFolderRadio = New System.Windows.Forms.RadioButton
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.CreateUnavailableFoldersCheckBox = New System.Windows.Forms.CheckBox
        Me.InfoIconBox = New System.Windows.Forms.PictureBox
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImportModePanel = New System.Windows.Forms.Panel
        Me.NoContentRadio = New System.Windows.Forms.RadioButton
        Me.FolderStructureRadio = New System.Windows.Forms.RadioButton
        Me.StructureOnlyRadio = New System.Windows.Forms.RadioButton
        Me.FullImportRadio = New System.Windows.Forms.RadioButton
        Me.TopLevelOnlyRadio = New System.Windows.Forms.RadioButton
        Me.NoteLabel = New System.Windows.Forms.Label
        CType(Me.InfoIconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportModePanel.SuspendLayout()
        Me.SuspendLayout()
        Me.NoRootFolderRadio.AutoSize = True
        Me.NoRootFolderRadio.Location = New System.Drawing.Point(410, 25)
        Me.NoRootFolderRadio.Name = ResourceStrings.NoRootFolderRadioName()
        Me.NoRootFolderRadio.Size = New System.Drawing.Size(39, 17)
        Me.NoRootFolderRadio.TabIndex = 2
        Me.NoRootFolderRadio.Text = ResourceStrings.NoRootFolderRadioText()
        Me.NoRootFolderRadio.UseVisualStyleBackColor = True
        Me.CreateRootFolderRadio.AutoSize = True
        Me.CreateRootFolderRadio.Checked = True
        Me.CreateRootFolderRadio.Location = New System.Drawing.Point(362, 25)
        Me.CreateRootFolderRadio.Name = ResourceStrings.CreateRootFolderRadioName()
        Me.CreateRootFolderRadio.Size = New System.Drawing.Size(43, 17)
        Me.CreateRootFolderRadio.TabIndex = 1
        Me.CreateRootFolderRadio.TabStop = True
        Me.CreateRootFolderRadio.Text = ResourceStrings.CreateRootFolderRadioText()
        Me.CreateRootFolderRadio.UseVisualStyleBackColor = True
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(26, 27)
        Me.DescriptionLabel.Name = ResourceStrings.DescriptionLabelName()
        Me.DescriptionLabel.Size = New System.Drawing.Size(317, 13)
        Me.DescriptionLabel.TabIndex = 0
        Me.DescriptionLabel.Text = ResourceStrings.DescriptionLabelText()
        Me.CreateUnavailableFoldersCheckBox.Location = New System.Drawing.Point(29, 224)
        Me.CreateUnavailableFoldersCheckBox.Name = ResourceStrings.CreateUnavailableFoldersCheckBoxName()
        Me.CreateUnavailableFoldersCheckBox.Size = New System.Drawing.Size(395, 22)
        Me.CreateUnavailableFoldersCheckBox.TabIndex = 5
        Me.CreateUnavailableFoldersCheckBox.Text = ResourceStrings.CreateUnavailableFoldersCheckBoxText()
        Me.CreateUnavailableFoldersCheckBox.UseVisualStyleBackColor = True
        Me.InfoIconBox.Location = New System.Drawing.Point(454, 25)
        Me.InfoIconBox.Name = ResourceStrings.InfoIconBoxName()
        Me.InfoIconBox.Size = New System.Drawing.Size(16, 16)
        Me.InfoIconBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.InfoIconBox.TabIndex = 1
        Me.InfoIconBox.TabStop = False
        Me.HelpToolTip.SetToolTip(Me.InfoIconBox, resources.GetString(ResourceStrings.InfoIconBoxToolTipKey()))
        Me.ImportModePanel.Controls.Add(Me.NoContentRadio)
        Me.ImportModePanel.Controls.Add(Me.FolderStructureRadio)
        Me.ImportModePanel.Controls.Add(Me.StructureOnlyRadio)
        Me.ImportModePanel.Controls.Add(Me.FullImportRadio)
        Me.ImportModePanel.Controls.Add(Me.TopLevelOnlyRadio)
        Me.ImportModePanel.Location = New System.Drawing.Point(56, 80)
        Me.ImportModePanel.Name = ResourceStrings.ImportModePanelName()
        Me.ImportModePanel.Size = New System.Drawing.Size(556, 127)
        Me.ImportModePanel.TabIndex = 4
        Me.NoContentRadio.AutoSize = True
        Me.NoContentRadio.Location = New System.Drawing.Point(3, 107)
        Me.NoContentRadio.Name = ResourceStrings.NoContentRadioName()
        Me.NoContentRadio.Size = New System.Drawing.Size(158, 17)
        Me.NoContentRadio.TabIndex = 4
        Me.NoContentRadio.TabStop = True
        Me.NoContentRadio.Text = ResourceStrings.NoContentRadioText()
        Me.NoContentRadio.UseVisualStyleBackColor = True
        Me.FolderStructureRadio.AutoSize = True
        Me.FolderStructureRadio.Location = New System.Drawing.Point(3, 3)
        Me.FolderStructureRadio.Name = ResourceStrings.FolderStructureRadioName()
        Me.FolderStructureRadio.Size = New System.Drawing.Size(280, 17)
        Me.FolderStructureRadio.TabIndex = 0
        Me.FolderStructureRadio.TabStop = True
        Me.FolderStructureRadio.Text = ResourceStrings.FolderStructureRadioText()
        Me.FolderStructureRadio.UseVisualStyleBackColor = True
        Me.StructureOnlyRadio.AutoSize = True
        Me.StructureOnlyRadio.Location = New System.Drawing.Point(3, 81)
        Me.StructureOnlyRadio.Name = ResourceStrings.StructureOnlyRadioName()
        Me.StructureOnlyRadio.Size = New System.Drawing.Size(283, 17)
        Me.StructureOnlyRadio.TabIndex = 3
        Me.StructureOnlyRadio.TabStop = True
        Me.StructureOnlyRadio.Text = ResourceStrings.StructureOnlyRadioText()
        Me.StructureOnlyRadio.UseVisualStyleBackColor = True
        Me.FullImportRadio.AutoSize = True
        Me.FullImportRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.FullImportRadio.Location = New System.Drawing.Point(3, 29)
        Me.FullImportRadio.Name = ResourceStrings.FullImportRadioName()
        Me.FullImportRadio.Size = New System.Drawing.Size(527, 17)
        Me.FullImportRadio.TabIndex = 1
        Me.FullImportRadio.TabStop = True
        Me.FullImportRadio.Text = ResourceStrings.FullImportRadioText()
        Me.FullImportRadio.UseVisualStyleBackColor = True
        Me.TopLevelOnlyRadio.AutoSize = True
        Me.TopLevelOnlyRadio.Location = New System.Drawing.Point(3, 55)
        Me.TopLevelOnlyRadio.Name = ResourceStrings.TopLevelOnlyRadioName()
        Me.TopLevelOnlyRadio.Size = New System.Drawing.Size(236, 17)
        Me.TopLevelOnlyRadio.TabIndex = 2
        Me.TopLevelOnlyRadio.TabStop = True
        Me.TopLevelOnlyRadio.Text = ResourceStrings.TopLevelOnlyRadioText()
        Me.TopLevelOnlyRadio.UseVisualStyleBackColor = True
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(26, 55)
        Me.NoteLabel.Name = ResourceStrings.NoteLabelName()
        Me.NoteLabel.Size = New System.Drawing.Size(132, 13)
        Me.NoteLabel.TabIndex = 3
        Me.NoteLabel.Text = ResourceStrings.NoteLabelText()
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NoteLabel)
        Me.Controls.Add(Me.ImportModePanel)
        Me.Controls.Add(Me.InfoIconBox)
        Me.Controls.Add(Me.CreateUnavailableFoldersCheckBox)
        Me.Controls.Add(Me.NoRootFolderRadio)
        Me.Controls.Add(Me.CreateRootFolderRadio)
        Me.Controls.Add(Me.DescriptionLabel)
        SetTitle(ResourceStrings.TitleText())
        Me.Font = New System.Drawing.Font(ResourceStrings.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = ResourceStrings.PageName()
        Me.Size = New System.Drawing.Size(630, 307)
        SetDescription(ResourceStrings.DescriptionText())
        CType(Me.InfoIconBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportModePanel.ResumeLayout(False)
        Me.ImportModePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NoRootFolderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CreateRootFolderRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CreateUnavailableFoldersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InfoIconBox As System.Windows.Forms.PictureBox
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ImportModePanel As System.Windows.Forms.Panel
    Friend WithEvents NoContentRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderStructureRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StructureOnlyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FullImportRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TopLevelOnlyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
End Class
End Namespace
