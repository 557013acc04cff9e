Namespace ActivityLogViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModeSelectionForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModeSelectionForm))
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerPictureBox = New System.Windows.Forms.PictureBox()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.TaskOptionPanel = New System.Windows.Forms.Panel()
        Me.MetadataModeDescription = New System.Windows.Forms.Label()
        Me.MetadataModeButton = New System.Windows.Forms.Button()
        Me.MetadataDivider = New System.Windows.Forms.GroupBox()
        Me.MetadataHeading = New System.Windows.Forms.Label()
        Me.ExplorerDivider = New System.Windows.Forms.GroupBox()
        Me.ExplorerHeading = New System.Windows.Forms.Label()
        Me.BatchModeDescription = New System.Windows.Forms.Label()
        Me.BatchModeButton = New System.Windows.Forms.Button()
        Me.ExplorerModeDescription = New System.Windows.Forms.Label()
        Me.ExplorerModeButton = New System.Windows.Forms.Button()
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        CType(Me.BannerPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerLabel.Font = New System.Drawing.Font(Global.Tasks.Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(3, 4)
        Me.BannerLabel.Name = Global.Tasks.Resources2.aly()
        Me.BannerLabel.Size = New System.Drawing.Size(568, 47)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = resources.GetString(Global.Tasks.Resources2.ape())
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.BannerPictureBox)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = Global.Tasks.Resources2.alx()
        Me.BannerPanel.Size = New System.Drawing.Size(621, 47)
        Me.BannerPanel.TabIndex = 45
        '
        'BannerPictureBox
        '
        Me.BannerPictureBox.Image = CType(resources.GetObject(Global.Tasks.Resources2.Ο()), System.Drawing.Image)
        Me.BannerPictureBox.Location = New System.Drawing.Point(574, 0)
        Me.BannerPictureBox.Name = Global.Tasks.Resources2.aoo()
        Me.BannerPictureBox.Size = New System.Drawing.Size(46, 46)
        Me.BannerPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.BannerPictureBox.TabIndex = 4
        Me.BannerPictureBox.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = Global.Tasks.Resources2.aiq()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(631, 408)
        Me.ContainerPanel.TabIndex = 0
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.MetadataModeDescription)
        Me.TaskOptionPanel.Controls.Add(Me.MetadataModeButton)
        Me.TaskOptionPanel.Controls.Add(Me.MetadataDivider)
        Me.TaskOptionPanel.Controls.Add(Me.MetadataHeading)
        Me.TaskOptionPanel.Controls.Add(Me.ExplorerDivider)
        Me.TaskOptionPanel.Controls.Add(Me.ExplorerHeading)
        Me.TaskOptionPanel.Controls.Add(Me.BatchModeDescription)
        Me.TaskOptionPanel.Controls.Add(Me.BatchModeButton)
        Me.TaskOptionPanel.Controls.Add(Me.ExplorerModeDescription)
        Me.TaskOptionPanel.Controls.Add(Me.ExplorerModeButton)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 52)
        Me.TaskOptionPanel.Name = Global.Tasks.Resources2.aop()
        Me.TaskOptionPanel.Size = New System.Drawing.Size(621, 351)
        Me.TaskOptionPanel.TabIndex = 0
        '
        'MetadataModeDescription
        '
        Me.MetadataModeDescription.Location = New System.Drawing.Point(88, 272)
        Me.MetadataModeDescription.Name = Global.Tasks.Resources2.api()
        Me.MetadataModeDescription.Size = New System.Drawing.Size(514, 47)
        Me.MetadataModeDescription.TabIndex = 33
        Me.MetadataModeDescription.Text = Global.Tasks.Resources2.aqe()
        '
        'MetadataModeButton
        '
        Me.MetadataModeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.MetadataModeButton.Image = Global.My.Resources.Resources.Image_4Untitled
        Me.MetadataModeButton.Location = New System.Drawing.Point(7, 252)
        Me.MetadataModeButton.Name = Global.Tasks.Resources2.aqf()
        Me.MetadataModeButton.Size = New System.Drawing.Size(75, 82)
        Me.MetadataModeButton.TabIndex = 2
        Me.MetadataModeButton.Text = Global.Tasks.Resources2.aot()
        Me.MetadataModeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.MetadataModeButton.UseVisualStyleBackColor = True
        '
        'MetadataDivider
        '
        Me.MetadataDivider.Location = New System.Drawing.Point(346, 233)
        Me.MetadataDivider.Name = Global.Tasks.Resources2.apm()
        Me.MetadataDivider.Size = New System.Drawing.Size(270, 2)
        Me.MetadataDivider.TabIndex = 31
        Me.MetadataDivider.TabStop = False
        '
        'MetadataHeading
        '
        Me.MetadataHeading.AutoSize = True
        Me.MetadataHeading.Font = New System.Drawing.Font(Global.Tasks.Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetadataHeading.Location = New System.Drawing.Point(4, 226)
        Me.MetadataHeading.Name = Global.Tasks.Resources2.apn()
        Me.MetadataHeading.Size = New System.Drawing.Size(336, 13)
        Me.MetadataHeading.TabIndex = 30
        Me.MetadataHeading.Text = Global.Tasks.Resources2.aqg()
        '
        'ExplorerDivider
        '
        Me.ExplorerDivider.Location = New System.Drawing.Point(343, 16)
        Me.ExplorerDivider.Name = Global.Tasks.Resources2.ann()
        Me.ExplorerDivider.Size = New System.Drawing.Size(270, 2)
        Me.ExplorerDivider.TabIndex = 29
        Me.ExplorerDivider.TabStop = False
        '
        'ExplorerHeading
        '
        Me.ExplorerHeading.AutoSize = True
        Me.ExplorerHeading.Font = New System.Drawing.Font(Global.Tasks.Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExplorerHeading.Location = New System.Drawing.Point(3, 9)
        Me.ExplorerHeading.Name = Global.Tasks.Resources2.aoq()
        Me.ExplorerHeading.Size = New System.Drawing.Size(333, 13)
        Me.ExplorerHeading.TabIndex = 28
        Me.ExplorerHeading.Text = Global.Tasks.Resources2.aqh()
        '
        'BatchModeDescription
        '
        Me.BatchModeDescription.Location = New System.Drawing.Point(88, 141)
        Me.BatchModeDescription.Name = Global.Tasks.Resources2.anv()
        Me.BatchModeDescription.Size = New System.Drawing.Size(514, 34)
        Me.BatchModeDescription.TabIndex = 27
        Me.BatchModeDescription.Text = resources.GetString(Global.Tasks.Resources2.anw())
        '
        'BatchModeButton
        '
        Me.BatchModeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BatchModeButton.Image = Global.My.Resources.Resources.Image_3Untitled
        Me.BatchModeButton.Location = New System.Drawing.Point(7, 122)
        Me.BatchModeButton.Name = Global.Tasks.Resources2.aqi()
        Me.BatchModeButton.Size = New System.Drawing.Size(75, 82)
        Me.BatchModeButton.TabIndex = 1
        Me.BatchModeButton.Text = Global.Tasks.Resources2.aqj()
        Me.BatchModeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.BatchModeButton.UseVisualStyleBackColor = True
        '
        'ExplorerModeDescription
        '
        Me.ExplorerModeDescription.Location = New System.Drawing.Point(88, 57)
        Me.ExplorerModeDescription.Name = Global.Tasks.Resources2.ant()
        Me.ExplorerModeDescription.Size = New System.Drawing.Size(514, 30)
        Me.ExplorerModeDescription.TabIndex = 25
        Me.ExplorerModeDescription.Text = Global.Tasks.Resources2.aqk()
        '
        'ExplorerModeButton
        '
        Me.ExplorerModeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ExplorerModeButton.Image = Global.My.Resources.Resources.Lib1
        Me.ExplorerModeButton.Location = New System.Drawing.Point(7, 34)
        Me.ExplorerModeButton.Name = Global.Tasks.Resources2.aql()
        Me.ExplorerModeButton.Size = New System.Drawing.Size(75, 82)
        Me.ExplorerModeButton.TabIndex = 0
        Me.ExplorerModeButton.Text = Global.Tasks.Resources2.aow()
        Me.ExplorerModeButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ExplorerModeButton.UseVisualStyleBackColor = True
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject(Global.Tasks.Resources2.aox()), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'ModeSelectionForm
        '
        Me.AcceptButton = Me.ExplorerModeButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(631, 408)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font(Global.Tasks.Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.Tasks.Resources2.aqm()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.Tasks.Resources2.aqn()
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.BannerPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents ExplorerModeButton As System.Windows.Forms.Button
    Friend WithEvents MetadataModeDescription As System.Windows.Forms.Label
    Friend WithEvents MetadataModeButton As System.Windows.Forms.Button
    Friend WithEvents MetadataDivider As System.Windows.Forms.GroupBox
    Friend WithEvents MetadataHeading As System.Windows.Forms.Label
    Friend WithEvents ExplorerDivider As System.Windows.Forms.GroupBox
    Friend WithEvents ExplorerHeading As System.Windows.Forms.Label
    Friend WithEvents BatchModeDescription As System.Windows.Forms.Label
    Friend WithEvents BatchModeButton As System.Windows.Forms.Button
    Friend WithEvents ExplorerModeDescription As System.Windows.Forms.Label
    Friend WithEvents BannerPictureBox As System.Windows.Forms.PictureBox
End Class
End Namespace
