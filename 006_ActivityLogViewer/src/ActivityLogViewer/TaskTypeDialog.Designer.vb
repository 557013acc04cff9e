Namespace ActivityLogViewer
Partial Class TaskTypeDialog
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskTypeDialog))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.AdvancedModeIcon = New System.Windows.Forms.PictureBox
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.TaskOptionPanel = New System.Windows.Forms.Panel
        Me.EditDescriptionLabel = New System.Windows.Forms.Label
        Me.EditButton = New System.Windows.Forms.Button
        Me.CreateDescriptionLabel = New System.Windows.Forms.Label
        Me.CreateButton = New System.Windows.Forms.Button
        Me.CreateOptionsGroup = New System.Windows.Forms.GroupBox
        Me.CreateOptionsHeaderLabel = New System.Windows.Forms.Label
        Me.EditOptionsGroup = New System.Windows.Forms.GroupBox
        Me.EditOptionsHeaderLabel = New System.Windows.Forms.Label
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        CType(Me.AdvancedModeIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font(Tasks.Resources2.FontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(1, 8)
        Me.BannerLabel.Name = Tasks.Resources2.BannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(564, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = resources.GetString(Tasks.Resources2.BannerLabelTextKey())
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.AdvancedModeIcon)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = Tasks.Resources2.BannerPanelName()
        Me.BannerPanel.Size = New System.Drawing.Size(621, 49)
        Me.BannerPanel.TabIndex = 45
        '
        'AdvancedModeIcon
        '
        Me.AdvancedModeIcon.Image = Global.My.Resources.Resources.AdvancedMode
        Me.AdvancedModeIcon.Location = New System.Drawing.Point(571, 0)
        Me.AdvancedModeIcon.Name = Tasks.Resources2.AdvancedModeIconName()
        Me.AdvancedModeIcon.Size = New System.Drawing.Size(48, 48)
        Me.AdvancedModeIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.AdvancedModeIcon.TabIndex = 6
        Me.AdvancedModeIcon.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = Tasks.Resources2.ContainerPanelName()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(631, 300)
        Me.ContainerPanel.TabIndex = 0
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.EditDescriptionLabel)
        Me.TaskOptionPanel.Controls.Add(Me.EditButton)
        Me.TaskOptionPanel.Controls.Add(Me.CreateDescriptionLabel)
        Me.TaskOptionPanel.Controls.Add(Me.CreateButton)
        Me.TaskOptionPanel.Controls.Add(Me.CreateOptionsGroup)
        Me.TaskOptionPanel.Controls.Add(Me.CreateOptionsHeaderLabel)
        Me.TaskOptionPanel.Controls.Add(Me.EditOptionsGroup)
        Me.TaskOptionPanel.Controls.Add(Me.EditOptionsHeaderLabel)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 54)
        Me.TaskOptionPanel.Name = Tasks.Resources2.TaskOptionPanelName()
        Me.TaskOptionPanel.Size = New System.Drawing.Size(621, 241)
        Me.TaskOptionPanel.TabIndex = 0
        '
        'EditDescriptionLabel
        '
        Me.EditDescriptionLabel.Location = New System.Drawing.Point(92, 62)
        Me.EditDescriptionLabel.Name = Tasks.Resources2.EditDescriptionLabelName()
        Me.EditDescriptionLabel.Size = New System.Drawing.Size(514, 30)
        Me.EditDescriptionLabel.TabIndex = 35
        Me.EditDescriptionLabel.Text = Tasks.Resources2.EditDescriptionText()
        '
        'EditButton
        '
        Me.EditButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.EditButton.Image = Global.My.Resources.Resources.actionseditpage
        Me.EditButton.Location = New System.Drawing.Point(11, 35)
        Me.EditButton.Name = Tasks.Resources2.EditButtonName()
        Me.EditButton.Size = New System.Drawing.Size(75, 82)
        Me.EditButton.TabIndex = 0
        Me.EditButton.Text = Tasks.Resources2.EditButtonText()
        Me.EditButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'CreateDescriptionLabel
        '
        Me.CreateDescriptionLabel.Location = New System.Drawing.Point(92, 171)
        Me.CreateDescriptionLabel.Name = Tasks.Resources2.CreateDescriptionLabelName()
        Me.CreateDescriptionLabel.Size = New System.Drawing.Size(514, 27)
        Me.CreateDescriptionLabel.TabIndex = 33
        Me.CreateDescriptionLabel.Text = Tasks.Resources2.CreateDescriptionText()
        '
        'CreateButton
        '
        Me.CreateButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CreateButton.Image = Global.My.Resources.Resources.actionscreate
        Me.CreateButton.Location = New System.Drawing.Point(11, 146)
        Me.CreateButton.Name = Tasks.Resources2.CreateButtonName()
        Me.CreateButton.Size = New System.Drawing.Size(75, 82)
        Me.CreateButton.TabIndex = 2
        Me.CreateButton.Text = Tasks.Resources2.CreateButtonText()
        Me.CreateButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.CreateButton.UseVisualStyleBackColor = True
        '
        'CreateOptionsGroup
        '
        Me.CreateOptionsGroup.Location = New System.Drawing.Point(350, 136)
        Me.CreateOptionsGroup.Name = Tasks.Resources2.CreateOptionsGroupName()
        Me.CreateOptionsGroup.Size = New System.Drawing.Size(390, 2)
        Me.CreateOptionsGroup.TabIndex = 31
        Me.CreateOptionsGroup.TabStop = False
        '
        'CreateOptionsHeaderLabel
        '
        Me.CreateOptionsHeaderLabel.AutoSize = True
        Me.CreateOptionsHeaderLabel.Font = New System.Drawing.Font(Tasks.Resources2.FontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CreateOptionsHeaderLabel.Location = New System.Drawing.Point(8, 125)
        Me.CreateOptionsHeaderLabel.Name = Tasks.Resources2.CreateOptionsHeaderLabelName()
        Me.CreateOptionsHeaderLabel.Size = New System.Drawing.Size(332, 13)
        Me.CreateOptionsHeaderLabel.TabIndex = 30
        Me.CreateOptionsHeaderLabel.Text = Tasks.Resources2.CreateOptionsHeaderText()
        '
        'EditOptionsGroup
        '
        Me.EditOptionsGroup.Location = New System.Drawing.Point(459, 17)
        Me.EditOptionsGroup.Name = Tasks.Resources2.EditOptionsGroupName()
        Me.EditOptionsGroup.Size = New System.Drawing.Size(160, 2)
        Me.EditOptionsGroup.TabIndex = 29
        Me.EditOptionsGroup.TabStop = False
        '
        'EditOptionsHeaderLabel
        '
        Me.EditOptionsHeaderLabel.AutoSize = True
        Me.EditOptionsHeaderLabel.Font = New System.Drawing.Font(Tasks.Resources2.FontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EditOptionsHeaderLabel.Location = New System.Drawing.Point(7, 9)
        Me.EditOptionsHeaderLabel.Name = Tasks.Resources2.EditOptionsHeaderLabelName()
        Me.EditOptionsHeaderLabel.Size = New System.Drawing.Size(446, 13)
        Me.EditOptionsHeaderLabel.TabIndex = 28
        Me.EditOptionsHeaderLabel.Text = Tasks.Resources2.EditOptionsHeaderText()
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject(Tasks.Resources2.TaskTypeImageListStreamKey()), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'TaskTypeDialog
        '
        Me.AcceptButton = Me.EditButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(631, 300)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font(Tasks.Resources2.FontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Tasks.Resources2.TaskTypeDialogName()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Tasks.Resources2.TaskTypeDialogTitle()
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.AdvancedModeIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContainerPanel.ResumeLayout(False)
        Me.TaskOptionPanel.ResumeLayout(False)
        Me.TaskOptionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents TaskOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents CreateDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents CreateButton As System.Windows.Forms.Button
    Friend WithEvents CreateOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CreateOptionsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents EditOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents EditOptionsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents EditDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents AdvancedModeIcon As System.Windows.Forms.PictureBox
End Class
End Namespace
