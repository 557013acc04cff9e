Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportProgressForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportProgressForm))
        Me.ElapsedTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.SourceDestinationPanel = New System.Windows.Forms.Panel()
        Me.ProcessPercentageLabel = New System.Windows.Forms.Label()
        Me.DestinationCaptionLabel = New System.Windows.Forms.Label()
        Me.SourceCaptionLabel = New System.Windows.Forms.Label()
        Me.DestinationProcessLabel = New System.Windows.Forms.Label()
        Me.SourceProcessLabel = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ActionNameLabel = New System.Windows.Forms.Label()
        Me.ActionLabel = New System.Windows.Forms.Label()
        Me.ExportProgressBar = New System.Windows.Forms.ProgressBar()
        Me.OverallProgressPanel = New System.Windows.Forms.Panel()
        Me.ShowDetailsButton = New System.Windows.Forms.Button()
        Me.EndTaskButton = New System.Windows.Forms.Button()
        Me.ElapsedTimeCaptionLabel = New System.Windows.Forms.Label()
        Me.ElapsedTimeValueLabel = New System.Windows.Forms.Label()
        Me.OverallProgressBar = New System.Windows.Forms.ProgressBar()
        Me.OverallProgressCaption = New System.Windows.Forms.Label()
        Me.StartTimeLabel = New System.Windows.Forms.Label()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.ElapsedTimeDetailLabel = New System.Windows.Forms.Label()
        Me.ItemsProcessedLabel = New System.Windows.Forms.Label()
        Me.SizeProcessedLabel = New System.Windows.Forms.Label()
        Me.TotalItemsMigratedLabel = New System.Windows.Forms.Label()
        Me.ItemsMigratedCaption = New System.Windows.Forms.Label()
        Me.ProcessedItemsCaption = New System.Windows.Forms.Label()
        Me.ProcessedSizeCaption = New System.Windows.Forms.Label()
        Me.TimeCaption = New System.Windows.Forms.Label()
        Me.TotalItemsToProcessLabel = New System.Windows.Forms.Label()
        Me.ItemsProcessedCaption = New System.Windows.Forms.Label()
        Me.TopPanel.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.SourceDestinationPanel.SuspendLayout()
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
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.MainPanel)
        Me.TopPanel.Controls.Add(Me.OverallProgressPanel)
        Me.TopPanel.Controls.Add(Me.StartTimeLabel)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(5, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(519, 255)
        Me.TopPanel.TabIndex = 0
        '
        'MainPanel
        '
        Me.MainPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.SourceDestinationPanel)
        Me.MainPanel.Controls.Add(Me.ActionPanel)
        Me.MainPanel.Controls.Add(Me.ExportProgressBar)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 18)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.MainPanel.Size = New System.Drawing.Size(519, 173)
        Me.MainPanel.TabIndex = 15
        '
        'SourceDestinationPanel
        '
        Me.SourceDestinationPanel.Controls.Add(Me.ProcessPercentageLabel)
        Me.SourceDestinationPanel.Controls.Add(Me.DestinationCaptionLabel)
        Me.SourceDestinationPanel.Controls.Add(Me.SourceCaptionLabel)
        Me.SourceDestinationPanel.Controls.Add(Me.DestinationProcessLabel)
        Me.SourceDestinationPanel.Controls.Add(Me.SourceProcessLabel)
        Me.SourceDestinationPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceDestinationPanel.Location = New System.Drawing.Point(5, 24)
        Me.SourceDestinationPanel.Name = "SourceDestinationPanel"
        Me.SourceDestinationPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.SourceDestinationPanel.Size = New System.Drawing.Size(507, 127)
        Me.SourceDestinationPanel.TabIndex = 6
        '
        'ProcessPercentageLabel
        '
        Me.ProcessPercentageLabel.AutoSize = True
        Me.ProcessPercentageLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessPercentageLabel.Location = New System.Drawing.Point(470, 86)
        Me.ProcessPercentageLabel.Name = "ProcessPercentageLabel"
        Me.ProcessPercentageLabel.Size = New System.Drawing.Size(22, 13)
        Me.ProcessPercentageLabel.TabIndex = 4
        Me.ProcessPercentageLabel.Text = "0%"
        '
        'DestinationCaptionLabel
        '
        Me.DestinationCaptionLabel.AutoSize = True
        Me.DestinationCaptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DestinationCaptionLabel.Location = New System.Drawing.Point(0, 56)
        Me.DestinationCaptionLabel.Name = "DestinationCaptionLabel"
        Me.DestinationCaptionLabel.Size = New System.Drawing.Size(75, 13)
        Me.DestinationCaptionLabel.TabIndex = 3
        Me.DestinationCaptionLabel.Text = "Destination:"
        '
        'SourceCaptionLabel
        '
        Me.SourceCaptionLabel.AutoSize = True
        Me.SourceCaptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceCaptionLabel.Location = New System.Drawing.Point(0, 6)
        Me.SourceCaptionLabel.Name = "SourceCaptionLabel"
        Me.SourceCaptionLabel.Size = New System.Drawing.Size(49, 13)
        Me.SourceCaptionLabel.TabIndex = 2
        Me.SourceCaptionLabel.Text = "Source:"
        '
        'DestinationProcessLabel
        '
        Me.DestinationProcessLabel.Location = New System.Drawing.Point(84, 56)
        Me.DestinationProcessLabel.Name = "DestinationProcessLabel"
        Me.DestinationProcessLabel.Size = New System.Drawing.Size(404, 59)
        Me.DestinationProcessLabel.TabIndex = 1
        '
        'SourceProcessLabel
        '
        Me.SourceProcessLabel.Location = New System.Drawing.Point(84, 6)
        Me.SourceProcessLabel.Name = "SourceProcessLabel"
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
        Me.ActionNameLabel.Name = "ActionNameLabel"
        Me.ActionNameLabel.Size = New System.Drawing.Size(423, 19)
        Me.ActionNameLabel.TabIndex = 10
        Me.ActionNameLabel.Text = "...."
        '
        'ActionLabel
        '
        Me.ActionLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ActionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(0, 0)
        Me.ActionLabel.Name = "ActionLabel"
        Me.ActionLabel.Size = New System.Drawing.Size(84, 19)
        Me.ActionLabel.TabIndex = 9
        Me.ActionLabel.Text = "Current Action:"
        '
        'ExportProgressBar
        '
        Me.ExportProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExportProgressBar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportProgressBar.Location = New System.Drawing.Point(5, 151)
        Me.ExportProgressBar.Name = "ExportProgressBar"
        Me.ExportProgressBar.Size = New System.Drawing.Size(507, 15)
        Me.ExportProgressBar.TabIndex = 7
        '
        'OverallProgressPanel
        '
        Me.OverallProgressPanel.Controls.Add(Me.ShowDetailsButton)
        Me.OverallProgressPanel.Controls.Add(Me.EndTaskButton)
        Me.OverallProgressPanel.Controls.Add(Me.ElapsedTimeCaptionLabel)
        Me.OverallProgressPanel.Controls.Add(Me.ElapsedTimeValueLabel)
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
        Me.ShowDetailsButton.Name = "ShowDetailsButton"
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
        Me.EndTaskButton.Name = "EndTaskButton"
        Me.EndTaskButton.Size = New System.Drawing.Size(84, 23)
        Me.EndTaskButton.TabIndex = 0
        Me.EndTaskButton.Text = "End"
        '
        'ElapsedTimeCaptionLabel
        '
        Me.ElapsedTimeCaptionLabel.AutoSize = True
        Me.ElapsedTimeCaptionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElapsedTimeCaptionLabel.Location = New System.Drawing.Point(3, 39)
        Me.ElapsedTimeCaptionLabel.Name = "ElapsedTimeCaptionLabel"
        Me.ElapsedTimeCaptionLabel.Size = New System.Drawing.Size(84, 13)
        Me.ElapsedTimeCaptionLabel.TabIndex = 18
        Me.ElapsedTimeCaptionLabel.Text = "Elapsed Time: "
        '
        'ElapsedTimeValueLabel
        '
        Me.ElapsedTimeValueLabel.AutoSize = True
        Me.ElapsedTimeValueLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElapsedTimeValueLabel.Location = New System.Drawing.Point(90, 39)
        Me.ElapsedTimeValueLabel.Name = "ElapsedTimeValueLabel"
        Me.ElapsedTimeValueLabel.Size = New System.Drawing.Size(67, 13)
        Me.ElapsedTimeValueLabel.TabIndex = 17
        Me.ElapsedTimeValueLabel.Text = "00:00:00:00"
        '
        'OverallProgressBar
        '
        Me.OverallProgressBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverallProgressBar.Location = New System.Drawing.Point(0, 19)
        Me.OverallProgressBar.Name = "OverallProgressBar"
        Me.OverallProgressBar.Size = New System.Drawing.Size(519, 15)
        Me.OverallProgressBar.TabIndex = 5
        '
        'OverallProgressCaption
        '
        Me.OverallProgressCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverallProgressCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OverallProgressCaption.Location = New System.Drawing.Point(0, 0)
        Me.OverallProgressCaption.Name = "OverallProgressCaption"
        Me.OverallProgressCaption.Size = New System.Drawing.Size(519, 19)
        Me.OverallProgressCaption.TabIndex = 0
        Me.OverallProgressCaption.Text = "Progress"
        Me.OverallProgressCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StartTimeLabel
        '
        Me.StartTimeLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StartTimeLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartTimeLabel.Location = New System.Drawing.Point(0, 0)
        Me.StartTimeLabel.Name = "StartTimeLabel"
        Me.StartTimeLabel.Size = New System.Drawing.Size(519, 18)
        Me.StartTimeLabel.TabIndex = 13
        Me.StartTimeLabel.Text = "Started At:"
        Me.StartTimeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DetailPanel
        '
        Me.DetailPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DetailPanel.Controls.Add(Me.ElapsedTimeDetailLabel)
        Me.DetailPanel.Controls.Add(Me.ItemsProcessedLabel)
        Me.DetailPanel.Controls.Add(Me.SizeProcessedLabel)
        Me.DetailPanel.Controls.Add(Me.TotalItemsMigratedLabel)
        Me.DetailPanel.Controls.Add(Me.ItemsMigratedCaption)
        Me.DetailPanel.Controls.Add(Me.ProcessedItemsCaption)
        Me.DetailPanel.Controls.Add(Me.ProcessedSizeCaption)
        Me.DetailPanel.Controls.Add(Me.TimeCaption)
        Me.DetailPanel.Controls.Add(Me.TotalItemsToProcessLabel)
        Me.DetailPanel.Controls.Add(Me.ItemsProcessedCaption)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DetailPanel.Location = New System.Drawing.Point(5, 258)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(519, 125)
        Me.DetailPanel.TabIndex = 5
        Me.DetailPanel.Visible = False
        '
        'ElapsedTimeDetailLabel
        '
        Me.ElapsedTimeDetailLabel.AutoSize = True
        Me.ElapsedTimeDetailLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ElapsedTimeDetailLabel.Location = New System.Drawing.Point(187, 102)
        Me.ElapsedTimeDetailLabel.Name = "ElapsedTimeDetailLabel"
        Me.ElapsedTimeDetailLabel.Size = New System.Drawing.Size(67, 13)
        Me.ElapsedTimeDetailLabel.TabIndex = 42
        Me.ElapsedTimeDetailLabel.Text = "00:00:00:00"
        '
        'ItemsProcessedLabel
        '
        Me.ItemsProcessedLabel.AutoSize = True
        Me.ItemsProcessedLabel.Location = New System.Drawing.Point(187, 34)
        Me.ItemsProcessedLabel.Name = "ItemsProcessedLabel"
        Me.ItemsProcessedLabel.Size = New System.Drawing.Size(13, 13)
        Me.ItemsProcessedLabel.TabIndex = 41
        Me.ItemsProcessedLabel.Text = "..."
        '
        'SizeProcessedLabel
        '
        Me.SizeProcessedLabel.AutoSize = True
        Me.SizeProcessedLabel.Location = New System.Drawing.Point(187, 57)
        Me.SizeProcessedLabel.Name = "SizeProcessedLabel"
        Me.SizeProcessedLabel.Size = New System.Drawing.Size(13, 13)
        Me.SizeProcessedLabel.TabIndex = 40
        Me.SizeProcessedLabel.Text = "..."
        '
        'TotalItemsMigratedLabel
        '
        Me.TotalItemsMigratedLabel.AutoSize = True
        Me.TotalItemsMigratedLabel.Location = New System.Drawing.Point(187, 84)
        Me.TotalItemsMigratedLabel.Name = "TotalItemsMigratedLabel"
        Me.TotalItemsMigratedLabel.Size = New System.Drawing.Size(13, 13)
        Me.TotalItemsMigratedLabel.TabIndex = 39
        Me.TotalItemsMigratedLabel.Text = "..."
        '
        'ItemsMigratedCaption
        '
        Me.ItemsMigratedCaption.AutoSize = True
        Me.ItemsMigratedCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsMigratedCaption.Location = New System.Drawing.Point(3, 56)
        Me.ItemsMigratedCaption.Name = "ItemsMigratedCaption"
        Me.ItemsMigratedCaption.Size = New System.Drawing.Size(168, 13)
        Me.ItemsMigratedCaption.TabIndex = 38
        Me.ItemsMigratedCaption.Text = "Items processed successfully:"
        '
        'ProcessedItemsCaption
        '
        Me.ProcessedItemsCaption.AutoSize = True
        Me.ProcessedItemsCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessedItemsCaption.Location = New System.Drawing.Point(3, 11)
        Me.ProcessedItemsCaption.Name = "ProcessedItemsCaption"
        Me.ProcessedItemsCaption.Size = New System.Drawing.Size(165, 13)
        Me.ProcessedItemsCaption.TabIndex = 37
        Me.ProcessedItemsCaption.Text = "Total Item(s) in Batch(Approx.):"
        '
        'ProcessedSizeCaption
        '
        Me.ProcessedSizeCaption.AutoSize = True
        Me.ProcessedSizeCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessedSizeCaption.Location = New System.Drawing.Point(3, 33)
        Me.ProcessedSizeCaption.Name = "ProcessedSizeCaption"
        Me.ProcessedSizeCaption.Size = New System.Drawing.Size(164, 13)
        Me.ProcessedSizeCaption.TabIndex = 36
        Me.ProcessedSizeCaption.Text = "Item(s) processed successfully:"
        '
        'TimeCaption
        '
        Me.TimeCaption.AutoSize = True
        Me.TimeCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeCaption.Location = New System.Drawing.Point(3, 79)
        Me.TimeCaption.Name = "TimeCaption"
        Me.TimeCaption.Size = New System.Drawing.Size(135, 13)
        Me.TimeCaption.TabIndex = 35
        Me.TimeCaption.Text = "Total Data Processed (MB):"
        '
        'TotalItemsToProcessLabel
        '
        Me.TotalItemsToProcessLabel.AutoSize = True
        Me.TotalItemsToProcessLabel.Location = New System.Drawing.Point(187, 12)
        Me.TotalItemsToProcessLabel.Name = "TotalItemsToProcessLabel"
        Me.TotalItemsToProcessLabel.Size = New System.Drawing.Size(13, 13)
        Me.TotalItemsToProcessLabel.TabIndex = 34
        Me.TotalItemsToProcessLabel.Text = "..."
        '
        'ItemsProcessedCaption
        '
        Me.ItemsProcessedCaption.AutoSize = True
        Me.ItemsProcessedCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsProcessedCaption.Location = New System.Drawing.Point(3, 101)
        Me.ItemsProcessedCaption.Name = "ItemsProcessedCaption"
        Me.ItemsProcessedCaption.Size = New System.Drawing.Size(84, 13)
        Me.ItemsProcessedCaption.TabIndex = 33
        Me.ItemsProcessedCaption.Text = "Elapsed Time: "
        '
        'ExportProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(529, 388)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ExportProgressForm"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 5, 5)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Progress"
        Me.TopPanel.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.SourceDestinationPanel.ResumeLayout(False)
        Me.SourceDestinationPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.OverallProgressPanel.ResumeLayout(False)
        Me.OverallProgressPanel.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        Me.DetailPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ElapsedTimer As System.Windows.Forms.Timer
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceDestinationPanel As System.Windows.Forms.Panel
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
    Friend WithEvents ElapsedTimeCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents ElapsedTimeValueLabel As System.Windows.Forms.Label
    Friend WithEvents OverallProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents OverallProgressCaption As System.Windows.Forms.Label
    Friend WithEvents StartTimeLabel As System.Windows.Forms.Label
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ElapsedTimeDetailLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsProcessedLabel As System.Windows.Forms.Label
    Friend WithEvents SizeProcessedLabel As System.Windows.Forms.Label
    Friend WithEvents TotalItemsMigratedLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsMigratedCaption As System.Windows.Forms.Label
    Friend WithEvents ProcessedItemsCaption As System.Windows.Forms.Label
    Friend WithEvents ProcessedSizeCaption As System.Windows.Forms.Label
    Friend WithEvents TimeCaption As System.Windows.Forms.Label
    Friend WithEvents TotalItemsToProcessLabel As System.Windows.Forms.Label
    Friend WithEvents ItemsProcessedCaption As System.Windows.Forms.Label
End Class
End Namespace
