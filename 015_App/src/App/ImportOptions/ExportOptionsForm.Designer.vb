Namespace App.ImportOptions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.ExportLabel = New System.Windows.Forms.Label
        Me.ExportPathTextBox = New System.Windows.Forms.TextBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.ResultChoiceGroupBox = New System.Windows.Forms.GroupBox
        Me.ResolutionTipsCheckBox = New System.Windows.Forms.CheckBox
        Me.TaskSettingsCheckBox = New System.Windows.Forms.CheckBox
        Me.ListSettingsCheckBox = New System.Windows.Forms.CheckBox
        Me.AllResultsCheckBox = New System.Windows.Forms.CheckBox
        Me.ErrorsCheckBox = New System.Windows.Forms.CheckBox
        Me.FilesOverwrittenCheckBox = New System.Windows.Forms.CheckBox
        Me.ItemsIgnoredCheckBox = New System.Windows.Forms.CheckBox
        Me.TaskResultsCheckBox = New System.Windows.Forms.CheckBox
        Me.TaskStatisticsCheckBox = New System.Windows.Forms.CheckBox
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ResultSaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderPathExistsCheckBox = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ResultChoiceGroupBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(381, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Specify the location where you want to save the task results"
        '
        'ExportLabel
        '
        Me.ExportLabel.AutoSize = True
        Me.ExportLabel.Location = New System.Drawing.Point(3, 42)
        Me.ExportLabel.Name = "ExportLabel"
        Me.ExportLabel.Size = New System.Drawing.Size(68, 13)
        Me.ExportLabel.TabIndex = 1
        Me.ExportLabel.Text = "Export Path:"
        '
        'ExportPathTextBox
        '
        Me.ExportPathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportPathTextBox.Location = New System.Drawing.Point(71, 39)
        Me.ExportPathTextBox.Name = "ExportPathTextBox"
        Me.ExportPathTextBox.Size = New System.Drawing.Size(293, 21)
        Me.ExportPathTextBox.TabIndex = 3
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(365, 37)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(32, 23)
        Me.BrowseButton.TabIndex = 4
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ResultChoiceGroupBox
        '
        Me.ResultChoiceGroupBox.Controls.Add(Me.ResolutionTipsCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.TaskSettingsCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.ListSettingsCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.AllResultsCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.ErrorsCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.FilesOverwrittenCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.ItemsIgnoredCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.TaskResultsCheckBox)
        Me.ResultChoiceGroupBox.Controls.Add(Me.TaskStatisticsCheckBox)
        Me.ResultChoiceGroupBox.Location = New System.Drawing.Point(6, 86)
        Me.ResultChoiceGroupBox.Name = "ResultChoiceGroupBox"
        Me.ResultChoiceGroupBox.Size = New System.Drawing.Size(391, 93)
        Me.ResultChoiceGroupBox.TabIndex = 5
        Me.ResultChoiceGroupBox.TabStop = False
        Me.ResultChoiceGroupBox.Text = "Task Result Options"
        '
        'ResolutionTipsCheckBox
        '
        Me.ResolutionTipsCheckBox.AutoSize = True
        Me.ResolutionTipsCheckBox.Location = New System.Drawing.Point(278, 63)
        Me.ResolutionTipsCheckBox.Name = "ResolutionTipsCheckBox"
        Me.ResolutionTipsCheckBox.Size = New System.Drawing.Size(104, 17)
        Me.ResolutionTipsCheckBox.TabIndex = 8
        Me.ResolutionTipsCheckBox.Text = "Resolution Tips"
        Me.ResolutionTipsCheckBox.UseVisualStyleBackColor = True
        '
        'TaskSettingsCheckBox
        '
        Me.TaskSettingsCheckBox.AutoSize = True
        Me.TaskSettingsCheckBox.Location = New System.Drawing.Point(180, 63)
        Me.TaskSettingsCheckBox.Name = "TaskSettingsCheckBox"
        Me.TaskSettingsCheckBox.Size = New System.Drawing.Size(96, 17)
        Me.TaskSettingsCheckBox.TabIndex = 7
        Me.TaskSettingsCheckBox.Text = "Task Settings"
        Me.TaskSettingsCheckBox.UseVisualStyleBackColor = True
        '
        'ListSettingsCheckBox
        '
        Me.ListSettingsCheckBox.AutoSize = True
        Me.ListSettingsCheckBox.Checked = True
        Me.ListSettingsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ListSettingsCheckBox.Location = New System.Drawing.Point(65, 63)
        Me.ListSettingsCheckBox.Name = "ListSettingsCheckBox"
        Me.ListSettingsCheckBox.Size = New System.Drawing.Size(84, 17)
        Me.ListSettingsCheckBox.TabIndex = 6
        Me.ListSettingsCheckBox.Text = "List Settings"
        Me.ListSettingsCheckBox.UseVisualStyleBackColor = True
        '
        'AllResultsCheckBox
        '
        Me.AllResultsCheckBox.AutoSize = True
        Me.AllResultsCheckBox.Checked = True
        Me.AllResultsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AllResultsCheckBox.Location = New System.Drawing.Point(278, 40)
        Me.AllResultsCheckBox.Name = "AllResultsCheckBox"
        Me.AllResultsCheckBox.Size = New System.Drawing.Size(75, 17)
        Me.AllResultsCheckBox.TabIndex = 5
        Me.AllResultsCheckBox.Text = "All Results"
        Me.AllResultsCheckBox.UseVisualStyleBackColor = True
        '
        'ErrorsCheckBox
        '
        Me.ErrorsCheckBox.AutoSize = True
        Me.ErrorsCheckBox.Checked = True
        Me.ErrorsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ErrorsCheckBox.Location = New System.Drawing.Point(180, 40)
        Me.ErrorsCheckBox.Name = "ErrorsCheckBox"
        Me.ErrorsCheckBox.Size = New System.Drawing.Size(55, 17)
        Me.ErrorsCheckBox.TabIndex = 4
        Me.ErrorsCheckBox.Text = "Errors"
        Me.ErrorsCheckBox.UseVisualStyleBackColor = True
        '
        'FilesOverwrittenCheckBox
        '
        Me.FilesOverwrittenCheckBox.AutoSize = True
        Me.FilesOverwrittenCheckBox.Checked = True
        Me.FilesOverwrittenCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilesOverwrittenCheckBox.Enabled = False
        Me.FilesOverwrittenCheckBox.Location = New System.Drawing.Point(65, 40)
        Me.FilesOverwrittenCheckBox.Name = "FilesOverwrittenCheckBox"
        Me.FilesOverwrittenCheckBox.Size = New System.Drawing.Size(108, 17)
        Me.FilesOverwrittenCheckBox.TabIndex = 3
        Me.FilesOverwrittenCheckBox.Text = "Files Overwritten"
        Me.FilesOverwrittenCheckBox.UseVisualStyleBackColor = True
        '
        'ItemsIgnoredCheckBox
        '
        Me.ItemsIgnoredCheckBox.AutoSize = True
        Me.ItemsIgnoredCheckBox.Checked = True
        Me.ItemsIgnoredCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ItemsIgnoredCheckBox.Location = New System.Drawing.Point(278, 17)
        Me.ItemsIgnoredCheckBox.Name = "ItemsIgnoredCheckBox"
        Me.ItemsIgnoredCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.ItemsIgnoredCheckBox.TabIndex = 2
        Me.ItemsIgnoredCheckBox.Text = "Items Ignored"
        Me.ItemsIgnoredCheckBox.UseVisualStyleBackColor = True
        '
        'TaskResultsCheckBox
        '
        Me.TaskResultsCheckBox.AutoSize = True
        Me.TaskResultsCheckBox.Checked = True
        Me.TaskResultsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TaskResultsCheckBox.Location = New System.Drawing.Point(180, 17)
        Me.TaskResultsCheckBox.Name = "TaskResultsCheckBox"
        Me.TaskResultsCheckBox.Size = New System.Drawing.Size(86, 17)
        Me.TaskResultsCheckBox.TabIndex = 1
        Me.TaskResultsCheckBox.Text = "Task Results"
        Me.TaskResultsCheckBox.UseVisualStyleBackColor = True
        '
        'TaskStatisticsCheckBox
        '
        Me.TaskStatisticsCheckBox.AutoSize = True
        Me.TaskStatisticsCheckBox.Checked = True
        Me.TaskStatisticsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TaskStatisticsCheckBox.Location = New System.Drawing.Point(65, 17)
        Me.TaskStatisticsCheckBox.Name = "TaskStatisticsCheckBox"
        Me.TaskStatisticsCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.TaskStatisticsCheckBox.TabIndex = 0
        Me.TaskStatisticsCheckBox.Text = "Task Statistics"
        Me.TaskStatisticsCheckBox.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(241, 213)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 6
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(322, 213)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 7
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(407, 29)
        Me.Panel1.TabIndex = 8
        '
        'ResultSaveFileDialog
        '
        Me.ResultSaveFileDialog.Filter = "Zip Files|*.zip"
        '
        'FolderPathExistsCheckBox
        '
        Me.FolderPathExistsCheckBox.AutoSize = True
        Me.FolderPathExistsCheckBox.Checked = True
        Me.FolderPathExistsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FolderPathExistsCheckBox.Location = New System.Drawing.Point(71, 66)
        Me.FolderPathExistsCheckBox.Name = "FolderPathExistsCheckBox"
        Me.FolderPathExistsCheckBox.Size = New System.Drawing.Size(195, 17)
        Me.FolderPathExistsCheckBox.TabIndex = 9
        Me.FolderPathExistsCheckBox.Text = "Export to existing folder without Creating"
        Me.FolderPathExistsCheckBox.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 191)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(394, 19)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Note: When exporting to an existing folder task result files with same name will " & _
            "be overwritten."
        '
        'frmExportTask
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(402, 252)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FolderPathExistsCheckBox)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ResultChoiceGroupBox)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.ExportPathTextBox)
        Me.Controls.Add(Me.ExportLabel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 280)
        Me.Name = "frmExportTask"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export Task Results"
        Me.ResultChoiceGroupBox.ResumeLayout(False)
        Me.ResultChoiceGroupBox.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ExportLabel As System.Windows.Forms.Label
    Friend WithEvents ExportPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ResultChoiceGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ResolutionTipsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TaskSettingsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ListSettingsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AllResultsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FilesOverwrittenCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ItemsIgnoredCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TaskResultsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TaskStatisticsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ResultSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FolderPathExistsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
