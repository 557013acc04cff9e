Namespace Pelvera.Dockit.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderTraversalDialog
    Inherits System.Windows.Forms.Form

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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.FolderContentsPanel = New System.Windows.Forms.Panel()
        Me.topfolderPanel = New System.Windows.Forms.Panel()
        Me.NoToCreateOption = New System.Windows.Forms.RadioButton()
        Me.YesToCreateOption = New System.Windows.Forms.RadioButton()
        Me.CreateTopLevelFolderLabel = New System.Windows.Forms.Label()
        Me.DoNotImportFolderContentOption = New System.Windows.Forms.RadioButton()
        Me.ImportFullStructureOption = New System.Windows.Forms.RadioButton()
        Me.ImportSubFoldersOnlyOption = New System.Windows.Forms.RadioButton()
        Me.IgnoreStructureOption = New System.Windows.Forms.RadioButton()
        Me.ImportTopLevelOnlyOption = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.FolderContentsPanel.SuspendLayout()
        Me.topfolderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BannerLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_Panel1_Name
        Me.Panel1.Size = New System.Drawing.Size(450, 39)
        Me.Panel1.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_BannerLabel_Name
        Me.BannerLabel.Size = New System.Drawing.Size(425, 33)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Global.My.Resources.DialogStrings.FolderTraversalDialog_BannerLabel_Text
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(289, 7)
        Me.OkButton.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_OkButton_Name
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = Global.My.Resources.DialogStrings.Ok_Text
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(368, 7)
        Me.CloseButton.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_CloseButton_Name
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = Global.My.Resources.DialogStrings.Cancel_Text
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.OkButton)
        Me.Panel2.Controls.Add(Me.CloseButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 205)
        Me.Panel2.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_Panel2_Name
        Me.Panel2.Size = New System.Drawing.Size(450, 39)
        Me.Panel2.TabIndex = 2
        '
        'FolderContentsPanel
        '
        Me.FolderContentsPanel.Controls.Add(Me.topfolderPanel)
        Me.FolderContentsPanel.Controls.Add(Me.DoNotImportFolderContentOption)
        Me.FolderContentsPanel.Controls.Add(Me.ImportFullStructureOption)
        Me.FolderContentsPanel.Controls.Add(Me.ImportSubFoldersOnlyOption)
        Me.FolderContentsPanel.Controls.Add(Me.IgnoreStructureOption)
        Me.FolderContentsPanel.Controls.Add(Me.ImportTopLevelOnlyOption)
        Me.FolderContentsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderContentsPanel.Location = New System.Drawing.Point(0, 39)
        Me.FolderContentsPanel.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_FolderContentsPanel_Name
        Me.FolderContentsPanel.Size = New System.Drawing.Size(450, 166)
        Me.FolderContentsPanel.TabIndex = 11
        '
        'topfolderPanel
        '
        Me.topfolderPanel.Controls.Add(Me.NoToCreateOption)
        Me.topfolderPanel.Controls.Add(Me.YesToCreateOption)
        Me.topfolderPanel.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.topfolderPanel.Location = New System.Drawing.Point(0, 11)
        Me.topfolderPanel.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_topfolderPanel_Name
        Me.topfolderPanel.Size = New System.Drawing.Size(450, 22)
        Me.topfolderPanel.TabIndex = 11
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = True
        Me.NoToCreateOption.Location = New System.Drawing.Point(397, 3)
        Me.NoToCreateOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_NoToCreateOption_Name
        Me.NoToCreateOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateOption.TabIndex = 13
        Me.NoToCreateOption.Text = Global.My.Resources.DialogStrings.No_Text
        Me.NoToCreateOption.UseVisualStyleBackColor = True
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = True
        Me.YesToCreateOption.Checked = True
        Me.YesToCreateOption.Location = New System.Drawing.Point(349, 3)
        Me.YesToCreateOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_YesToCreateOption_Name
        Me.YesToCreateOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateOption.TabIndex = 12
        Me.YesToCreateOption.TabStop = True
        Me.YesToCreateOption.Text = Global.My.Resources.DialogStrings.Yes_Text
        Me.YesToCreateOption.UseVisualStyleBackColor = True
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = True
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(15, 4)
        Me.CreateTopLevelFolderLabel.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_CreateTopLevelFolderLabel_Name
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(320, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 11
        Me.CreateTopLevelFolderLabel.Text = Global.My.Resources.DialogStrings.FolderTraversalDialog_CreateTopLevelFolderLabel_Text
        '
        'DoNotImportFolderContentOption
        '
        Me.DoNotImportFolderContentOption.AutoSize = True
        Me.DoNotImportFolderContentOption.Location = New System.Drawing.Point(15, 129)
        Me.DoNotImportFolderContentOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_DoNotImportFolderContentOption_Name
        Me.DoNotImportFolderContentOption.Size = New System.Drawing.Size(156, 17)
        Me.DoNotImportFolderContentOption.TabIndex = 7
        Me.DoNotImportFolderContentOption.TabStop = True
        Me.DoNotImportFolderContentOption.Text = Global.My.Resources.DialogStrings.DoNotImportFolderContentOption_Text
        Me.DoNotImportFolderContentOption.UseVisualStyleBackColor = True
        '
        'ImportFullStructureOption
        '
        Me.ImportFullStructureOption.AutoSize = True
        Me.ImportFullStructureOption.Checked = True
        Me.ImportFullStructureOption.Location = New System.Drawing.Point(15, 39)
        Me.ImportFullStructureOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_ImportFullStructureOption_Name
        Me.ImportFullStructureOption.Size = New System.Drawing.Size(265, 17)
        Me.ImportFullStructureOption.TabIndex = 1
        Me.ImportFullStructureOption.TabStop = True
        Me.ImportFullStructureOption.Text = Global.My.Resources.DialogStrings.ImportFullStructureOption_Text
        Me.ImportFullStructureOption.UseVisualStyleBackColor = True
        '
        'ImportSubFoldersOnlyOption
        '
        Me.ImportSubFoldersOnlyOption.AutoSize = True
        Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(15, 109)
        Me.ImportSubFoldersOnlyOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_ImportSubFoldersOnlyOption_Name
        Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(268, 17)
        Me.ImportSubFoldersOnlyOption.TabIndex = 6
        Me.ImportSubFoldersOnlyOption.TabStop = True
        Me.ImportSubFoldersOnlyOption.Text = Global.My.Resources.DialogStrings.ImportSubFoldersOnlyOption_Text
        Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = True
        '
        'IgnoreStructureOption
        '
        Me.IgnoreStructureOption.AutoSize = True
        Me.IgnoreStructureOption.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.IgnoreStructureOption.Location = New System.Drawing.Point(15, 59)
        Me.IgnoreStructureOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_IgnoreStructureOption_Name
        Me.IgnoreStructureOption.Size = New System.Drawing.Size(293, 30)
        Me.IgnoreStructureOption.TabIndex = 2
        Me.IgnoreStructureOption.TabStop = True
        Me.IgnoreStructureOption.Text = Global.My.Resources.DialogStrings.IgnoreStructureOption_Text
        Me.IgnoreStructureOption.UseVisualStyleBackColor = True
        '
        'ImportTopLevelOnlyOption
        '
        Me.ImportTopLevelOnlyOption.AutoSize = True
        Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(15, 89)
        Me.ImportTopLevelOnlyOption.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_ImportTopLevelOnlyOption_Name
        Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(221, 17)
        Me.ImportTopLevelOnlyOption.TabIndex = 3
        Me.ImportTopLevelOnlyOption.TabStop = True
        Me.ImportTopLevelOnlyOption.Text = Global.My.Resources.DialogStrings.ImportTopLevelOnlyOption_Text
        Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = True
        '
        'FolderTraversalDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(450, 244)
        Me.Controls.Add(Me.FolderContentsPanel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font(Global.My.Resources.DialogStrings.FontFamily, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.My.Resources.DialogStrings.FolderTraversalDialog_Name
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.My.Resources.DialogStrings.FolderTraversalDialog_Text
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.FolderContentsPanel.ResumeLayout(False)
        Me.FolderContentsPanel.PerformLayout()
        Me.topfolderPanel.ResumeLayout(False)
        Me.topfolderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents FolderContentsPanel As System.Windows.Forms.Panel
    Friend WithEvents DoNotImportFolderContentOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportFullStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportSubFoldersOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportTopLevelOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents topfolderPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopLevelFolderLabel As System.Windows.Forms.Label
End Class
End Namespace
