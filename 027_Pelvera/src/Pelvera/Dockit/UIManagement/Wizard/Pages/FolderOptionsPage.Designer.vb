Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderOptionsPage
    Inherits Pelvera.DocKIT.Controls.Page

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderOptionsPage))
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
        Me.FolderContentsPanel.SuspendLayout()
        Me.FolderContentsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'DoNotImportFolderContentOption
        '
        Me.DoNotImportFolderContentOption.AutoSize = True
        Me.DoNotImportFolderContentOption.Location = New System.Drawing.Point(3, 93)
        Me.DoNotImportFolderContentOption.Name = "DoNotImportFolderContentOption"
        Me.DoNotImportFolderContentOption.Size = New System.Drawing.Size(156, 17)
        Me.DoNotImportFolderContentOption.TabIndex = 7
        Me.DoNotImportFolderContentOption.TabStop = True
        Me.DoNotImportFolderContentOption.Text = "Do not import any content"
        Me.DoNotImportFolderContentOption.UseVisualStyleBackColor = True
        '
        'ImportSubFoldersOnlyOption
        '
        Me.ImportSubFoldersOnlyOption.AutoSize = True
        Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(3, 73)
        Me.ImportSubFoldersOnlyOption.Name = "ImportSubFoldersOnlyOption"
        Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(268, 17)
        Me.ImportSubFoldersOnlyOption.TabIndex = 6
        Me.ImportSubFoldersOnlyOption.TabStop = True
        Me.ImportSubFoldersOnlyOption.Text = "Recreate folder structure (sub folders only)"
        Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = True
        '
        'ImportFullStructureOption
        '
        Me.ImportFullStructureOption.AutoSize = True
        Me.ImportFullStructureOption.Location = New System.Drawing.Point(3, 3)
        Me.ImportFullStructureOption.Name = "ImportFullStructureOption"
        Me.ImportFullStructureOption.Size = New System.Drawing.Size(265, 17)
        Me.ImportFullStructureOption.TabIndex = 1
        Me.ImportFullStructureOption.TabStop = True
        Me.ImportFullStructureOption.Text = "Import with folder structure (top level folder and sub folders)"
        Me.ImportFullStructureOption.UseVisualStyleBackColor = True
        '
        'ImportTopLevelOnlyOption
        '
        Me.ImportTopLevelOnlyOption.AutoSize = True
        Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(3, 53)
        Me.ImportTopLevelOnlyOption.Name = "ImportTopLevelOnlyOption"
        Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(221, 17)
        Me.ImportTopLevelOnlyOption.TabIndex = 3
        Me.ImportTopLevelOnlyOption.TabStop = True
        Me.ImportTopLevelOnlyOption.Text = "Import top level folder (ignoring sub folders)"
        Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = True
        '
        'IgnoreStructureOption
        '
        Me.IgnoreStructureOption.AutoSize = True
        Me.IgnoreStructureOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.IgnoreStructureOption.Location = New System.Drawing.Point(3, 23)
        Me.IgnoreStructureOption.Name = "IgnoreStructureOption"
        Me.IgnoreStructureOption.Size = New System.Drawing.Size(293, 30)
        Me.IgnoreStructureOption.TabIndex = 2
        Me.IgnoreStructureOption.TabStop = True
        Me.IgnoreStructureOption.Text = "Ignore folder structure (do not create top level folder and all the content of so" & _
    "urce folders will be moved directly into the same spot in the target assembly)"
        Me.IgnoreStructureOption.UseVisualStyleBackColor = True
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = True
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(15, 49)
        Me.CreateTopLevelFolderLabel.Name = "CreateTopLevelFolderLabel"
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(320, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 5
        Me.CreateTopLevelFolderLabel.Text = "Create top level folder for every source folder in the selected assembly?"
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = True
        Me.YesToCreateOption.Checked = True
        Me.YesToCreateOption.Location = New System.Drawing.Point(352, 49)
        Me.YesToCreateOption.Name = "YesToCreateOption"
        Me.YesToCreateOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateOption.TabIndex = 6
        Me.YesToCreateOption.TabStop = True
        Me.YesToCreateOption.Text = "Yes"
        Me.YesToCreateOption.UseVisualStyleBackColor = True
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = True
        Me.NoToCreateOption.Location = New System.Drawing.Point(400, 49)
        Me.NoToCreateOption.Name = "NoToCreateOption"
        Me.NoToCreateOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateOption.TabIndex = 7
        Me.NoToCreateOption.Text = "No"
        Me.NoToCreateOption.UseVisualStyleBackColor = True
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
        Me.FolderContentsGroupBox.TabStop = False
        Me.FolderContentsGroupBox.Text = "Select items to import from the table"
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
        Me.CreateUnavailableFolderCheckBox.Text = "Automatically create folders when no folder is associated with targeted assembly"
        Me.CreateUnavailableFolderCheckBox.UseVisualStyleBackColor = True
        '
        'FolderOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.CreateUnavailableFolderCheckBox)
        Me.Controls.Add(Me.FolderContentsGroupBox)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.NoToCreateOption)
        Me.Controls.Add(Me.YesToCreateOption)
        Me.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.Description = "Specify Folder Options"
        Me.Name = "FolderOptionsPage"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Folder Options"
        Me.FolderContentsPanel.ResumeLayout(False)
        Me.FolderContentsPanel.PerformLayout()
        Me.FolderContentsGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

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
