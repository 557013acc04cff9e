Namespace App.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataTaskForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataTaskForm))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.OkButton = New System.Windows.Forms.Button
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.TaskOptionPanel = New System.Windows.Forms.Panel
        Me.ApplyMetadataGroup = New System.Windows.Forms.GroupBox
        Me.ManageActionPanel = New System.Windows.Forms.Panel
        Me.ManageActionLabel = New System.Windows.Forms.Label
        Me.QuickUpdateActionOption = New System.Windows.Forms.RadioButton
        Me.QuickDeleteActionOption = New System.Windows.Forms.RadioButton
        Me.BatchActionPanel = New System.Windows.Forms.Panel
        Me.BatchActionLabel = New System.Windows.Forms.Label
        Me.MixedActionOption = New System.Windows.Forms.RadioButton
        Me.ImportActionOption = New System.Windows.Forms.RadioButton
        Me.DeleteActionOption = New System.Windows.Forms.RadioButton
        Me.ApplyMetadataAdvancedLabel = New System.Windows.Forms.Label
        Me.ApplyMetadataRadioButton = New System.Windows.Forms.RadioButton
        Me.ApplyMetadataDescLabel = New System.Windows.Forms.Label
        Me.QuickApplyMetadataDescLabel = New System.Windows.Forms.Label
        Me.QuickApplyMetadataRadioButton = New System.Windows.Forms.RadioButton
        Me.LibraryMetadataGroup = New System.Windows.Forms.GroupBox
        Me.LibraryMetadataRadioButton = New System.Windows.Forms.RadioButton
        Me.AssignMetadataDescLabel = New System.Windows.Forms.Label
        Me.BatchImportAdvancedLabel = New System.Windows.Forms.Label
        Me.ImportFilesAndMetadataRadioButton = New System.Windows.Forms.RadioButton
        Me.ImportFilesAndMetadataDescLabel = New System.Windows.Forms.Label
        Me.BatchImportRadioButton = New System.Windows.Forms.RadioButton
        Me.BatchImportDescLabel = New System.Windows.Forms.Label
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.ApplyMetadataGroup.SuspendLayout()
        Me.ManageActionPanel.SuspendLayout()
        Me.BatchActionPanel.SuspendLayout()
        Me.LibraryMetadataGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = StringTable.Text24836L22()
        Me.BannerLabel.Size = New System.Drawing.Size(543, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = StringTable.Text17184L310()
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelButton.Location = New System.Drawing.Point(467, 7)
        Me.CancelButton.Name = StringTable.Text4116L18()
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = StringTable.Text3718L14()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = StringTable.Text3626L22()
        Me.BannerPanel.Size = New System.Drawing.Size(543, 31)
        Me.BannerPanel.TabIndex = 45
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OkButton.Location = New System.Drawing.Point(387, 7)
        Me.OkButton.Name = StringTable.Text448L10()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = StringTable.Text408L6()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.CancelButton)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(5, 524)
        Me.ActionPanel.Name = StringTable.Text4192L22()
        Me.ActionPanel.Size = New System.Drawing.Size(543, 32)
        Me.ActionPanel.TabIndex = 1
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Controls.Add(Me.ActionPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = StringTable.Text12362L28()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(553, 561)
        Me.ContainerPanel.TabIndex = 0
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.ApplyMetadataGroup)
        Me.TaskOptionPanel.Controls.Add(Me.LibraryMetadataGroup)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 36)
        Me.TaskOptionPanel.Name = StringTable.Text11800L30()
        Me.TaskOptionPanel.Size = New System.Drawing.Size(543, 488)
        Me.TaskOptionPanel.TabIndex = 0
        '
        'ApplyMetadataGroup
        '
        Me.ApplyMetadataGroup.Controls.Add(Me.ManageActionPanel)
        Me.ApplyMetadataGroup.Controls.Add(Me.BatchActionPanel)
        Me.ApplyMetadataGroup.Controls.Add(Me.ApplyMetadataAdvancedLabel)
        Me.ApplyMetadataGroup.Controls.Add(Me.ApplyMetadataRadioButton)
        Me.ApplyMetadataGroup.Controls.Add(Me.ApplyMetadataDescLabel)
        Me.ApplyMetadataGroup.Controls.Add(Me.QuickApplyMetadataDescLabel)
        Me.ApplyMetadataGroup.Controls.Add(Me.QuickApplyMetadataRadioButton)
        Me.ApplyMetadataGroup.Location = New System.Drawing.Point(11, 262)
        Me.ApplyMetadataGroup.Name = StringTable.Text4732L18()
        Me.ApplyMetadataGroup.Size = New System.Drawing.Size(520, 213)
        Me.ApplyMetadataGroup.TabIndex = 1
        Me.ApplyMetadataGroup.TabStop = False
        Me.ApplyMetadataGroup.Text = StringTable.Text11204L100()
        '
        'ManageActionPanel
        '
        Me.ManageActionPanel.Controls.Add(Me.ManageActionLabel)
        Me.ManageActionPanel.Controls.Add(Me.QuickUpdateActionOption)
        Me.ManageActionPanel.Controls.Add(Me.QuickDeleteActionOption)
        Me.ManageActionPanel.Location = New System.Drawing.Point(48, 72)
        Me.ManageActionPanel.Name = StringTable.Text9396L34()
        Me.ManageActionPanel.Size = New System.Drawing.Size(383, 25)
        Me.ManageActionPanel.TabIndex = 2
        '
        'ManageActionLabel
        '
        Me.ManageActionLabel.AutoSize = True
        Me.ManageActionLabel.Location = New System.Drawing.Point(-1, 5)
        Me.ManageActionLabel.Name = StringTable.Text8250L12()
        Me.ManageActionLabel.Size = New System.Drawing.Size(95, 13)
        Me.ManageActionLabel.TabIndex = 0
        Me.ManageActionLabel.Text = StringTable.Text8836L36()
        '
        'QuickUpdateActionOption
        '
        Me.QuickUpdateActionOption.AutoSize = True
        Me.QuickUpdateActionOption.Checked = True
        Me.QuickUpdateActionOption.Location = New System.Drawing.Point(98, 3)
        Me.QuickUpdateActionOption.Name = StringTable.Text8204L46()
        Me.QuickUpdateActionOption.Size = New System.Drawing.Size(104, 17)
        Me.QuickUpdateActionOption.TabIndex = 1
        Me.QuickUpdateActionOption.TabStop = True
        Me.QuickUpdateActionOption.Tag = StringTable.Text7186L44()
        Me.QuickUpdateActionOption.Text = StringTable.Text6568L34()
        Me.QuickUpdateActionOption.UseVisualStyleBackColor = True
        '
        'QuickDeleteActionOption
        '
        Me.QuickDeleteActionOption.AutoSize = True
        Me.QuickDeleteActionOption.Location = New System.Drawing.Point(205, 3)
        Me.QuickDeleteActionOption.Name = StringTable.Text6060L46()
        Me.QuickDeleteActionOption.Size = New System.Drawing.Size(112, 17)
        Me.QuickDeleteActionOption.TabIndex = 2
        Me.QuickDeleteActionOption.Tag = StringTable.Text5170L44()
        Me.QuickDeleteActionOption.Text = StringTable.Text4636L38()
        Me.QuickDeleteActionOption.UseVisualStyleBackColor = True
        '
        'BatchActionPanel
        '
        Me.BatchActionPanel.Controls.Add(Me.BatchActionLabel)
        Me.BatchActionPanel.Controls.Add(Me.MixedActionOption)
        Me.BatchActionPanel.Controls.Add(Me.ImportActionOption)
        Me.BatchActionPanel.Controls.Add(Me.DeleteActionOption)
        Me.BatchActionPanel.Location = New System.Drawing.Point(48, 177)
        Me.BatchActionPanel.Name = StringTable.Text4182L32()
        Me.BatchActionPanel.Size = New System.Drawing.Size(461, 26)
        Me.BatchActionPanel.TabIndex = 6
        '
        'BatchActionLabel
        '
        Me.BatchActionLabel.AutoSize = True
        Me.BatchActionLabel.Location = New System.Drawing.Point(-3, 4)
        Me.BatchActionLabel.Name = StringTable.Text7040L12()
        Me.BatchActionLabel.Size = New System.Drawing.Size(95, 13)
        Me.BatchActionLabel.TabIndex = 0
        Me.BatchActionLabel.Text = StringTable.Text8836L36()
        '
        'MixedActionOption
        '
        Me.MixedActionOption.AutoSize = True
        Me.MixedActionOption.Location = New System.Drawing.Point(323, 4)
        Me.MixedActionOption.Name = StringTable.Text3648L34()
        Me.MixedActionOption.Size = New System.Drawing.Size(129, 17)
        Me.MixedActionOption.TabIndex = 3
        Me.MixedActionOption.Tag = StringTable.Text3078L32()
        Me.MixedActionOption.Text = StringTable.Text27012L46()
        Me.MixedActionOption.UseVisualStyleBackColor = True
        '
        'ImportActionOption
        '
        Me.ImportActionOption.AutoSize = True
        Me.ImportActionOption.Checked = True
        Me.ImportActionOption.Location = New System.Drawing.Point(98, 4)
        Me.ImportActionOption.Name = StringTable.Text18628L36()
        Me.ImportActionOption.Size = New System.Drawing.Size(101, 17)
        Me.ImportActionOption.TabIndex = 1
        Me.ImportActionOption.TabStop = True
        Me.ImportActionOption.Tag = StringTable.Text21780L34()
        Me.ImportActionOption.Text = StringTable.Text694L34()
        Me.ImportActionOption.UseVisualStyleBackColor = True
        '
        'DeleteActionOption
        '
        Me.DeleteActionOption.AutoSize = True
        Me.DeleteActionOption.Location = New System.Drawing.Point(205, 4)
        Me.DeleteActionOption.Name = StringTable.Text372L36()
        Me.DeleteActionOption.Size = New System.Drawing.Size(112, 17)
        Me.DeleteActionOption.TabIndex = 2
        Me.DeleteActionOption.Tag = StringTable.Text31436L34()
        Me.DeleteActionOption.Text = StringTable.Text4636L38()
        Me.DeleteActionOption.UseVisualStyleBackColor = True
        '
        'ApplyMetadataAdvancedLabel
        '
        Me.ApplyMetadataAdvancedLabel.AutoSize = True
        Me.ApplyMetadataAdvancedLabel.Font = New System.Drawing.Font(StringTable.Text30906L14(), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyMetadataAdvancedLabel.ForeColor = System.Drawing.Color.Crimson
        Me.ApplyMetadataAdvancedLabel.Location = New System.Drawing.Point(353, 111)
        Me.ApplyMetadataAdvancedLabel.Name = StringTable.Text22906L52()
        Me.ApplyMetadataAdvancedLabel.Size = New System.Drawing.Size(54, 16)
        Me.ApplyMetadataAdvancedLabel.TabIndex = 5
        Me.ApplyMetadataAdvancedLabel.Text = StringTable.Text6624L16()
        Me.ApplyMetadataAdvancedLabel.UseCompatibleTextRendering = True
        '
        'ApplyMetadataRadioButton
        '
        Me.ApplyMetadataRadioButton.AutoSize = True
        Me.ApplyMetadataRadioButton.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyMetadataRadioButton.Location = New System.Drawing.Point(6, 109)
        Me.ApplyMetadataRadioButton.Name = StringTable.Text18958L48()
        Me.ApplyMetadataRadioButton.Size = New System.Drawing.Size(350, 17)
        Me.ApplyMetadataRadioButton.TabIndex = 3
        Me.ApplyMetadataRadioButton.TabStop = True
        Me.ApplyMetadataRadioButton.Tag = StringTable.TASK_METADATA_APPLY()
        Me.ApplyMetadataRadioButton.Text = StringTable.Text13498L114()
        Me.ApplyMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'ApplyMetadataDescLabel
        '
        Me.ApplyMetadataDescLabel.Location = New System.Drawing.Point(22, 129)
        Me.ApplyMetadataDescLabel.Name = StringTable.Text16154L44()
        Me.ApplyMetadataDescLabel.Size = New System.Drawing.Size(491, 45)
        Me.ApplyMetadataDescLabel.TabIndex = 4
        Me.ApplyMetadataDescLabel.Text = resources.GetString(StringTable.Text25672L54())
        '
        'QuickApplyMetadataDescLabel
        '
        Me.QuickApplyMetadataDescLabel.Location = New System.Drawing.Point(23, 41)
        Me.QuickApplyMetadataDescLabel.Name = StringTable.Text16144L54()
        Me.QuickApplyMetadataDescLabel.Size = New System.Drawing.Size(475, 28)
        Me.QuickApplyMetadataDescLabel.TabIndex = 1
        Me.QuickApplyMetadataDescLabel.Text = StringTable.Text23172L238()
        '
        'QuickApplyMetadataRadioButton
        '
        Me.QuickApplyMetadataRadioButton.AutoSize = True
        Me.QuickApplyMetadataRadioButton.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuickApplyMetadataRadioButton.Location = New System.Drawing.Point(7, 21)
        Me.QuickApplyMetadataRadioButton.Name = StringTable.Text18948L58()
        Me.QuickApplyMetadataRadioButton.Size = New System.Drawing.Size(464, 17)
        Me.QuickApplyMetadataRadioButton.TabIndex = 0
        Me.QuickApplyMetadataRadioButton.TabStop = True
        Me.QuickApplyMetadataRadioButton.Tag = StringTable.TASK_METADATA_AMBIGUOUS_BATCH()
        Me.QuickApplyMetadataRadioButton.Text = StringTable.Text15772L156()
        Me.QuickApplyMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'LibraryMetadataGroup
        '
        Me.LibraryMetadataGroup.Controls.Add(Me.LibraryMetadataRadioButton)
        Me.LibraryMetadataGroup.Controls.Add(Me.AssignMetadataDescLabel)
        Me.LibraryMetadataGroup.Controls.Add(Me.BatchImportAdvancedLabel)
        Me.LibraryMetadataGroup.Controls.Add(Me.ImportFilesAndMetadataRadioButton)
        Me.LibraryMetadataGroup.Controls.Add(Me.ImportFilesAndMetadataDescLabel)
        Me.LibraryMetadataGroup.Controls.Add(Me.BatchImportRadioButton)
        Me.LibraryMetadataGroup.Controls.Add(Me.BatchImportDescLabel)
        Me.LibraryMetadataGroup.Location = New System.Drawing.Point(12, 17)
        Me.LibraryMetadataGroup.Name = StringTable.Text14490L18()
        Me.LibraryMetadataGroup.Size = New System.Drawing.Size(519, 236)
        Me.LibraryMetadataGroup.TabIndex = 0
        Me.LibraryMetadataGroup.TabStop = False
        Me.LibraryMetadataGroup.Text = StringTable.Text8384L40()
        '
        'LibraryMetadataRadioButton
        '
        Me.LibraryMetadataRadioButton.AutoSize = True
        Me.LibraryMetadataRadioButton.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryMetadataRadioButton.Location = New System.Drawing.Point(6, 166)
        Me.LibraryMetadataRadioButton.Name = StringTable.Text14630L52()
        Me.LibraryMetadataRadioButton.Size = New System.Drawing.Size(354, 17)
        Me.LibraryMetadataRadioButton.TabIndex = 5
        Me.LibraryMetadataRadioButton.TabStop = True
        Me.LibraryMetadataRadioButton.Tag = StringTable.TASK_METADATA_LIBRARY()
        Me.LibraryMetadataRadioButton.Text = StringTable.Text13682L112()
        Me.LibraryMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'AssignMetadataDescLabel
        '
        Me.AssignMetadataDescLabel.Location = New System.Drawing.Point(22, 186)
        Me.AssignMetadataDescLabel.Name = StringTable.Text11692L46()
        Me.AssignMetadataDescLabel.Size = New System.Drawing.Size(463, 46)
        Me.AssignMetadataDescLabel.TabIndex = 6
        Me.AssignMetadataDescLabel.Text = StringTable.Text10686L258()
        '
        'BatchImportAdvancedLabel
        '
        Me.BatchImportAdvancedLabel.AutoSize = True
        Me.BatchImportAdvancedLabel.Font = New System.Drawing.Font(StringTable.Text30906L14(), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BatchImportAdvancedLabel.ForeColor = System.Drawing.Color.Crimson
        Me.BatchImportAdvancedLabel.Location = New System.Drawing.Point(454, 90)
        Me.BatchImportAdvancedLabel.Name = StringTable.Text6602L48()
        Me.BatchImportAdvancedLabel.Size = New System.Drawing.Size(54, 16)
        Me.BatchImportAdvancedLabel.TabIndex = 3
        Me.BatchImportAdvancedLabel.Text = StringTable.Text6624L16()
        Me.BatchImportAdvancedLabel.UseCompatibleTextRendering = True
        '
        'ImportFilesAndMetadataRadioButton
        '
        Me.ImportFilesAndMetadataRadioButton.AutoSize = True
        Me.ImportFilesAndMetadataRadioButton.Checked = True
        Me.ImportFilesAndMetadataRadioButton.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportFilesAndMetadataRadioButton.Location = New System.Drawing.Point(6, 22)
        Me.ImportFilesAndMetadataRadioButton.Name = StringTable.Text30448L66()
        Me.ImportFilesAndMetadataRadioButton.Size = New System.Drawing.Size(445, 17)
        Me.ImportFilesAndMetadataRadioButton.TabIndex = 0
        Me.ImportFilesAndMetadataRadioButton.TabStop = True
        Me.ImportFilesAndMetadataRadioButton.Tag = StringTable.TASK_METADATA_EXCEPTION_BATCH()
        Me.ImportFilesAndMetadataRadioButton.Text = StringTable.Text11048L148()
        Me.ImportFilesAndMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'ImportFilesAndMetadataDescLabel
        '
        Me.ImportFilesAndMetadataDescLabel.Location = New System.Drawing.Point(22, 42)
        Me.ImportFilesAndMetadataDescLabel.Name = StringTable.Text2692L62()
        Me.ImportFilesAndMetadataDescLabel.Size = New System.Drawing.Size(484, 33)
        Me.ImportFilesAndMetadataDescLabel.TabIndex = 1
        Me.ImportFilesAndMetadataDescLabel.Text = StringTable.Text25096L376()
        '
        'BatchImportRadioButton
        '
        Me.BatchImportRadioButton.AutoSize = True
        Me.BatchImportRadioButton.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BatchImportRadioButton.Location = New System.Drawing.Point(6, 88)
        Me.BatchImportRadioButton.Name = StringTable.Text26804L44()
        Me.BatchImportRadioButton.Size = New System.Drawing.Size(452, 17)
        Me.BatchImportRadioButton.TabIndex = 2
        Me.BatchImportRadioButton.TabStop = True
        Me.BatchImportRadioButton.Tag = StringTable.TASK_METADATA_BATCH_IMPORT()
        Me.BatchImportRadioButton.Text = StringTable.Text8308L152()
        Me.BatchImportRadioButton.UseVisualStyleBackColor = True
        '
        'BatchImportDescLabel
        '
        Me.BatchImportDescLabel.Location = New System.Drawing.Point(22, 108)
        Me.BatchImportDescLabel.Name = StringTable.Text22542L40()
        Me.BatchImportDescLabel.Size = New System.Drawing.Size(463, 46)
        Me.BatchImportDescLabel.TabIndex = 4
        Me.BatchImportDescLabel.Text = resources.GetString(StringTable.Text22542L50())
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject(StringTable.Text21866L58()), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'MetadataTaskForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.ClientSize = New System.Drawing.Size(553, 561)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font(StringTable.Text14374L12(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.Text20768L26()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.Text20550L36()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.TaskOptionPanel.ResumeLayout(False)
        Me.ApplyMetadataGroup.ResumeLayout(False)
        Me.ApplyMetadataGroup.PerformLayout()
        Me.ManageActionPanel.ResumeLayout(False)
        Me.ManageActionPanel.PerformLayout()
        Me.BatchActionPanel.ResumeLayout(False)
        Me.BatchActionPanel.PerformLayout()
        Me.LibraryMetadataGroup.ResumeLayout(False)
        Me.LibraryMetadataGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents TaskOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents ImportFilesAndMetadataDescLabel As System.Windows.Forms.Label
    Friend WithEvents ImportFilesAndMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyMetadataDescLabel As System.Windows.Forms.Label
    Friend WithEvents ApplyMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BatchImportDescLabel As System.Windows.Forms.Label
    Friend WithEvents BatchImportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents QuickApplyMetadataDescLabel As System.Windows.Forms.Label
    Friend WithEvents QuickApplyMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyMetadataGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LibraryMetadataGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BatchImportAdvancedLabel As System.Windows.Forms.Label
    Friend WithEvents ApplyMetadataAdvancedLabel As System.Windows.Forms.Label
    Friend WithEvents ImportActionOption As System.Windows.Forms.RadioButton
    Friend WithEvents MixedActionOption As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteActionOption As System.Windows.Forms.RadioButton
    Friend WithEvents BatchActionLabel As System.Windows.Forms.Label
    Friend WithEvents ManageActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ManageActionLabel As System.Windows.Forms.Label
    Friend WithEvents QuickUpdateActionOption As System.Windows.Forms.RadioButton
    Friend WithEvents QuickDeleteActionOption As System.Windows.Forms.RadioButton
    Friend WithEvents BatchActionPanel As System.Windows.Forms.Panel
    Friend WithEvents LibraryMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AssignMetadataDescLabel As System.Windows.Forms.Label
End Class
End Namespace
