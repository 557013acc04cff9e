Imports System.Windows.Forms
Imports Tasks

Namespace ActivityLogViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OneDriveOptionsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OneDriveOptionsDialog))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerPicture = New System.Windows.Forms.PictureBox
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.TaskOptionPanel = New System.Windows.Forms.Panel
        Me.OptionGroupBox = New System.Windows.Forms.GroupBox
        Me.HeadingLabel = New System.Windows.Forms.Label
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.OneDriveBatchButton = New System.Windows.Forms.Button
        Me.SubtitleLabel = New System.Windows.Forms.Label
        Me.OneDriveExplorerButton = New System.Windows.Forms.Button
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font(Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(3, 4)
        Me.BannerLabel.Name = Resources2.aly()
        Me.BannerLabel.Size = New System.Drawing.Size(535, 32)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Resources2.aon()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.BannerPicture)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = Resources2.alx()
        Me.BannerPanel.Size = New System.Drawing.Size(613, 50)
        Me.BannerPanel.TabIndex = 45
        '
        'BannerPicture
        '
        Me.BannerPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BannerPicture.Image = Global.My.Resources.Resources.OneDrive2
        Me.BannerPicture.Location = New System.Drawing.Point(564, 1)
        Me.BannerPicture.Name = Resources2.aoo()
        Me.BannerPicture.Size = New System.Drawing.Size(48, 48)
        Me.BannerPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.BannerPicture.TabIndex = 5
        Me.BannerPicture.TabStop = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = Resources2.aiq()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(623, 270)
        Me.ContainerPanel.TabIndex = 0
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.OptionGroupBox)
        Me.TaskOptionPanel.Controls.Add(Me.HeadingLabel)
        Me.TaskOptionPanel.Controls.Add(Me.DescriptionLabel)
        Me.TaskOptionPanel.Controls.Add(Me.OneDriveBatchButton)
        Me.TaskOptionPanel.Controls.Add(Me.SubtitleLabel)
        Me.TaskOptionPanel.Controls.Add(Me.OneDriveExplorerButton)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 55)
        Me.TaskOptionPanel.Name = Resources2.aop()
        Me.TaskOptionPanel.Size = New System.Drawing.Size(613, 210)
        Me.TaskOptionPanel.TabIndex = 0
        '
        'OptionGroupBox
        '
        Me.OptionGroupBox.Location = New System.Drawing.Point(343, 14)
        Me.OptionGroupBox.Name = Resources2.ann()
        Me.OptionGroupBox.Size = New System.Drawing.Size(270, 2)
        Me.OptionGroupBox.TabIndex = 35
        Me.OptionGroupBox.TabStop = False
        '
        'HeadingLabel
        '
        Me.HeadingLabel.AutoSize = True
        Me.HeadingLabel.Font = New System.Drawing.Font(Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(3, 7)
        Me.HeadingLabel.Name = Resources2.aoq()
        Me.HeadingLabel.Size = New System.Drawing.Size(342, 13)
        Me.HeadingLabel.TabIndex = 34
        Me.HeadingLabel.Text = Resources2.aor()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(88, 139)
        Me.DescriptionLabel.Name = Resources2.anv()
        Me.DescriptionLabel.Size = New System.Drawing.Size(514, 34)
        Me.DescriptionLabel.TabIndex = 33
        Me.DescriptionLabel.Text = resources.GetString(Resources2.anw())
        '
        'OneDriveBatchButton
        '
        Me.OneDriveBatchButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OneDriveBatchButton.Image = Global.My.Resources.Resources.plain
        Me.OneDriveBatchButton.Location = New System.Drawing.Point(7, 120)
        Me.OneDriveBatchButton.Name = Resources2.aos()
        Me.OneDriveBatchButton.Size = New System.Drawing.Size(75, 82)
        Me.OneDriveBatchButton.TabIndex = 1
        Me.OneDriveBatchButton.Text = Resources2.aot()
        Me.OneDriveBatchButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.OneDriveBatchButton.UseVisualStyleBackColor = True
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.Location = New System.Drawing.Point(88, 55)
        Me.SubtitleLabel.Name = Resources2.ant()
        Me.SubtitleLabel.Size = New System.Drawing.Size(514, 30)
        Me.SubtitleLabel.TabIndex = 31
        Me.SubtitleLabel.Text = Resources2.aou()
        '
        'OneDriveExplorerButton
        '
        Me.OneDriveExplorerButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OneDriveExplorerButton.Image = Global.My.Resources.Resources.Lib2
        Me.OneDriveExplorerButton.Location = New System.Drawing.Point(7, 32)
        Me.OneDriveExplorerButton.Name = Resources2.aov()
        Me.OneDriveExplorerButton.Size = New System.Drawing.Size(75, 82)
        Me.OneDriveExplorerButton.TabIndex = 0
        Me.OneDriveExplorerButton.Text = Resources2.aow()
        Me.OneDriveExplorerButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.OneDriveExplorerButton.UseVisualStyleBackColor = True
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject(Resources2.aox()), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'OneDriveOptionsDialog
        '
        Me.AcceptButton = Me.OneDriveExplorerButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 270)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font(Resources2.ajn(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Resources2.aoy()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Resources2.aoz()
        Me.BannerPanel.ResumeLayout(False)
        Me.BannerPanel.PerformLayout()
        CType(Me.BannerPicture, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents OptionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents OneDriveBatchButton As System.Windows.Forms.Button
    Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
    Friend WithEvents OneDriveExplorerButton As System.Windows.Forms.Button
    Friend WithEvents BannerPicture As System.Windows.Forms.PictureBox
End Class
End Namespace
