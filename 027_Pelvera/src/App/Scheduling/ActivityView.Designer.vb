Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ActivityView
    Inherits Pelvera.Windows.Application.UI.FormView

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivityView))
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.ValidateSettingsButton = New System.Windows.Forms.Button()
        Me.ViewActivityPanel = New System.Windows.Forms.Panel()
        Me.LastRunTimeStamp = New System.Windows.Forms.Label()
        Me.lastValidationLabel = New System.Windows.Forms.Label()
        Me.ViewButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ViewActivityPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DetailLabel
        '
        Me.DetailLabel.Location = New System.Drawing.Point(0, 0)
        Me.DetailLabel.Name = "DetailLabel"
        Me.DetailLabel.Size = New System.Drawing.Size(616, 68)
        Me.DetailLabel.TabIndex = 0
        Me.DetailLabel.Text = "The task will be executed on the machine where the task is setup for execution" &
    ". The machine where you are setting up this task will be set as the machine to e" &
    "xecute this task by default."
        '
        'ValidateSettingsButton
        '
        Me.ValidateSettingsButton.Image = My.Resources.properties_doc_32
        Me.ValidateSettingsButton.Location = New System.Drawing.Point(253, 78)
        Me.ValidateSettingsButton.Name = "ValidateSettingsButton"
        Me.ValidateSettingsButton.Size = New System.Drawing.Size(75, 82)
        Me.ValidateSettingsButton.TabIndex = 3
        Me.ValidateSettingsButton.Text = "Validate Settings"
        Me.ValidateSettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ValidateSettingsButton.UseVisualStyleBackColor = True
        '
        'ViewActivityPanel
        '
        Me.ViewActivityPanel.Controls.Add(Me.LastRunTimeStamp)
        Me.ViewActivityPanel.Controls.Add(Me.lastValidationLabel)
        Me.ViewActivityPanel.Controls.Add(Me.ViewButton)
        Me.ViewActivityPanel.Controls.Add(Me.StatusLabel)
        Me.ViewActivityPanel.Location = New System.Drawing.Point(3, 168)
        Me.ViewActivityPanel.Name = "ViewActivityPanel"
        Me.ViewActivityPanel.Size = New System.Drawing.Size(546, 160)
        Me.ViewActivityPanel.TabIndex = 2
        Me.ViewActivityPanel.Visible = False
        '
        'LastRunTimeStamp
        '
        Me.LastRunTimeStamp.AutoSize = True
        Me.LastRunTimeStamp.Location = New System.Drawing.Point(287, 129)
        Me.LastRunTimeStamp.Name = "LastRunTimeStamp"
        Me.LastRunTimeStamp.Size = New System.Drawing.Size(0, 13)
        Me.LastRunTimeStamp.TabIndex = 7
        '
        'lastValidationLabel
        '
        Me.lastValidationLabel.AutoSize = True
        Me.lastValidationLabel.Location = New System.Drawing.Point(171, 129)
        Me.lastValidationLabel.Name = "lastValidationLabel"
        Me.lastValidationLabel.Size = New System.Drawing.Size(119, 13)
        Me.lastValidationLabel.TabIndex = 6
        Me.lastValidationLabel.Text = "Last Validation Status"
        Me.lastValidationLabel.Visible = False
        '
        'ViewButton
        '
        Me.ViewButton.Image = My.Resources.copy_clipboard_32_h
        Me.ViewButton.Location = New System.Drawing.Point(250, 43)
        Me.ViewButton.Name = "ViewButton"
        Me.ViewButton.Size = New System.Drawing.Size(75, 82)
        Me.ViewButton.TabIndex = 1
        Me.ViewButton.Text = "View Activity"
        Me.ViewButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ViewButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(525, 28)
        Me.StatusLabel.TabIndex = 0
        Me.StatusLabel.Text = "You will be able to view task validation details using this link."
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RunOnMachineSelectionView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ValidateSettingsButton)
        Me.Controls.Add(Me.ViewActivityPanel)
        Me.Controls.Add(Me.DetailLabel)
        Me.Description = "Select a machine to execute the tasks"
        Me.Name = "RunOnMachineSelectionView"
        Me.Size = New System.Drawing.Size(630, 341)
        Me.Title = "Select machine to execute"
        Me.ViewActivityPanel.ResumeLayout(False)
        Me.ViewActivityPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents ValidateSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ViewActivityPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ViewButton As System.Windows.Forms.Button
    Friend WithEvents LastRunTimeStamp As System.Windows.Forms.Label
    Friend WithEvents lastValidationLabel As System.Windows.Forms.Label

End Class
End Namespace
