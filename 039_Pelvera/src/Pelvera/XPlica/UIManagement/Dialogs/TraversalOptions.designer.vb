Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TraversalOptions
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
        Me.components = New System.ComponentModel.Container()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.YesToCreateOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateOption = New System.Windows.Forms.RadioButton()
        Me.CreateTopLevelFolderLabel = New System.Windows.Forms.Label()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BallonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.ItemMergePanel = New System.Windows.Forms.Panel()
        Me.SkipRadioButton = New System.Windows.Forms.RadioButton()
        Me.NewVersionRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReplaceRadioButton = New System.Windows.Forms.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.chkReplace = New System.Windows.Forms.RadioButton()
        Me.migrationOptionLabel = New System.Windows.Forms.Label()
        Me.chkMerge = New System.Windows.Forms.RadioButton()
        Me.chkApplyAll = New System.Windows.Forms.CheckBox()
        Me.ActionPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.ItemMergePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(361, 6)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(280, 6)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.GroupBox2)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 271)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(439, 33)
        Me.ActionPanel.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(439, 2)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = True
        Me.YesToCreateOption.Location = New System.Drawing.Point(324, 9)
        Me.YesToCreateOption.Name = "YesToCreateOption"
        Me.YesToCreateOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateOption.TabIndex = 0
        Me.YesToCreateOption.Text = "Yes"
        Me.YesToCreateOption.UseVisualStyleBackColor = True
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = True
        Me.NoToCreateOption.Checked = True
        Me.NoToCreateOption.Location = New System.Drawing.Point(385, 9)
        Me.NoToCreateOption.Name = "NoToCreateOption"
        Me.NoToCreateOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateOption.TabIndex = 1
        Me.NoToCreateOption.TabStop = True
        Me.NoToCreateOption.Text = "No"
        Me.NoToCreateOption.UseVisualStyleBackColor = True
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = True
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(3, 11)
        Me.CreateTopLevelFolderLabel.Name = "CreateTopLevelFolderLabel"
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(315, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 7
        Me.CreateTopLevelFolderLabel.Text = "Create top level root folder for specified Folder ? (applicable for migration to " & _
            "File System)"
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(439, 40)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "If there are files available within the specified folder, create a version of tho" & _
            "se files ?"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BannerLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(439, 40)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Controls.Add(Me.YesToCreateOption)
        Me.Panel2.Controls.Add(Me.NoToCreateOption)
        Me.Panel2.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(439, 37)
        Me.Panel2.TabIndex = 9
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 35)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(439, 2)
        Me.Panel5.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.chkApplyAll)
        Me.Panel3.Controls.Add(Me.Panel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(439, 231)
        Me.Panel3.TabIndex = 10
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ListPanel)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 37)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(439, 163)
        Me.Panel4.TabIndex = 15
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.ItemMergePanel)
        Me.ListPanel.Controls.Add(Me.Panel6)
        Me.ListPanel.Controls.Add(Me.chkReplace)
        Me.ListPanel.Controls.Add(Me.migrationOptionLabel)
        Me.ListPanel.Controls.Add(Me.chkMerge)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListPanel.Name = "ListPanel"
        Me.ListPanel.Size = New System.Drawing.Size(439, 163)
        Me.ListPanel.TabIndex = 4
        '
        'ItemMergePanel
        '
        Me.ItemMergePanel.Controls.Add(Me.SkipRadioButton)
        Me.ItemMergePanel.Controls.Add(Me.NewVersionRadioButton)
        Me.ItemMergePanel.Controls.Add(Me.ReplaceRadioButton)
        Me.ItemMergePanel.Location = New System.Drawing.Point(41, 78)
        Me.ItemMergePanel.Name = "ItemMergePanel"
        Me.ItemMergePanel.Size = New System.Drawing.Size(386, 76)
        Me.ItemMergePanel.TabIndex = 12
        '
        'SkipRadioButton
        '
        Me.SkipRadioButton.AutoSize = True
        Me.SkipRadioButton.Checked = True
        Me.SkipRadioButton.Location = New System.Drawing.Point(5, 3)
        Me.SkipRadioButton.Name = "SkipRadioButton"
        Me.SkipRadioButton.Size = New System.Drawing.Size(166, 17)
        Me.SkipRadioButton.TabIndex = 8
        Me.SkipRadioButton.TabStop = True
        Me.SkipRadioButton.Text = "Skip items that already exist"
        Me.SkipRadioButton.UseVisualStyleBackColor = True
        '
        'NewVersionRadioButton
        '
        Me.NewVersionRadioButton.AutoSize = True
        Me.NewVersionRadioButton.Location = New System.Drawing.Point(5, 49)
        Me.NewVersionRadioButton.Name = "NewVersionRadioButton"
        Me.NewVersionRadioButton.Size = New System.Drawing.Size(241, 17)
        Me.NewVersionRadioButton.TabIndex = 11
        Me.NewVersionRadioButton.Text = "Create a new version of item that already exist"
        Me.NewVersionRadioButton.UseVisualStyleBackColor = True
        '
        'ReplaceRadioButton
        '
        Me.ReplaceRadioButton.AutoSize = True
        Me.ReplaceRadioButton.Location = New System.Drawing.Point(5, 26)
        Me.ReplaceRadioButton.Name = "ReplaceRadioButton"
        Me.ReplaceRadioButton.Size = New System.Drawing.Size(185, 17)
        Me.ReplaceRadioButton.TabIndex = 10
        Me.ReplaceRadioButton.Text = "Replace items that already exist"
        Me.ReplaceRadioButton.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 161)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(439, 2)
        Me.Panel6.TabIndex = 5
        '
        'chkReplace
        '
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(24, 32)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(163, 17)
        Me.chkReplace.TabIndex = 3
        Me.chkReplace.Text = "Replace existing dashboards"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'migrationOptionLabel
        '
        Me.migrationOptionLabel.AutoSize = True
        Me.migrationOptionLabel.Location = New System.Drawing.Point(3, 6)
        Me.migrationOptionLabel.Name = "migrationOptionLabel"
        Me.migrationOptionLabel.Size = New System.Drawing.Size(109, 13)
        Me.migrationOptionLabel.TabIndex = 1
        Me.migrationOptionLabel.Text = "Migration Option for :"
        '
        'chkMerge
        '
        Me.chkMerge.AutoSize = True
        Me.chkMerge.Checked = True
        Me.chkMerge.Location = New System.Drawing.Point(24, 55)
        Me.chkMerge.Name = "chkMerge"
        Me.chkMerge.Size = New System.Drawing.Size(111, 17)
        Me.chkMerge.TabIndex = 2
        Me.chkMerge.TabStop = True
        Me.chkMerge.Text = "Merge contents ..."
        Me.chkMerge.UseVisualStyleBackColor = True
        '
        'chkApplyAll
        '
        Me.chkApplyAll.AutoSize = True
        Me.chkApplyAll.Location = New System.Drawing.Point(6, 206)
        Me.chkApplyAll.Name = "chkApplyAll"
        Me.chkApplyAll.Size = New System.Drawing.Size(297, 17)
        Me.chkApplyAll.TabIndex = 13
        Me.chkApplyAll.Text = "Apply this option for all the Libraries within the specified site."
        Me.chkApplyAll.UseVisualStyleBackColor = True
        '
        'TraversalOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(439, 304)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TraversalOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Traversal Options"
        Me.ActionPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.ListPanel.PerformLayout()
        Me.ItemMergePanel.ResumeLayout(False)
        Me.ItemMergePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BallonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents YesToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents NoToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents CreateTopLevelFolderLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkApplyAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents chkMerge As System.Windows.Forms.RadioButton
    Friend WithEvents migrationOptionLabel As System.Windows.Forms.Label
    Friend WithEvents chkReplace As System.Windows.Forms.RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents ItemMergePanel As System.Windows.Forms.Panel
    Friend WithEvents SkipRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NewVersionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReplaceRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
