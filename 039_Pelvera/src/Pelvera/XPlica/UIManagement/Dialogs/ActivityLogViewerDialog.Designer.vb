Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityLogViewerDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivityLogViewerDialog))
        Me.txtElapsedTime = New System.Windows.Forms.Label()
        Me.lblElapsedTime = New System.Windows.Forms.Label()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.ActivityLogImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.txtStartTime = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.txtTaskName = New System.Windows.Forms.Label()
        Me.lblTaskName = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.TaskActivityPageContainer = New System.Windows.Forms.TabControl()
        Me.txtEndTime = New System.Windows.Forms.Label()
        Me.lblEndTime = New System.Windows.Forms.Label()
        Me.MasterPanel = New System.Windows.Forms.Panel()
        Me.txtRemarks = New System.Windows.Forms.Label()
        Me.lblRemarks = New System.Windows.Forms.Label()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.StandardToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.ActivitySaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.OpenLogFolderButton = New System.Windows.Forms.Button()
        Me.BannerPanel.SuspendLayout()
        Me.MasterPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtElapsedTime
        '
        Me.txtElapsedTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtElapsedTime.Location = New System.Drawing.Point(667, 56)
        Me.txtElapsedTime.Name = "txtElapsedTime"
        Me.txtElapsedTime.Size = New System.Drawing.Size(94, 19)
        Me.txtElapsedTime.TabIndex = 23
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.Location = New System.Drawing.Point(560, 56)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(80, 15)
        Me.lblElapsedTime.TabIndex = 22
        Me.lblElapsedTime.Text = "Elapsed Time:"
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sep1.Location = New System.Drawing.Point(0, 0)
        Me.Sep1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Sep1.Size = New System.Drawing.Size(1037, 4)
        Me.Sep1.TabIndex = 21
        Me.Sep1.TabStop = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrevious.ImageIndex = 3
        Me.cmdPrevious.ImageList = Me.ActivityLogImageList
        Me.cmdPrevious.Location = New System.Drawing.Point(1002, 44)
        Me.cmdPrevious.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(28, 27)
        Me.cmdPrevious.TabIndex = 20
        Me.StandardToolTip.SetToolTip(Me.cmdPrevious, "Moves History to Previous Task")
        '
        'ActivityLogImageList
        '
        Me.ActivityLogImageList.ImageStream = CType(resources.GetObject("ActivityLogImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ActivityLogImageList.TransparentColor = System.Drawing.Color.White
        Me.ActivityLogImageList.Images.SetKeyName(0, "")
        Me.ActivityLogImageList.Images.SetKeyName(1, "")
        Me.ActivityLogImageList.Images.SetKeyName(2, "JobServerNext.bmp")
        Me.ActivityLogImageList.Images.SetKeyName(3, "JobServerPrev.bmp")
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(945, 628)
        Me.cmdClose.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(87, 26)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        '
        'cmdNext
        '
        Me.cmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext.ImageIndex = 2
        Me.cmdNext.ImageList = Me.ActivityLogImageList
        Me.cmdNext.Location = New System.Drawing.Point(1002, 7)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(28, 27)
        Me.cmdNext.TabIndex = 19
        Me.StandardToolTip.SetToolTip(Me.cmdNext, "Moves next to Previous Task")
        '
        'txtStartTime
        '
        Me.txtStartTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtStartTime.Location = New System.Drawing.Point(92, 54)
        Me.txtStartTime.Name = "txtStartTime"
        Me.txtStartTime.Size = New System.Drawing.Size(192, 19)
        Me.txtStartTime.TabIndex = 14
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(5, 56)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(64, 15)
        Me.lblStartTime.TabIndex = 13
        Me.lblStartTime.Text = "Start Time:"
        '
        'txtTaskName
        '
        Me.txtTaskName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTaskName.Location = New System.Drawing.Point(92, 9)
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(887, 19)
        Me.txtTaskName.TabIndex = 12
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Location = New System.Drawing.Point(5, 9)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(69, 15)
        Me.lblTaskName.TabIndex = 11
        Me.lblTaskName.Text = "Task Name:"
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Padding = New System.Windows.Forms.Padding(6)
        Me.BannerPanel.Size = New System.Drawing.Size(1041, 41)
        Me.BannerPanel.TabIndex = 4
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(1029, 29)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Process Status Description"
        '
        'TaskActivityPageContainer
        '
        Me.TaskActivityPageContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskActivityPageContainer.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaskActivityPageContainer.Location = New System.Drawing.Point(5, 0)
        Me.TaskActivityPageContainer.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TaskActivityPageContainer.Name = "TaskActivityPageContainer"
        Me.TaskActivityPageContainer.SelectedIndex = 0
        Me.TaskActivityPageContainer.ShowToolTips = True
        Me.TaskActivityPageContainer.Size = New System.Drawing.Size(1027, 492)
        Me.TaskActivityPageContainer.TabIndex = 0
        '
        'txtEndTime
        '
        Me.txtEndTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtEndTime.Location = New System.Drawing.Point(360, 54)
        Me.txtEndTime.Name = "txtEndTime"
        Me.txtEndTime.Size = New System.Drawing.Size(192, 19)
        Me.txtEndTime.TabIndex = 18
        '
        'lblEndTime
        '
        Me.lblEndTime.AutoSize = True
        Me.lblEndTime.Location = New System.Drawing.Point(292, 56)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(60, 15)
        Me.lblEndTime.TabIndex = 17
        Me.lblEndTime.Text = "End Time:"
        '
        'MasterPanel
        '
        Me.MasterPanel.Controls.Add(Me.cmdPrevious)
        Me.MasterPanel.Controls.Add(Me.cmdNext)
        Me.MasterPanel.Controls.Add(Me.txtElapsedTime)
        Me.MasterPanel.Controls.Add(Me.lblElapsedTime)
        Me.MasterPanel.Controls.Add(Me.Sep1)
        Me.MasterPanel.Controls.Add(Me.txtEndTime)
        Me.MasterPanel.Controls.Add(Me.lblEndTime)
        Me.MasterPanel.Controls.Add(Me.txtRemarks)
        Me.MasterPanel.Controls.Add(Me.lblRemarks)
        Me.MasterPanel.Controls.Add(Me.txtStartTime)
        Me.MasterPanel.Controls.Add(Me.lblStartTime)
        Me.MasterPanel.Controls.Add(Me.txtTaskName)
        Me.MasterPanel.Controls.Add(Me.lblTaskName)
        Me.MasterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MasterPanel.Location = New System.Drawing.Point(2, 0)
        Me.MasterPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MasterPanel.Name = "MasterPanel"
        Me.MasterPanel.Size = New System.Drawing.Size(1037, 83)
        Me.MasterPanel.TabIndex = 1
        '
        'txtRemarks
        '
        Me.txtRemarks.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtRemarks.Location = New System.Drawing.Point(92, 33)
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(887, 18)
        Me.txtRemarks.TabIndex = 16
        '
        'lblRemarks
        '
        Me.lblRemarks.AutoSize = True
        Me.lblRemarks.Location = New System.Drawing.Point(5, 33)
        Me.lblRemarks.Name = "lblRemarks"
        Me.lblRemarks.Size = New System.Drawing.Size(55, 15)
        Me.lblRemarks.TabIndex = 15
        Me.lblRemarks.Text = "Remarks:"
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.DetailPanel)
        Me.ContainerPanel.Controls.Add(Me.MasterPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 41)
        Me.ContainerPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ContainerPanel.Size = New System.Drawing.Size(1041, 579)
        Me.ContainerPanel.TabIndex = 5
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.TaskActivityPageContainer)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(2, 83)
        Me.DetailPanel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Padding = New System.Windows.Forms.Padding(5, 0, 5, 4)
        Me.DetailPanel.Size = New System.Drawing.Size(1037, 496)
        Me.DetailPanel.TabIndex = 2
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveButton.Location = New System.Drawing.Point(151, 628)
        Me.SaveButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(111, 26)
        Me.SaveButton.TabIndex = 8
        Me.SaveButton.Text = "Save Activities"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'ActivitySaveFileDialog
        '
        Me.ActivitySaveFileDialog.Filter = "XML Files (*.xml)|*.xml"
        Me.ActivitySaveFileDialog.Title = "Save Activity History"
        '
        'OpenLogFolderButton
        '
        Me.OpenLogFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OpenLogFolderButton.Location = New System.Drawing.Point(10, 628)
        Me.OpenLogFolderButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OpenLogFolderButton.Name = "OpenLogFolderButton"
        Me.OpenLogFolderButton.Size = New System.Drawing.Size(135, 26)
        Me.OpenLogFolderButton.TabIndex = 10
        Me.OpenLogFolderButton.Text = "Open Log Folder"
        Me.OpenLogFolderButton.UseVisualStyleBackColor = True
        '
        'ActivityLogViewerDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(1041, 661)
        Me.Controls.Add(Me.OpenLogFolderButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(760, 505)
        Me.Name = "ActivityLogViewerDialog"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 41)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task Activty Log Viewer"
        Me.BannerPanel.ResumeLayout(False)
        Me.MasterPanel.ResumeLayout(False)
        Me.MasterPanel.PerformLayout()
        Me.ContainerPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtElapsedTime As System.Windows.Forms.Label
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label
    Friend WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents ActivityLogImageList As System.Windows.Forms.ImageList
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents txtStartTime As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents TaskActivityPageContainer As System.Windows.Forms.TabControl
    Friend WithEvents txtEndTime As System.Windows.Forms.Label
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents MasterPanel As System.Windows.Forms.Panel
    Friend WithEvents txtRemarks As System.Windows.Forms.Label
    Friend WithEvents lblRemarks As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents StandardToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents ActivitySaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenLogFolderButton As System.Windows.Forms.Button
End Class
End Namespace
