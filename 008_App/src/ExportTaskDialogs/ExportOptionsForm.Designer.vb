Imports App
Namespace Global.ExportTaskDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportOptionsForm))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.CancelActionButton = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.OkButton = New System.Windows.Forms.Button
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ActionSeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.TaskOptionPanel = New System.Windows.Forms.Panel
        Me.SearchDescriptionLabel = New System.Windows.Forms.Label
        Me.SearchExportRadioButton = New System.Windows.Forms.RadioButton
        Me.NavigatorSeparatorGroupBox = New System.Windows.Forms.GroupBox
        Me.BatchExportDescLabel = New System.Windows.Forms.Label
        Me.BatchExportRadioButton = New System.Windows.Forms.RadioButton
        Me.ExportFilesAndMetadataDescLabel = New System.Windows.Forms.Label
        Me.ExportFilesAndMetadataRadioButton = New System.Windows.Forms.RadioButton
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.TaskOptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Font = New System.Drawing.Font(a.v.в(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = a.v.xv()
        Me.BannerLabel.Size = New System.Drawing.Size(406, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = a.v.zl()
        '
        'CancelActionButton
        '
        Me.CancelActionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CancelActionButton.Location = New System.Drawing.Point(328, 3)
        Me.CancelActionButton.Name = a.v.zm()
        Me.CancelActionButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelActionButton.TabIndex = 3
        Me.CancelActionButton.Text = a.v.zn()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = a.v.xu()
        Me.BannerPanel.Size = New System.Drawing.Size(406, 31)
        Me.BannerPanel.TabIndex = 45
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OkButton.Location = New System.Drawing.Point(248, 3)
        Me.OkButton.Name = a.v.zo()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = a.v.zp()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionSeparatorGroupBox)
        Me.ActionPanel.Controls.Add(Me.CancelActionButton)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(5, 234)
        Me.ActionPanel.Name = a.v.zq()
        Me.ActionPanel.Size = New System.Drawing.Size(406, 29)
        Me.ActionPanel.TabIndex = 43
        '
        'ActionSeparatorGroupBox
        '
        Me.ActionSeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionSeparatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.ActionSeparatorGroupBox.Name = a.v.vj()
        Me.ActionSeparatorGroupBox.Size = New System.Drawing.Size(406, 3)
        Me.ActionSeparatorGroupBox.TabIndex = 4
        Me.ActionSeparatorGroupBox.TabStop = False
        Me.ActionSeparatorGroupBox.Visible = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskOptionPanel)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Controls.Add(Me.ActionPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = a.v.tw()
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(416, 268)
        Me.ContainerPanel.TabIndex = 1
        '
        'TaskOptionPanel
        '
        Me.TaskOptionPanel.Controls.Add(Me.SearchDescriptionLabel)
        Me.TaskOptionPanel.Controls.Add(Me.SearchExportRadioButton)
        Me.TaskOptionPanel.Controls.Add(Me.NavigatorSeparatorGroupBox)
        Me.TaskOptionPanel.Controls.Add(Me.BatchExportDescLabel)
        Me.TaskOptionPanel.Controls.Add(Me.BatchExportRadioButton)
        Me.TaskOptionPanel.Controls.Add(Me.ExportFilesAndMetadataDescLabel)
        Me.TaskOptionPanel.Controls.Add(Me.ExportFilesAndMetadataRadioButton)
        Me.TaskOptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskOptionPanel.Location = New System.Drawing.Point(5, 36)
        Me.TaskOptionPanel.Name = a.v.zr()
        Me.TaskOptionPanel.Size = New System.Drawing.Size(406, 198)
        Me.TaskOptionPanel.TabIndex = 46
        '
        'SearchDescriptionLabel
        '
        Me.SearchDescriptionLabel.Location = New System.Drawing.Point(19, 153)
        Me.SearchDescriptionLabel.Name = a.v.zs()
        Me.SearchDescriptionLabel.Size = New System.Drawing.Size(384, 42)
        Me.SearchDescriptionLabel.TabIndex = 6
        Me.SearchDescriptionLabel.Text = a.v.zt()
        '
        'SearchExportRadioButton
        '
        Me.SearchExportRadioButton.AutoSize = True
        Me.SearchExportRadioButton.Font = New System.Drawing.Font(a.v.в(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchExportRadioButton.Location = New System.Drawing.Point(3, 133)
        Me.SearchExportRadioButton.Name = a.v.zu()
        Me.SearchExportRadioButton.Size = New System.Drawing.Size(338, 17)
        Me.SearchExportRadioButton.TabIndex = 5
        Me.SearchExportRadioButton.TabStop = True
        Me.SearchExportRadioButton.Tag = a.v.zv()
        Me.SearchExportRadioButton.Text = a.v.zw()
        Me.SearchExportRadioButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeparatorGroupBox
        '
        Me.NavigatorSeparatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavigatorSeparatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.NavigatorSeparatorGroupBox.Name = a.v.zx()
        Me.NavigatorSeparatorGroupBox.Size = New System.Drawing.Size(406, 3)
        Me.NavigatorSeparatorGroupBox.TabIndex = 4
        Me.NavigatorSeparatorGroupBox.TabStop = False
        Me.NavigatorSeparatorGroupBox.Visible = False
        '
        'BatchExportDescLabel
        '
        Me.BatchExportDescLabel.Location = New System.Drawing.Point(19, 84)
        Me.BatchExportDescLabel.Name = a.v.zy()
        Me.BatchExportDescLabel.Size = New System.Drawing.Size(384, 46)
        Me.BatchExportDescLabel.TabIndex = 3
        Me.BatchExportDescLabel.Text = a.v.zz()
        '
        'BatchExportRadioButton
        '
        Me.BatchExportRadioButton.AutoSize = True
        Me.BatchExportRadioButton.Font = New System.Drawing.Font(a.v.в(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BatchExportRadioButton.Location = New System.Drawing.Point(3, 64)
        Me.BatchExportRadioButton.Name = a.v.aaa()
        Me.BatchExportRadioButton.Size = New System.Drawing.Size(362, 17)
        Me.BatchExportRadioButton.TabIndex = 2
        Me.BatchExportRadioButton.Tag = a.v.aab()
        Me.BatchExportRadioButton.Text = a.v.aac()
        Me.BatchExportRadioButton.UseVisualStyleBackColor = True
        '
        'ExportFilesAndMetadataDescLabel
        '
        Me.ExportFilesAndMetadataDescLabel.Location = New System.Drawing.Point(19, 29)
        Me.ExportFilesAndMetadataDescLabel.Name = a.v.aad()
        Me.ExportFilesAndMetadataDescLabel.Size = New System.Drawing.Size(384, 32)
        Me.ExportFilesAndMetadataDescLabel.TabIndex = 1
        Me.ExportFilesAndMetadataDescLabel.Text = a.v.aae()
        '
        'ExportFilesAndMetadataRadioButton
        '
        Me.ExportFilesAndMetadataRadioButton.AutoSize = True
        Me.ExportFilesAndMetadataRadioButton.Checked = True
        Me.ExportFilesAndMetadataRadioButton.Font = New System.Drawing.Font(a.v.в(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportFilesAndMetadataRadioButton.Location = New System.Drawing.Point(3, 9)
        Me.ExportFilesAndMetadataRadioButton.Name = a.v.aaf()
        Me.ExportFilesAndMetadataRadioButton.Size = New System.Drawing.Size(341, 17)
        Me.ExportFilesAndMetadataRadioButton.TabIndex = 0
        Me.ExportFilesAndMetadataRadioButton.TabStop = True
        Me.ExportFilesAndMetadataRadioButton.Tag = a.v.aag()
        Me.ExportFilesAndMetadataRadioButton.Text = a.v.aah()
        Me.ExportFilesAndMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject(a.v.aai()), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TaskTypeImageList.Images.SetKeyName(0, "")
        Me.TaskTypeImageList.Images.SetKeyName(1, "")
        '
        'ExportOptionsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelActionButton
        Me.ClientSize = New System.Drawing.Size(416, 268)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font(a.v.в(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = a.v.aaj()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = a.v.aak()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.TaskOptionPanel.ResumeLayout(False)
        Me.TaskOptionPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents CancelActionButton As System.Windows.Forms.Button
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTypeImageList As System.Windows.Forms.ImageList
    Friend WithEvents TaskOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportFilesAndMetadataDescLabel As System.Windows.Forms.Label
    Friend WithEvents ExportFilesAndMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BatchExportDescLabel As System.Windows.Forms.Label
    Friend WithEvents BatchExportRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents ActionSeparatorGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents NavigatorSeparatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SearchDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SearchExportRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
