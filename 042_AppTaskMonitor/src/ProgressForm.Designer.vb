<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressForm))
        Me.ElapsedTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MainPanel = New System.Windows.Forms.Panel
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.BulkRtxPanel = New System.Windows.Forms.Panel
        Me.BulkDestinationText = New System.Windows.Forms.RichTextBox
        Me.DetailTextBox = New System.Windows.Forms.RichTextBox
        Me.BulkSourceCaption = New System.Windows.Forms.Label
        Me.BulkSourceText = New System.Windows.Forms.RichTextBox
        Me.BulkDestinationCaption = New System.Windows.Forms.Label
        Me.BulkActionText = New System.Windows.Forms.RichTextBox
        Me.BulkActionCaption = New System.Windows.Forms.Label
        Me.ProcessPanel = New System.Windows.Forms.Panel
        Me.ProcessPercentageLabel = New System.Windows.Forms.Label
        Me.DestinationCaptionLabel = New System.Windows.Forms.Label
        Me.SourceCaptionLabel = New System.Windows.Forms.Label
        Me.DestinationProcessLabel = New System.Windows.Forms.Label
        Me.SourceProcessLabel = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ActionNameLabel = New System.Windows.Forms.Label
        Me.ActionLabel = New System.Windows.Forms.Label
        Me.ExportProgressBar = New System.Windows.Forms.ProgressBar
        Me.OverallProgressPanel = New System.Windows.Forms.Panel
        Me.ShowDetailsButton = New System.Windows.Forms.Button
        Me.EndTaskButton = New System.Windows.Forms.Button
        Me.ElapsedTimeLabel = New System.Windows.Forms.Label
        Me.TimeLabel = New System.Windows.Forms.Label
        Me.OverallProgressBar = New System.Windows.Forms.ProgressBar
        Me.OverallProgressCaption = New System.Windows.Forms.Label
        Me.StartTimeLabel = New System.Windows.Forms.Label
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.ElapsedTimeValueLabel = New System.Windows.Forms.Label
        Me.ItemsProcessedLabel = New System.Windows.Forms.Label
        Me.SizeProcessedLabel = New System.Windows.Forms.Label
        Me.TotalItemsMigratedLabel = New System.Windows.Forms.Label
        Me.ItemsProcessedCaption = New System.Windows.Forms.Label
        Me.ItemsCaption = New System.Windows.Forms.Label
        Me.SizeCaption = New System.Windows.Forms.Label
        Me.RateCaption = New System.Windows.Forms.Label
        Me.TotalItemsToProcessLabel = New System.Windows.Forms.Label
        Me.TotalSizeCaption = New System.Windows.Forms.Label
        Me.MainPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.BulkRtxPanel.SuspendLayout()
        Me.ProcessPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.OverallProgressPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ElapsedTimer
        '
        Me.ElapsedTimer.Enabled = True
        Me.ElapsedTimer.Interval = 1000
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ContainerPanel)
        Me.MainPanel.Controls.Add(Me.OverallProgressPanel)
        Me.MainPanel.Controls.Add(Me.StartTimeLabel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainPanel.Location = New System.Drawing.Point(5, 0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(519, 255)
        Me.MainPanel.TabIndex = 0
        '
        'ContainerPanel
        '
        Me.ContainerPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ContainerPanel.Controls.Add(Me.BulkRtxPanel)
        Me.ContainerPanel.Controls.Add(Me.ProcessPanel)
        Me.ContainerPanel.Controls.Add(Me.ActionPanel)
        Me.ContainerPanel.Controls.Add(Me.ExportProgressBar)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 18)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(519, 173)
        Me.ContainerPanel.TabIndex = 15
        '
        'BulkRtxPanel
        '
        Me.BulkRtxPanel.Controls.Add(Me.BulkDestinationText)
        Me.BulkRtxPanel.Controls.Add(Me.DetailTextBox)
        Me.BulkRtxPanel.Controls.Add(Me.BulkSourceCaption)
        Me.BulkRtxPanel.Controls.Add(Me.BulkSourceText)
        Me.BulkRtxPanel.Controls.Add(Me.BulkDestinationCaption)
        Me.BulkRtxPanel.Controls.Add(Me.BulkActionText)
        Me.BulkRtxPanel.Controls.Add(Me.BulkActionCaption)
        Me.BulkRtxPanel.Location = New System.Drawing.Point(3, 3)
        Me.BulkRtxPanel.Name = "bulkRtxPanel"
        Me.BulkRtxPanel.Size = New System.Drawing.Size(513, 144)
        Me.BulkRtxPanel.TabIndex = 19
        '
        'BulkDestinationText
        '
        Me.BulkDestinationText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BulkDestinationText.DetectUrls = False
        Me.BulkDestinationText.Location = New System.Drawing.Point(80, 19)
        Me.BulkDestinationText.Name = "lblBulkDest"
        Me.BulkDestinationText.ReadOnly = True
        Me.BulkDestinationText.Size = New System.Drawing.Size(427, 16)
        Me.BulkDestinationText.TabIndex = 25
        Me.BulkDestinationText.Text = ""
        '
        'DetailTextBox
        '
        Me.DetailTextBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DetailTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailTextBox.DetectUrls = False
        Me.DetailTextBox.Location = New System.Drawing.Point(2, 36)
        Me.DetailTextBox.Name = "rTextBox"
        Me.DetailTextBox.ReadOnly = True
        Me.DetailTextBox.Size = New System.Drawing.Size(509, 106)
        Me.DetailTextBox.TabIndex = 13
        Me.DetailTextBox.Text = ""
        '
        'BulkSourceCaption
        '
        Me.BulkSourceCaption.AutoSize = True
        Me.BulkSourceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BulkSourceCaption.Location = New System.Drawing.Point(104, 104)
        Me.BulkSourceCaption.Name = "Label6"
        Me.BulkSourceCaption.Size = New System.Drawing.Size(46, 13)
        Me.BulkSourceCaption.TabIndex = 22
        Me.BulkSourceCaption.Text = "Action:"
        '
        'BulkSourceText
        '
        Me.BulkSourceText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BulkSourceText.DetectUrls = False
        Me.BulkSourceText.Location = New System.Drawing.Point(80, 0)
        Me.BulkSourceText.Name = "lblBulkSource"
        Me.BulkSourceText.ReadOnly = True
        Me.BulkSourceText.Size = New System.Drawing.Size(428, 16)
        Me.BulkSourceText.TabIndex = 24
        Me.BulkSourceText.Text = ""
        '
        'BulkDestinationCaption
        '
        Me.BulkDestinationCaption.AutoSize = True
        Me.BulkDestinationCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BulkDestinationCaption.Location = New System.Drawing.Point(0, 0)
        Me.BulkDestinationCaption.Name = "Label5"
        Me.BulkDestinationCaption.Size = New System.Drawing.Size(49, 13)
        Me.BulkDestinationCaption.TabIndex = 21
        Me.BulkDestinationCaption.Text = "Source:"
        '
        'BulkActionText
        '
        Me.BulkActionText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.BulkActionText.DetectUrls = False
        Me.BulkActionText.Location = New System.Drawing.Point(83, 103)
        Me.BulkActionText.Name = "lblBulkAction"
        Me.BulkActionText.ReadOnly = True
        Me.BulkActionText.Size = New System.Drawing.Size(15, 14)
        Me.BulkActionText.TabIndex = 23
        Me.BulkActionText.Text = ""
        '
        'BulkActionCaption
        '
        Me.BulkActionCaption.AutoSize = True
        Me.BulkActionCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BulkActionCaption.Location = New System.Drawing.Point(-1, 19)
        Me.BulkActionCaption.Name = "Label4"
        Me.BulkActionCaption.Size = New System.Drawing.Size(75, 13)
        Me.BulkActionCaption.TabIndex = 20
        Me.BulkActionCaption.Text = "Destination:"
        '
        'ProcessPanel
        '
        Me.ProcessPanel.Controls.Add(Me.ProcessPercentageLabel)
        Me.ProcessPanel.Controls.Add(Me.DestinationCaptionLabel)
        Me.ProcessPanel.Controls.Add(Me.SourceCaptionLabel)
        Me.ProcessPanel.Controls.Add(Me.DestinationProcessLabel)
        Me.ProcessPanel.Controls.Add(Me.SourceProcessLabel)
        Me.ProcessPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcessPanel.Location = New System.Drawing.Point(5, 24)
        Me.ProcessPanel.Name = "SourceDestinationPanale"
        Me.ProcessPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ProcessPanel.Size = New System.Drawing.Size(507, 127)
        Me.ProcessPanel.TabIndex = 6
        '
        'ProcessPercentageLabel
        '
        Me.ProcessPercentageLabel.AutoSize = True
        Me.ProcessPercentageLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessPercentageLabel.Location = New System.Drawing.Point(470, 86)
        Me.ProcessPercentageLabel.Name = "lblProcessPercentage"
        Me.ProcessPercentageLabel.Size = New System.Drawing.Size(22, 13)
        Me.ProcessPercentageLabel.TabIndex = 4
        Me.ProcessPercentageLabel.Text = "0%"
        '
        'DestinationCaptionLabel
        '
        Me.DestinationCaptionLabel.AutoSize = True
        Me.DestinationCaptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationCaptionLabel.Location = New System.Drawing.Point(0, 56)
        Me.DestinationCaptionLabel.Name = "Label2"
        Me.DestinationCaptionLabel.Size = New System.Drawing.Size(75, 13)
        Me.DestinationCaptionLabel.TabIndex = 3
        Me.DestinationCaptionLabel.Text = "Destination:"
        '
        'SourceCaptionLabel
        '
        Me.SourceCaptionLabel.AutoSize = True
        Me.SourceCaptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceCaptionLabel.Location = New System.Drawing.Point(0, 6)
        Me.SourceCaptionLabel.Name = "Label1"
        Me.SourceCaptionLabel.Size = New System.Drawing.Size(49, 13)
        Me.SourceCaptionLabel.TabIndex = 2
        Me.SourceCaptionLabel.Text = "Source:"
        '
        'DestinationProcessLabel
        '
        Me.DestinationProcessLabel.Location = New System.Drawing.Point(84, 56)
        Me.DestinationProcessLabel.Name = "lblDestinationProcess"
        Me.DestinationProcessLabel.Size = New System.Drawing.Size(404, 59)
        Me.DestinationProcessLabel.TabIndex = 1
        '
        'SourceProcessLabel
        '
        Me.SourceProcessLabel.Location = New System.Drawing.Point(84, 6)
        Me.SourceProcessLabel.Name = "lblSourceProcess"
        Me.SourceProcessLabel.Size = New System.Drawing.Size(396, 47)
        Me.SourceProcessLabel.TabIndex = 0
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionNameLabel)
        Me.ActionPanel.Controls.Add(Me.ActionLabel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(5, 5)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(507, 19)
        Me.ActionPanel.TabIndex = 9
        '
        'ActionNameLabel
        '
        Me.ActionNameLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActionNameLabel.Location = New System.Drawing.Point(84, 0)
        Me.ActionNameLabel.Name = "lblActionName"
        Me.ActionNameLabel.Size = New System.Drawing.Size(423, 19)
        Me.ActionNameLabel.TabIndex = 10
        Me.ActionNameLabel.Text = "ActionName"
        '
        'ActionLabel
        '
        Me.ActionLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ActionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(0, 0)
        Me.ActionLabel.Name = "lblActionLabel"
        Me.ActionLabel.Size = New System.Drawing.Size(84, 19)
        Me.ActionLabel.TabIndex = 9
        Me.ActionLabel.Text = "Action:"
        '
        'ExportProgressBar
        '
        Me.ExportProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExportProgressBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportProgressBar.Location = New System.Drawing.Point(5, 151)
        Me.ExportProgressBar.Name = "ExportProgress"
        Me.ExportProgressBar.Size = New System.Drawing.Size(507, 15)
        Me.ExportProgressBar.TabIndex = 7
        '
        'OverallProgressPanel
        '
        Me.OverallProgressPanel.Controls.Add(Me.ShowDetailsButton)
        Me.OverallProgressPanel.Controls.Add(Me.EndTaskButton)
        Me.OverallProgressPanel.Controls.Add(Me.ElapsedTimeLabel)
        Me.OverallProgressPanel.Controls.Add(Me.TimeLabel)
        Me.OverallProgressPanel.Controls.Add(Me.OverallProgressBar)
        Me.OverallProgressPanel.Controls.Add(Me.OverallProgressCaption)
        Me.OverallProgressPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OverallProgressPanel.Location = New System.Drawing.Point(0, 191)
        Me.OverallProgressPanel.Name = "OverallProgressPanel"
        Me.OverallProgressPanel.Size = New System.Drawing.Size(519, 64)
        Me.OverallProgressPanel.TabIndex = 14
        '
        'ShowDetailsButton
        '
        Me.ShowDetailsButton.Location = New System.Drawing.Point(2, 37)
        Me.ShowDetailsButton.Name = "btnShowDetails"
        Me.ShowDetailsButton.Size = New System.Drawing.Size(84, 23)
        Me.ShowDetailsButton.TabIndex = 19
        Me.ShowDetailsButton.Text = "Show Details"
        Me.ShowDetailsButton.UseVisualStyleBackColor = True
        '
        'EndTaskButton
        '
        Me.EndTaskButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.EndTaskButton.Enabled = False
        Me.EndTaskButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EndTaskButton.Location = New System.Drawing.Point(435, 37)
        Me.EndTaskButton.Name = "cmdEndTask"
        Me.EndTaskButton.Size = New System.Drawing.Size(84, 23)
        Me.EndTaskButton.TabIndex = 0
        Me.EndTaskButton.Text = "&Cancel"
        '
        'ElapsedTimeLabel
        '
        Me.ElapsedTimeLabel.AutoSize = True
        Me.ElapsedTimeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElapsedTimeLabel.Location = New System.Drawing.Point(3, 39)
        Me.ElapsedTimeLabel.Name = "ElapsedTimeLabel"
        Me.ElapsedTimeLabel.Size = New System.Drawing.Size(84, 13)
        Me.ElapsedTimeLabel.TabIndex = 18
        Me.ElapsedTimeLabel.Text = "Elapsed time:"
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLabel.Location = New System.Drawing.Point(90, 39)
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.Size = New System.Drawing.Size(67, 13)
        Me.TimeLabel.TabIndex = 17
        Me.TimeLabel.Text = "00:00:00:00"
        '
        'OverallProgressBar
        '
        Me.OverallProgressBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverallProgressBar.Location = New System.Drawing.Point(0, 19)
        Me.OverallProgressBar.Name = "OverallProgress"
        Me.OverallProgressBar.Size = New System.Drawing.Size(519, 15)
        Me.OverallProgressBar.TabIndex = 5
        '
        'OverallProgressCaption
        '
        Me.OverallProgressCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverallProgressCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OverallProgressCaption.Location = New System.Drawing.Point(0, 0)
        Me.OverallProgressCaption.Name = "Label3"
        Me.OverallProgressCaption.Size = New System.Drawing.Size(519, 19)
        Me.OverallProgressCaption.TabIndex = 0
        Me.OverallProgressCaption.Text = "Overall progress"
        Me.OverallProgressCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StartTimeLabel
        '
        Me.StartTimeLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StartTimeLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartTimeLabel.Location = New System.Drawing.Point(0, 0)
        Me.StartTimeLabel.Name = "lblStartTime"
        Me.StartTimeLabel.Size = New System.Drawing.Size(519, 18)
        Me.StartTimeLabel.TabIndex = 13
        Me.StartTimeLabel.Text = "Task started at 12:00 AM"
        Me.StartTimeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DetailPanel
        '
        Me.DetailPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DetailPanel.Controls.Add(Me.ElapsedTimeValueLabel)
        Me.DetailPanel.Controls.Add(Me.ItemsProcessedLabel)
        Me.DetailPanel.Controls.Add(Me.SizeProcessedLabel)
        Me.DetailPanel.Controls.Add(Me.TotalItemsMigratedLabel)
        Me.DetailPanel.Controls.Add(Me.ItemsProcessedCaption)
        Me.DetailPanel.Controls.Add(Me.ItemsCaption)
        Me.DetailPanel.Controls.Add(Me.SizeCaption)
        Me.DetailPanel.Controls.Add(Me.RateCaption)
        Me.DetailPanel.Controls.Add(Me.TotalItemsToProcessLabel)
        Me.DetailPanel.Controls.Add(Me.TotalSizeCaption)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DetailPanel.Location = New System.Drawing.Point(5, 258)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(519, 125)
        Me.DetailPanel.TabIndex = 5
        Me.DetailPanel.Visible = False
        '
        'ElapsedTimeValueLabel
        '
        Me.ElapsedTimeValueLabel.AutoSize = True
        Me.ElapsedTimeValueLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElapsedTimeValueLabel.Location = New System.Drawing.Point(187, 102)
        Me.ElapsedTimeValueLabel.Name = "lblElapsedTime"
        Me.ElapsedTimeValueLabel.Size = New System.Drawing.Size(67, 13)
        Me.ElapsedTimeValueLabel.TabIndex = 42
        Me.ElapsedTimeValueLabel.Text = "00:00:00:00"
        '
        'ItemsProcessedLabel
        '
        Me.ItemsProcessedLabel.AutoSize = True
        Me.ItemsProcessedLabel.Location = New System.Drawing.Point(187, 34)
        Me.ItemsProcessedLabel.Name = "lblItemsProcessed"
        Me.ItemsProcessedLabel.Size = New System.Drawing.Size(13, 13)
        Me.ItemsProcessedLabel.TabIndex = 41
        Me.ItemsProcessedLabel.Text = "0"
        '
        'SizeProcessedLabel
        '
        Me.SizeProcessedLabel.AutoSize = True
        Me.SizeProcessedLabel.Location = New System.Drawing.Point(187, 57)
        Me.SizeProcessedLabel.Name = "lblSizeProcessed"
        Me.SizeProcessedLabel.Size = New System.Drawing.Size(13, 13)
        Me.SizeProcessedLabel.TabIndex = 40
        Me.SizeProcessedLabel.Text = "0"
        '
        'TotalItemsMigratedLabel
        '
        Me.TotalItemsMigratedLabel.AutoSize = True
        Me.TotalItemsMigratedLabel.Location = New System.Drawing.Point(187, 84)
        Me.TotalItemsMigratedLabel.Name = "lblTotalItemsMigrated"
        Me.TotalItemsMigratedLabel.Size = New System.Drawing.Size(13, 13)
        Me.TotalItemsMigratedLabel.TabIndex = 39
        Me.TotalItemsMigratedLabel.Text = "0"
        '
        'ItemsProcessedCaption
        '
        Me.ItemsProcessedCaption.AutoSize = True
        Me.ItemsProcessedCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsProcessedCaption.Location = New System.Drawing.Point(3, 56)
        Me.ItemsProcessedCaption.Name = "Label16"
        Me.ItemsProcessedCaption.Size = New System.Drawing.Size(168, 13)
        Me.ItemsProcessedCaption.TabIndex = 38
        Me.ItemsProcessedCaption.Text = "Items processed (Completed):"
        '
        'ItemsCaption
        '
        Me.ItemsCaption.AutoSize = True
        Me.ItemsCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsCaption.Location = New System.Drawing.Point(3, 11)
        Me.ItemsCaption.Name = StringTable.TextAt4390Len14()
        Me.ItemsCaption.Size = New System.Drawing.Size(165, 13)
        Me.ItemsCaption.TabIndex = 37
        Me.ItemsCaption.Text = "Total items to be processed :"
        '
        'SizeCaption
        '
        Me.SizeCaption.AutoSize = True
        Me.SizeCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SizeCaption.Location = New System.Drawing.Point(3, 33)
        Me.SizeCaption.Name = "Label18"
        Me.SizeCaption.Size = New System.Drawing.Size(164, 13)
        Me.SizeCaption.TabIndex = 36
        Me.SizeCaption.Text = "Total items processed :"
        '
        'RateCaption
        '
        Me.RateCaption.AutoSize = True
        Me.RateCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RateCaption.Location = New System.Drawing.Point(3, 79)
        Me.RateCaption.Name = "Label19"
        Me.RateCaption.Size = New System.Drawing.Size(135, 13)
        Me.RateCaption.TabIndex = 35
        Me.RateCaption.Text = "Items processed (Size):"
        '
        'TotalItemsToProcessLabel
        '
        Me.TotalItemsToProcessLabel.AutoSize = True
        Me.TotalItemsToProcessLabel.Location = New System.Drawing.Point(187, 12)
        Me.TotalItemsToProcessLabel.Name = "lblTotalItemsToProcess"
        Me.TotalItemsToProcessLabel.Size = New System.Drawing.Size(13, 13)
        Me.TotalItemsToProcessLabel.TabIndex = 34
        Me.TotalItemsToProcessLabel.Text = "0"
        '
        'TotalSizeCaption
        '
        Me.TotalSizeCaption.AutoSize = True
        Me.TotalSizeCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalSizeCaption.Location = New System.Drawing.Point(3, 101)
        Me.TotalSizeCaption.Name = "Label21"
        Me.TotalSizeCaption.Size = New System.Drawing.Size(84, 13)
        Me.TotalSizeCaption.TabIndex = 33
        Me.TotalSizeCaption.Text = "Elapsed time:"
        '
        'ProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(529, 388)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.MainPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "XPlicaTaskRunnerForm"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 5, 5)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ApplicationName"
        Me.MainPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.BulkRtxPanel.ResumeLayout(False)
        Me.BulkRtxPanel.PerformLayout()
        Me.ProcessPanel.ResumeLayout(False)
        Me.ProcessPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.OverallProgressPanel.ResumeLayout(False)
        Me.OverallProgressPanel.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ElapsedTimer As System.Windows.Forms.Timer
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents BulkRtxPanel As System.Windows.Forms.Panel
    Friend WithEvents BulkDestinationText As System.Windows.Forms.RichTextBox
    Public WithEvents DetailTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents BulkSourceCaption As System.Windows.Forms.Label
    Friend WithEvents BulkSourceText As System.Windows.Forms.RichTextBox
    Friend WithEvents BulkDestinationCaption As System.Windows.Forms.Label
    Friend WithEvents BulkActionText As System.Windows.Forms.RichTextBox
    Friend WithEvents BulkActionCaption As System.Windows.Forms.Label
    Friend WithEvents ProcessPanel As System.Windows.Forms.Panel
    Friend WithEvents ProcessPercentageLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SourceCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationProcessLabel As System.Windows.Forms.Label
    Friend WithEvents SourceProcessLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionNameLabel As System.Windows.Forms.Label
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents ExportProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents OverallProgressPanel As System.Windows.Forms.Panel
    Friend WithEvents ShowDetailsButton As System.Windows.Forms.Button
    Friend WithEvents EndTaskButton As System.Windows.Forms.Button
    Friend WithEvents ElapsedTimeLabel As System.Windows.Forms.Label
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents OverallProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents OverallProgressCaption As System.Windows.Forms.Label
    Friend WithEvents StartTimeLabel As System.Windows.Forms.Label
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ElapsedTimeValueLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsProcessedLabel As System.Windows.Forms.Label
    Friend WithEvents SizeProcessedLabel As System.Windows.Forms.Label
    Friend WithEvents TotalItemsMigratedLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsProcessedCaption As System.Windows.Forms.Label
    Friend WithEvents ItemsCaption As System.Windows.Forms.Label
    Friend WithEvents SizeCaption As System.Windows.Forms.Label
    Friend WithEvents RateCaption As System.Windows.Forms.Label
    Friend WithEvents TotalItemsToProcessLabel As System.Windows.Forms.Label
    Friend WithEvents TotalSizeCaption As System.Windows.Forms.Label
End Class
