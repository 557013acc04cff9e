Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskActivityForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (Me.components Is Nothing) Then
            Me.components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskActivityForm))
        Me.ElapsedTimeValue = New System.Windows.Forms.Label()
        Me.ElapsedTimeLabel = New System.Windows.Forms.Label()
        Me.Separator = New System.Windows.Forms.GroupBox()
        Me.PreviousButton = New System.Windows.Forms.Button()
        Me.ActivityLogImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.StartTimeValue = New System.Windows.Forms.Label()
        Me.StartTimeLabel = New System.Windows.Forms.Label()
        Me.TaskNameValue = New System.Windows.Forms.Label()
        Me.TaskNameLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.TaskActivityPageContainer = New System.Windows.Forms.TabControl()
        Me.EndTimeValue = New System.Windows.Forms.Label()
        Me.EndTimeLabel = New System.Windows.Forms.Label()
        Me.MasterPanel = New System.Windows.Forms.Panel()
        Me.DestinationUserValue = New System.Windows.Forms.Label()
        Me.DestinationUserLabel = New System.Windows.Forms.Label()
        Me.SourceUserValue = New System.Windows.Forms.Label()
        Me.SourceUserLabel = New System.Windows.Forms.Label()
        Me.RemarksValue = New System.Windows.Forms.Label()
        Me.RemarksLabel = New System.Windows.Forms.Label()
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
        'ElapsedTimeValue
        '
        Me.ElapsedTimeValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ElapsedTimeValue.Location = New System.Drawing.Point(572, 48)
        Me.ElapsedTimeValue.Name = "txtElapsedTime"
        Me.ElapsedTimeValue.Size = New System.Drawing.Size(81, 16)
        Me.ElapsedTimeValue.TabIndex = 23
        '
        'ElapsedTimeLabel
        '
        Me.ElapsedTimeLabel.AutoSize = True
        Me.ElapsedTimeLabel.Location = New System.Drawing.Point(480, 48)
        Me.ElapsedTimeLabel.Name = "lblElapsedTime"
        Me.ElapsedTimeLabel.Size = New System.Drawing.Size(73, 13)
        Me.ElapsedTimeLabel.TabIndex = 22
        Me.ElapsedTimeLabel.Text = "Elapsed time:"
        '
        'Separator
        '
        Me.Separator.Dock = System.Windows.Forms.DockStyle.Top
        Me.Separator.Location = New System.Drawing.Point(0, 0)
        Me.Separator.Name = "Sep1"
        Me.Separator.Size = New System.Drawing.Size(888, 3)
        Me.Separator.TabIndex = 21
        Me.Separator.TabStop = False
        '
        'PreviousButton
        '
        Me.PreviousButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PreviousButton.ImageIndex = 3
        Me.PreviousButton.ImageList = Me.ActivityLogImageList
        Me.PreviousButton.Location = New System.Drawing.Point(858, 38)
        Me.PreviousButton.Name = "cmdPrevious"
        Me.PreviousButton.Size = New System.Drawing.Size(24, 24)
        Me.PreviousButton.TabIndex = 20
        Me.StandardToolTip.SetToolTip(Me.PreviousButton, "Load the previous activity log.(Alt+Left)")
        '
        'ActivityLogImageList
        '
        Me.ActivityLogImageList.ImageStream = CType(resources.GetObject("ActivityLogImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ActivityLogImageList.TransparentColor = System.Drawing.Color.White
        Me.ActivityLogImageList.Images.SetKeyName(0, "")
        Me.ActivityLogImageList.Images.SetKeyName(1, "")
        Me.ActivityLogImageList.Images.SetKeyName(2, "Next")
        Me.ActivityLogImageList.Images.SetKeyName(3, "Previous")
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(809, 631)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 6
        Me.CloseButton.Text = "Close"
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.ImageIndex = 2
        Me.NextButton.ImageList = Me.ActivityLogImageList
        Me.NextButton.Location = New System.Drawing.Point(858, 6)
        Me.NextButton.Name = "cmdNext"
        Me.NextButton.Size = New System.Drawing.Size(24, 24)
        Me.NextButton.TabIndex = 19
        Me.StandardToolTip.SetToolTip(Me.NextButton, "Load the next activity log.(Alt+Right)")
        '
        'StartTimeValue
        '
        Me.StartTimeValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StartTimeValue.Location = New System.Drawing.Point(79, 47)
        Me.StartTimeValue.Name = "txtStartTime"
        Me.StartTimeValue.Size = New System.Drawing.Size(165, 16)
        Me.StartTimeValue.TabIndex = 14
        '
        'StartTimeLabel
        '
        Me.StartTimeLabel.AutoSize = True
        Me.StartTimeLabel.Location = New System.Drawing.Point(4, 48)
        Me.StartTimeLabel.Name = "lblStartTime"
        Me.StartTimeLabel.Size = New System.Drawing.Size(60, 13)
        Me.StartTimeLabel.TabIndex = 13
        Me.StartTimeLabel.Text = "Start Time:"
        '
        'TaskNameValue
        '
        Me.TaskNameValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TaskNameValue.Location = New System.Drawing.Point(79, 8)
        Me.TaskNameValue.Name = "txtTaskName"
        Me.TaskNameValue.Size = New System.Drawing.Size(395, 16)
        Me.TaskNameValue.TabIndex = 12
        '
        'TaskNameLabel
        '
        Me.TaskNameLabel.AutoSize = True
        Me.TaskNameLabel.Location = New System.Drawing.Point(4, 8)
        Me.TaskNameLabel.Name = "lblTaskName"
        Me.TaskNameLabel.Size = New System.Drawing.Size(63, 13)
        Me.TaskNameLabel.TabIndex = 11
        Me.TaskNameLabel.Text = "Task Name:"
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.BannerPanel.Size = New System.Drawing.Size(892, 36)
        Me.BannerPanel.TabIndex = 4
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(5, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(882, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "label1"
        '
        'TaskActivityPageContainer
        '
        Me.TaskActivityPageContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskActivityPageContainer.Location = New System.Drawing.Point(4, 0)
        Me.TaskActivityPageContainer.Name = "TaskActivityPageContainer"
        Me.TaskActivityPageContainer.SelectedIndex = 0
        Me.TaskActivityPageContainer.ShowToolTips = True
        Me.TaskActivityPageContainer.Size = New System.Drawing.Size(880, 519)
        Me.TaskActivityPageContainer.TabIndex = 0
        '
        'EndTimeValue
        '
        Me.EndTimeValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EndTimeValue.Location = New System.Drawing.Point(309, 47)
        Me.EndTimeValue.Name = "txtEndTime"
        Me.EndTimeValue.Size = New System.Drawing.Size(165, 16)
        Me.EndTimeValue.TabIndex = 18
        '
        'EndTimeLabel
        '
        Me.EndTimeLabel.AutoSize = True
        Me.EndTimeLabel.Location = New System.Drawing.Point(250, 49)
        Me.EndTimeLabel.Name = "lblEndTime"
        Me.EndTimeLabel.Size = New System.Drawing.Size(54, 13)
        Me.EndTimeLabel.TabIndex = 17
        Me.EndTimeLabel.Text = "End Time:"
        '
        'MasterPanel
        '
        Me.MasterPanel.Controls.Add(Me.PreviousButton)
        Me.MasterPanel.Controls.Add(Me.NextButton)
        Me.MasterPanel.Controls.Add(Me.DestinationUserValue)
        Me.MasterPanel.Controls.Add(Me.DestinationUserLabel)
        Me.MasterPanel.Controls.Add(Me.SourceUserValue)
        Me.MasterPanel.Controls.Add(Me.SourceUserLabel)
        Me.MasterPanel.Controls.Add(Me.ElapsedTimeValue)
        Me.MasterPanel.Controls.Add(Me.ElapsedTimeLabel)
        Me.MasterPanel.Controls.Add(Me.Separator)
        Me.MasterPanel.Controls.Add(Me.EndTimeValue)
        Me.MasterPanel.Controls.Add(Me.EndTimeLabel)
        Me.MasterPanel.Controls.Add(Me.RemarksValue)
        Me.MasterPanel.Controls.Add(Me.RemarksLabel)
        Me.MasterPanel.Controls.Add(Me.StartTimeValue)
        Me.MasterPanel.Controls.Add(Me.StartTimeLabel)
        Me.MasterPanel.Controls.Add(Me.TaskNameValue)
        Me.MasterPanel.Controls.Add(Me.TaskNameLabel)
        Me.MasterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MasterPanel.Location = New System.Drawing.Point(2, 0)
        Me.MasterPanel.Name = "MasterPanel"
        Me.MasterPanel.Size = New System.Drawing.Size(888, 72)
        Me.MasterPanel.TabIndex = 1
        '
        'DestinationUserValue
        '
        Me.DestinationUserValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DestinationUserValue.Location = New System.Drawing.Point(572, 27)
        Me.DestinationUserValue.Name = "txtDestinationUser"
        Me.DestinationUserValue.Size = New System.Drawing.Size(280, 16)
        Me.DestinationUserValue.TabIndex = 27
        '
        'DestinationUserLabel
        '
        Me.DestinationUserLabel.AutoSize = True
        Me.DestinationUserLabel.Location = New System.Drawing.Point(480, 28)
        Me.DestinationUserLabel.Name = "lblDestinationUser"
        Me.DestinationUserLabel.Size = New System.Drawing.Size(90, 13)
        Me.DestinationUserLabel.TabIndex = 26
        Me.DestinationUserLabel.Text = "Target User:"
        '
        'SourceUserValue
        '
        Me.SourceUserValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SourceUserValue.Location = New System.Drawing.Point(572, 7)
        Me.SourceUserValue.Name = "txtSourceUser"
        Me.SourceUserValue.Size = New System.Drawing.Size(280, 16)
        Me.SourceUserValue.TabIndex = 25
        '
        'SourceUserLabel
        '
        Me.SourceUserLabel.AutoSize = True
        Me.SourceUserLabel.Location = New System.Drawing.Point(480, 7)
        Me.SourceUserLabel.Name = "lblSourceUser"
        Me.SourceUserLabel.Size = New System.Drawing.Size(69, 13)
        Me.SourceUserLabel.TabIndex = 24
        Me.SourceUserLabel.Text = "Source Account:"
        '
        'RemarksValue
        '
        Me.RemarksValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.RemarksValue.Location = New System.Drawing.Point(79, 28)
        Me.RemarksValue.Name = "txtRemarks"
        Me.RemarksValue.Size = New System.Drawing.Size(395, 15)
        Me.RemarksValue.TabIndex = 16
        '
        'RemarksLabel
        '
        Me.RemarksLabel.AutoSize = True
        Me.RemarksLabel.Location = New System.Drawing.Point(4, 28)
        Me.RemarksLabel.Name = "lblRemarks"
        Me.RemarksLabel.Size = New System.Drawing.Size(52, 13)
        Me.RemarksLabel.TabIndex = 15
        Me.RemarksLabel.Text = "Remarks:"
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.DetailPanel)
        Me.ContainerPanel.Controls.Add(Me.MasterPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 36)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ContainerPanel.Size = New System.Drawing.Size(892, 595)
        Me.ContainerPanel.TabIndex = 5
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.TaskActivityPageContainer)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(2, 72)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Padding = New System.Windows.Forms.Padding(4, 0, 4, 4)
        Me.DetailPanel.Size = New System.Drawing.Size(888, 523)
        Me.DetailPanel.TabIndex = 2
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveButton.Location = New System.Drawing.Point(8, 631)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(95, 23)
        Me.SaveButton.TabIndex = 8
        Me.SaveButton.Text = "Save as..."
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'ActivitySaveFileDialog
        '
        Me.ActivitySaveFileDialog.Filter = "Activity Log (*.pal)|*.pal"
        Me.ActivitySaveFileDialog.Title = "Save Activity Log To"
        '
        'OpenLogFolderButton
        '
        Me.OpenLogFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OpenLogFolderButton.Location = New System.Drawing.Point(109, 631)
        Me.OpenLogFolderButton.Name = "OpenLogFolderButton"
        Me.OpenLogFolderButton.Size = New System.Drawing.Size(116, 23)
        Me.OpenLogFolderButton.TabIndex = 10
        Me.OpenLogFolderButton.Text = "Open Log Folder"
        Me.OpenLogFolderButton.UseVisualStyleBackColor = True
        '
        'TaskActivityForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(892, 666)
        Me.Controls.Add(Me.OpenLogFolderButton)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(654, 443)
        Me.Name = "ExecutionConsoleWindow"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activity Log"
        Me.BannerPanel.ResumeLayout(False)
        Me.MasterPanel.ResumeLayout(False)
        Me.MasterPanel.PerformLayout()
        Me.ContainerPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ElapsedTimeValue As System.Windows.Forms.Label
    Friend WithEvents ElapsedTimeLabel As System.Windows.Forms.Label
    Friend WithEvents Separator As System.Windows.Forms.GroupBox
    Friend WithEvents PreviousButton As System.Windows.Forms.Button
    Friend WithEvents ActivityLogImageList As System.Windows.Forms.ImageList
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents StartTimeValue As System.Windows.Forms.Label
    Friend WithEvents StartTimeLabel As System.Windows.Forms.Label
    Friend WithEvents TaskNameValue As System.Windows.Forms.Label
    Friend WithEvents TaskNameLabel As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents TaskActivityPageContainer As System.Windows.Forms.TabControl
    Friend WithEvents EndTimeValue As System.Windows.Forms.Label
    Friend WithEvents EndTimeLabel As System.Windows.Forms.Label
    Friend WithEvents MasterPanel As System.Windows.Forms.Panel
    Friend WithEvents RemarksValue As System.Windows.Forms.Label
    Friend WithEvents RemarksLabel As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents StandardToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents ActivitySaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenLogFolderButton As System.Windows.Forms.Button
    Friend WithEvents SourceUserValue As System.Windows.Forms.Label
    Friend WithEvents SourceUserLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationUserValue As System.Windows.Forms.Label
    Friend WithEvents DestinationUserLabel As System.Windows.Forms.Label

End Class
End Namespace
