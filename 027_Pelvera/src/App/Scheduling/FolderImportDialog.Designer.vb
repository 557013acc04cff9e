Namespace App.Scheduling
Partial Friend Class FolderImportDialog
    Inherits Controls2.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderImportDialog))
        Me.DoNotImportFolderContentOption = New System.Windows.Forms.RadioButton()
        Me.ImportSubFoldersOnlyOption = New System.Windows.Forms.RadioButton()
        Me.ImportFullStructureOption = New System.Windows.Forms.RadioButton()
        Me.ImportTopLevelOnlyOption = New System.Windows.Forms.RadioButton()
        Me.IgnoreStructureOption = New System.Windows.Forms.RadioButton()
        Me.CreateTopLevelFolderLabel = New System.Windows.Forms.Label()
        Me.YesToCreateOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateOption = New System.Windows.Forms.RadioButton()
        Me.FolderContentsPanel = New System.Windows.Forms.Panel()
        Me.FolderContentsGroupBox = New System.Windows.Forms.GroupBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.CreateUnavailableFolderCheckBox = New System.Windows.Forms.CheckBox()
        Me.FolderContentsPanel.SuspendLayout
        Me.FolderContentsGroupBox.SuspendLayout
        Me.SuspendLayout
        '
        'DoNotImportFolderContentOption
        '
        Me.DoNotImportFolderContentOption.AutoSize = true
        Me.DoNotImportFolderContentOption.Location = New System.Drawing.Point(3, 93)
        Me.DoNotImportFolderContentOption.Name = "DoNotImportFolderContentOption"
        Me.DoNotImportFolderContentOption.Size = New System.Drawing.Size(156, 17)
        Me.DoNotImportFolderContentOption.TabIndex = 7
        Me.DoNotImportFolderContentOption.TabStop = true
        Me.DoNotImportFolderContentOption.Text = "Do not import folder content"
        Me.DoNotImportFolderContentOption.UseVisualStyleBackColor = true
        '
        'ImportSubFoldersOnlyOption
        '
        Me.ImportSubFoldersOnlyOption.AutoSize = true
        Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(3, 73)
        Me.ImportSubFoldersOnlyOption.Name = "ImportSubFoldersOnlyOption"
        Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(268, 17)
        Me.ImportSubFoldersOnlyOption.TabIndex = 6
        Me.ImportSubFoldersOnlyOption.TabStop = true
        Me.ImportSubFoldersOnlyOption.Text = "Import Sub-Folders only, but place them in top level folder"
        Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = true
        '
        'ImportFullStructureOption
        '
        Me.ImportFullStructureOption.AutoSize = true
        Me.ImportFullStructureOption.Location = New System.Drawing.Point(3, 3)
        Me.ImportFullStructureOption.Name = "ImportFullStructureOption"
        Me.ImportFullStructureOption.Size = New System.Drawing.Size(265, 17)
        Me.ImportFullStructureOption.TabIndex = 1
        Me.ImportFullStructureOption.TabStop = true
        Me.ImportFullStructureOption.Text = "Import full folder structure under top level folder"
        Me.ImportFullStructureOption.UseVisualStyleBackColor = true
        '
        'ImportTopLevelOnlyOption
        '
        Me.ImportTopLevelOnlyOption.AutoSize = true
        Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(3, 53)
        Me.ImportTopLevelOnlyOption.Name = "ImportTopLevelOnlyOption"
        Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(221, 17)
        Me.ImportTopLevelOnlyOption.TabIndex = 3
        Me.ImportTopLevelOnlyOption.TabStop = true
        Me.ImportTopLevelOnlyOption.Text = "Import top level folders only"
        Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = true
        '
        'IgnoreStructureOption
        '
        Me.IgnoreStructureOption.AutoSize = true
        Me.IgnoreStructureOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.IgnoreStructureOption.Location = New System.Drawing.Point(3, 23)
        Me.IgnoreStructureOption.Name = "IgnoreStructureOption"
        Me.IgnoreStructureOption.Size = New System.Drawing.Size(293, 30)
        Me.IgnoreStructureOption.TabIndex = 2
        Me.IgnoreStructureOption.TabStop = true
        Me.IgnoreStructureOption.Text = "Import the entire folder structure under top level folder and do not perform any " & _
    "checks"
        Me.IgnoreStructureOption.UseVisualStyleBackColor = true
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = true
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(15, 49)
        Me.CreateTopLevelFolderLabel.Name = "CreateTopLevelFolderLabel"
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(320, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 5
        Me.CreateTopLevelFolderLabel.Text = "Do you want to create a top level folder to receive your imported folders?"
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = true
        Me.YesToCreateOption.Checked = true
        Me.YesToCreateOption.Location = New System.Drawing.Point(352, 49)
        Me.YesToCreateOption.Name = "YesToCreateOption"
        Me.YesToCreateOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateOption.TabIndex = 6
        Me.YesToCreateOption.TabStop = true
        Me.YesToCreateOption.Text = "Yes"
        Me.YesToCreateOption.UseVisualStyleBackColor = true
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = true
        Me.NoToCreateOption.Location = New System.Drawing.Point(400, 49)
        Me.NoToCreateOption.Name = "NoToCreateOption"
        Me.NoToCreateOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateOption.TabIndex = 7
        Me.NoToCreateOption.Text = "No"
        Me.NoToCreateOption.UseVisualStyleBackColor = true
        '
        'FolderContentsPanel
        '
        Me.FolderContentsPanel.Controls.Add(Me.DoNotImportFolderContentOption)
        Me.FolderContentsPanel.Controls.Add(Me.ImportFullStructureOption)
        Me.FolderContentsPanel.Controls.Add(Me.ImportSubFoldersOnlyOption)
        Me.FolderContentsPanel.Controls.Add(Me.IgnoreStructureOption)
        Me.FolderContentsPanel.Controls.Add(Me.ImportTopLevelOnlyOption)
        Me.FolderContentsPanel.Location = New System.Drawing.Point(15, 18)
        Me.FolderContentsPanel.Name = "FolderContentsPanel"
        Me.FolderContentsPanel.Size = New System.Drawing.Size(347, 113)
        Me.FolderContentsPanel.TabIndex = 10
        '
        'FolderContentsGroupBox
        '
        Me.FolderContentsGroupBox.Controls.Add(Me.FolderContentsPanel)
        Me.FolderContentsGroupBox.Location = New System.Drawing.Point(18, 71)
        Me.FolderContentsGroupBox.Name = "FolderContentsGroupBox"
        Me.FolderContentsGroupBox.Size = New System.Drawing.Size(376, 135)
        Me.FolderContentsGroupBox.TabIndex = 11
        Me.FolderContentsGroupBox.TabStop = false
        Me.FolderContentsGroupBox.Text = "Folder contents"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(3, 0)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(528, 42)
        Me.DescriptionLabel.TabIndex = 8
        Me.DescriptionLabel.Text = resources.GetString("DescriptionLabel.Text")
        '
        'CreateUnavailableFolderCheckBox
        '
        Me.CreateUnavailableFolderCheckBox.Location = New System.Drawing.Point(18, 212)
        Me.CreateUnavailableFolderCheckBox.Name = "CreateUnavailableFolderCheckBox"
        Me.CreateUnavailableFolderCheckBox.Size = New System.Drawing.Size(395, 22)
        Me.CreateUnavailableFolderCheckBox.TabIndex = 13
        Me.CreateUnavailableFolderCheckBox.Text = "New folders should be available to everyone if the destination folder is not"
        Me.CreateUnavailableFolderCheckBox.UseVisualStyleBackColor = true
        '
        'FolderImportDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.Controls.Add(Me.CreateUnavailableFolderCheckBox)
        Me.Controls.Add(Me.FolderContentsGroupBox)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.NoToCreateOption)
        Me.Controls.Add(Me.YesToCreateOption)
        Me.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.Description = ""
        Me.Name = "ShowFolderCreationOptionsStep"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = ""
        Me.FolderContentsPanel.ResumeLayout(false)
        Me.FolderContentsPanel.PerformLayout
        Me.FolderContentsGroupBox.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents ImportFullStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportTopLevelOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopLevelFolderLabel As System.Windows.Forms.Label
    Friend WithEvents YesToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents NoToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotImportFolderContentOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportSubFoldersOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents FolderContentsPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderContentsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CreateUnavailableFolderCheckBox As System.Windows.Forms.CheckBox

End Class
End Namespace
