Imports System.ComponentModel
Imports App.Strings

Namespace ItemImport
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class TaskActivityForm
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
        Private components As IContainer

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskActivityForm))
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
			Me.txtDestinationUser = New System.Windows.Forms.Label()
			Me.lblDestinationUser = New System.Windows.Forms.Label()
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
			Me.txtElapsedTime.Location = New System.Drawing.Point(568, 25)
			Me.txtElapsedTime.Name = StringTable.TxtElapsedTimeName()
			Me.txtElapsedTime.Size = New System.Drawing.Size(280, 16)
			Me.txtElapsedTime.TabIndex = 23
			'
			'lblElapsedTime
			'
			Me.lblElapsedTime.AutoSize = True
			Me.lblElapsedTime.Location = New System.Drawing.Point(476, 28)
			Me.lblElapsedTime.Name = StringTable.LblElapsedTimeName()
			Me.lblElapsedTime.Size = New System.Drawing.Size(73, 13)
			Me.lblElapsedTime.TabIndex = 22
			Me.lblElapsedTime.Text = StringTable.LblElapsedTimeText()
			'
			'Sep1
			'
			Me.Sep1.Dock = System.Windows.Forms.DockStyle.Top
			Me.Sep1.Location = New System.Drawing.Point(0, 0)
			Me.Sep1.Name = StringTable.DecodeAt123896Len8()
			Me.Sep1.Size = New System.Drawing.Size(888, 3)
			Me.Sep1.TabIndex = 21
			Me.Sep1.TabStop = False
			'
			'cmdPrevious
			'
			Me.cmdPrevious.ImageIndex = 3
			Me.cmdPrevious.ImageList = Me.ActivityLogImageList
			Me.cmdPrevious.Location = New System.Drawing.Point(858, 38)
			Me.cmdPrevious.Name = StringTable.CmdPreviousName()
			Me.cmdPrevious.Size = New System.Drawing.Size(24, 24)
			Me.cmdPrevious.TabIndex = 20
			Me.StandardToolTip.SetToolTip(Me.cmdPrevious, StringTable.CmdPreviousToolTip())
			'
			'ActivityLogImageList
			'
			Me.ActivityLogImageList.ImageStream = CType(resources.GetObject(StringTable.ActivityLogImageListStreamKey()), System.Windows.Forms.ImageListStreamer)
			Me.ActivityLogImageList.TransparentColor = System.Drawing.Color.White
			Me.ActivityLogImageList.Images.SetKeyName(0, "")
			Me.ActivityLogImageList.Images.SetKeyName(1, "")
			Me.ActivityLogImageList.Images.SetKeyName(2, StringTable.DecodeAt122396Len22())
			Me.ActivityLogImageList.Images.SetKeyName(3, StringTable.DecodeAt122062Len26())
			'
			'cmdClose
			'
			Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
			Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
			Me.cmdClose.Location = New System.Drawing.Point(809, 631)
			Me.cmdClose.Name = StringTable.CmdCloseName()
			Me.cmdClose.Size = New System.Drawing.Size(75, 23)
			Me.cmdClose.TabIndex = 6
			Me.cmdClose.Text = StringTable.DecodeAt15574Len12()
			'
			'cmdNext
			'
			Me.cmdNext.ImageIndex = 2
			Me.cmdNext.ImageList = Me.ActivityLogImageList
			Me.cmdNext.Location = New System.Drawing.Point(858, 6)
			Me.cmdNext.Name = StringTable.CmdNextName()
			Me.cmdNext.Size = New System.Drawing.Size(24, 24)
			Me.cmdNext.TabIndex = 19
			Me.StandardToolTip.SetToolTip(Me.cmdNext, StringTable.CmdNextToolTip())
			'
			'txtStartTime
			'
			Me.txtStartTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.txtStartTime.Location = New System.Drawing.Point(79, 28)
			Me.txtStartTime.Name = StringTable.TxtStartTimeName()
			Me.txtStartTime.Size = New System.Drawing.Size(165, 16)
			Me.txtStartTime.TabIndex = 14
			'
			'lblStartTime
			'
			Me.lblStartTime.AutoSize = True
			Me.lblStartTime.Location = New System.Drawing.Point(4, 28)
			Me.lblStartTime.Name = StringTable.LblStartTimeName()
			Me.lblStartTime.Size = New System.Drawing.Size(60, 13)
			Me.lblStartTime.TabIndex = 13
			Me.lblStartTime.Text = StringTable.LblStartTimeText()
			'
			'txtTaskName
			'
			Me.txtTaskName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.txtTaskName.Location = New System.Drawing.Point(79, 8)
			Me.txtTaskName.Name = StringTable.TxtTaskNameName()
			Me.txtTaskName.Size = New System.Drawing.Size(395, 16)
			Me.txtTaskName.TabIndex = 12
			'
			'lblTaskName
			'
			Me.lblTaskName.AutoSize = True
			Me.lblTaskName.Location = New System.Drawing.Point(4, 8)
			Me.lblTaskName.Name = StringTable.LblTaskNameName()
			Me.lblTaskName.Size = New System.Drawing.Size(63, 13)
			Me.lblTaskName.TabIndex = 11
			Me.lblTaskName.Text = StringTable.LblTaskNameText()
			'
			'BannerPanel
			'
			Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
			Me.BannerPanel.Controls.Add(Me.BannerLabel)
			Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
			Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
			Me.BannerPanel.Name = StringTable.DecodeAt118934Len22()
			Me.BannerPanel.Padding = New System.Windows.Forms.Padding(5)
			Me.BannerPanel.Size = New System.Drawing.Size(892, 36)
			Me.BannerPanel.TabIndex = 4
			'
			'BannerLabel
			'
			Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
			Me.BannerLabel.Location = New System.Drawing.Point(5, 5)
			Me.BannerLabel.Name = StringTable.DecodeAt21650Len22()
			Me.BannerLabel.Size = New System.Drawing.Size(882, 26)
			Me.BannerLabel.TabIndex = 0
			Me.BannerLabel.Text = StringTable.BannerLabelText()
			'
			'TaskActivityPageContainer
			'
			Me.TaskActivityPageContainer.Dock = System.Windows.Forms.DockStyle.Fill
			Me.TaskActivityPageContainer.Location = New System.Drawing.Point(4, 0)
			Me.TaskActivityPageContainer.Name = StringTable.TaskActivityPageContainerName()
			Me.TaskActivityPageContainer.SelectedIndex = 0
			Me.TaskActivityPageContainer.ShowToolTips = True
			Me.TaskActivityPageContainer.Size = New System.Drawing.Size(880, 519)
			Me.TaskActivityPageContainer.TabIndex = 0
			'
			'txtEndTime
			'
			Me.txtEndTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.txtEndTime.Location = New System.Drawing.Point(309, 25)
			Me.txtEndTime.Name = StringTable.TxtEndTimeName()
			Me.txtEndTime.Size = New System.Drawing.Size(165, 16)
			Me.txtEndTime.TabIndex = 18
			'
			'lblEndTime
			'
			Me.lblEndTime.AutoSize = True
			Me.lblEndTime.Location = New System.Drawing.Point(249, 28)
			Me.lblEndTime.Name = StringTable.LblEndTimeName()
			Me.lblEndTime.Size = New System.Drawing.Size(54, 13)
			Me.lblEndTime.TabIndex = 17
			Me.lblEndTime.Text = StringTable.LblEndTimeText()
			'
			'MasterPanel
			'
			Me.MasterPanel.Controls.Add(Me.txtDestinationUser)
			Me.MasterPanel.Controls.Add(Me.lblDestinationUser)
			Me.MasterPanel.Controls.Add(Me.txtElapsedTime)
			Me.MasterPanel.Controls.Add(Me.lblElapsedTime)
			Me.MasterPanel.Controls.Add(Me.Sep1)
			Me.MasterPanel.Controls.Add(Me.cmdPrevious)
			Me.MasterPanel.Controls.Add(Me.cmdNext)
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
			Me.MasterPanel.Name = StringTable.MasterPanelName()
			Me.MasterPanel.Size = New System.Drawing.Size(888, 72)
			Me.MasterPanel.TabIndex = 1
			'
			'txtDestinationUser
			'
			Me.txtDestinationUser.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.txtDestinationUser.Location = New System.Drawing.Point(568, 6)
			Me.txtDestinationUser.Name = StringTable.TxtDestinationUserName()
			Me.txtDestinationUser.Size = New System.Drawing.Size(280, 16)
			Me.txtDestinationUser.TabIndex = 29
			'
			'lblDestinationUser
			'
			Me.lblDestinationUser.AutoSize = True
			Me.lblDestinationUser.Location = New System.Drawing.Point(476, 6)
			Me.lblDestinationUser.Name = StringTable.LblDestinationUserName()
			Me.lblDestinationUser.Size = New System.Drawing.Size(69, 13)
			Me.lblDestinationUser.TabIndex = 28
			Me.lblDestinationUser.Text = StringTable.LblDestinationUserText()
			'
			'txtRemarks
			'
			Me.txtRemarks.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.txtRemarks.Location = New System.Drawing.Point(79, 49)
			Me.txtRemarks.Name = StringTable.TxtRemarksName()
			Me.txtRemarks.Size = New System.Drawing.Size(769, 16)
			Me.txtRemarks.TabIndex = 16
			'
			'lblRemarks
			'
			Me.lblRemarks.AutoSize = True
			Me.lblRemarks.Location = New System.Drawing.Point(4, 49)
			Me.lblRemarks.Name = StringTable.LblRemarksName()
			Me.lblRemarks.Size = New System.Drawing.Size(52, 13)
			Me.lblRemarks.TabIndex = 15
			Me.lblRemarks.Text = StringTable.LblRemarksText()
			'
			'ContainerPanel
			'
			Me.ContainerPanel.Controls.Add(Me.DetailPanel)
			Me.ContainerPanel.Controls.Add(Me.MasterPanel)
			Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
			Me.ContainerPanel.Location = New System.Drawing.Point(0, 36)
			Me.ContainerPanel.Name = StringTable.DecodeAt109512Len28()
			Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
			Me.ContainerPanel.Size = New System.Drawing.Size(892, 595)
			Me.ContainerPanel.TabIndex = 5
			'
			'DetailPanel
			'
			Me.DetailPanel.Controls.Add(Me.TaskActivityPageContainer)
			Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
			Me.DetailPanel.Location = New System.Drawing.Point(2, 72)
			Me.DetailPanel.Name = StringTable.DetailPanelName()
			Me.DetailPanel.Padding = New System.Windows.Forms.Padding(4, 0, 4, 4)
			Me.DetailPanel.Size = New System.Drawing.Size(888, 523)
			Me.DetailPanel.TabIndex = 2
			'
			'SaveButton
			'
			Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.SaveButton.Location = New System.Drawing.Point(8, 631)
			Me.SaveButton.Name = StringTable.DecodeAt108636Len20()
			Me.SaveButton.Size = New System.Drawing.Size(95, 23)
			Me.SaveButton.TabIndex = 8
			Me.SaveButton.Text = StringTable.SaveButtonText()
			Me.SaveButton.UseVisualStyleBackColor = True
			'
			'ActivitySaveFileDialog
			'
			Me.ActivitySaveFileDialog.Filter = StringTable.ActivitySaveFileFilter()
			Me.ActivitySaveFileDialog.Title = StringTable.ActivitySaveFileTitle()
			'
			'OpenLogFolderButton
			'
			Me.OpenLogFolderButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.OpenLogFolderButton.Location = New System.Drawing.Point(109, 631)
			Me.OpenLogFolderButton.Name = StringTable.OpenLogFolderButtonName()
			Me.OpenLogFolderButton.Size = New System.Drawing.Size(108, 23)
			Me.OpenLogFolderButton.TabIndex = 9
			Me.OpenLogFolderButton.Text = StringTable.OpenLogFolderButtonText()
			Me.OpenLogFolderButton.UseVisualStyleBackColor = True
			'
			'TaskActivityForm
			'
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.CancelButton = Me.cmdClose
			Me.ClientSize = New System.Drawing.Size(892, 666)
			Me.Controls.Add(Me.OpenLogFolderButton)
			Me.Controls.Add(Me.SaveButton)
			Me.Controls.Add(Me.cmdClose)
			Me.Controls.Add(Me.ContainerPanel)
			Me.Controls.Add(Me.BannerPanel)
			Me.Font = New System.Drawing.Font(StringTable.GetTableText416(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Icon = CType(resources.GetObject(StringTable.FormIconKey()), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.MinimumSize = New System.Drawing.Size(654, 443)
			Me.Name = StringTable.ActivityFormName()
			Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
			Me.ShowInTaskbar = False
			Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = StringTable.GetTableText001()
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
		Friend WithEvents txtDestinationUser As System.Windows.Forms.Label
		Friend WithEvents lblDestinationUser As System.Windows.Forms.Label
	End Class
End Namespace
