Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListTraversalOptionsDialog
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
        Me.components = New System.ComponentModel.Container
        Me.CloseButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.BallonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderTraversalOptionPanel = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.FolderTraversalLabel = New System.Windows.Forms.Label
        Me.ImportFullStructureOption = New System.Windows.Forms.RadioButton
        Me.ImportTopLevelOnlyOption = New System.Windows.Forms.RadioButton
        Me.IgnoreStructureOption = New System.Windows.Forms.RadioButton
        Me.ImportSubFoldersOnlyOption = New System.Windows.Forms.RadioButton
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.chkApplyAll = New System.Windows.Forms.CheckBox
        Me.ActionPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.FolderTraversalOptionPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(420, 6)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(339, 6)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.GroupBox2)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 222)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(498, 33)
        Me.ActionPanel.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(498, 2)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(498, 40)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify how to import the document library. This will affward to the exsiting sit" & _
            "e and also determines subsequent updates to the document library structure"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BannerLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(498, 40)
        Me.Panel1.TabIndex = 0
        '
        'FolderTraversalOptionPanel
        '
        Me.FolderTraversalOptionPanel.Controls.Add(Me.Panel7)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.FolderTraversalLabel)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ImportFullStructureOption)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ImportTopLevelOnlyOption)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.IgnoreStructureOption)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ImportSubFoldersOnlyOption)
        Me.FolderTraversalOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderTraversalOptionPanel.Location = New System.Drawing.Point(0, 0)
        Me.FolderTraversalOptionPanel.Name = "FolderTraversalOptionPanel"
        Me.FolderTraversalOptionPanel.Size = New System.Drawing.Size(498, 152)
        Me.FolderTraversalOptionPanel.TabIndex = 3
        '
        'Panel7
        '
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(0, 150)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(498, 2)
        Me.Panel7.TabIndex = 5
        '
        'FolderTraversalLabel
        '
        Me.FolderTraversalLabel.AutoSize = True
        Me.FolderTraversalLabel.Location = New System.Drawing.Point(3, 9)
        Me.FolderTraversalLabel.Name = "FolderTraversalLabel"
        Me.FolderTraversalLabel.Size = New System.Drawing.Size(89, 13)
        Me.FolderTraversalLabel.TabIndex = 0
        Me.FolderTraversalLabel.Text = "Folder Traversal"
        '
        'ImportFullStructureOption
        '
        Me.ImportFullStructureOption.AutoSize = True
        Me.ImportFullStructureOption.Location = New System.Drawing.Point(31, 30)
        Me.ImportFullStructureOption.Name = "ImportFullStructureOption"
        Me.ImportFullStructureOption.Size = New System.Drawing.Size(398, 17)
        Me.ImportFullStructureOption.TabIndex = 1
        Me.ImportFullStructureOption.Text = "Create full folder structure in the list (if list is created), create the full St" & _
            "ructure and then import the Contents (otherwise)"
        Me.ImportFullStructureOption.UseVisualStyleBackColor = True
        '
        'ImportTopLevelOnlyOption
        '
        Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(31, 58)
        Me.ImportTopLevelOnlyOption.Name = "ImportTopLevelOnlyOption"
        Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(397, 17)
        Me.ImportTopLevelOnlyOption.TabIndex = 2
        Me.ImportTopLevelOnlyOption.Text = "The files and top level folders are imported and the folder structure is ignored"
        Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = True
        '
        'IgnoreStructureOption
        '
        Me.IgnoreStructureOption.Location = New System.Drawing.Point(31, 109)
        Me.IgnoreStructureOption.Name = "IgnoreStructureOption"
        Me.IgnoreStructureOption.Size = New System.Drawing.Size(397, 33)
        Me.IgnoreStructureOption.TabIndex = 4
        Me.IgnoreStructureOption.Text = "All the files contained in the folder as well as sub-folders are imported as infi" & _
            "nite nested view in this case"
        Me.IgnoreStructureOption.UseVisualStyleBackColor = True
        '
        'ImportSubFoldersOnlyOption
        '
        Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(31, 86)
        Me.ImportSubFoldersOnlyOption.Name = "ImportSubFoldersOnlyOption"
        Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(397, 17)
        Me.ImportSubFoldersOnlyOption.TabIndex = 3
        Me.ImportSubFoldersOnlyOption.Text = "Files not present on the folder but present on any sub folder are imported"
        Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.chkApplyAll)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(498, 182)
        Me.Panel3.TabIndex = 10
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.FolderTraversalOptionPanel)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(498, 152)
        Me.Panel4.TabIndex = 15
        '
        'chkApplyAll
        '
        Me.chkApplyAll.AutoSize = True
        Me.chkApplyAll.Location = New System.Drawing.Point(3, 158)
        Me.chkApplyAll.Name = "chkApplyAll"
        Me.chkApplyAll.Size = New System.Drawing.Size(257, 17)
        Me.chkApplyAll.TabIndex = 13
        Me.chkApplyAll.Text = "Apply this Option to all Document Library importing"
        Me.chkApplyAll.UseVisualStyleBackColor = True
        '
        'ListTraversalOptionsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(498, 255)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ListTraversalOptionsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Folder Traversal Options"
        Me.ActionPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.FolderTraversalOptionPanel.ResumeLayout(False)
        Me.FolderTraversalOptionPanel.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BallonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FolderTraversalOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderTraversalLabel As System.Windows.Forms.Label
    Friend WithEvents ImportFullStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportTopLevelOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportSubFoldersOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkApplyAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
End Class
End Namespace
