Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityLogPage
    Inherits WizardFramework.WizardPageBase

    'ActivityLogPage overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivityLogPage))
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.ValidateSettingsButton = New System.Windows.Forms.Button()
        Me.ViewActivityPanel = New System.Windows.Forms.Panel()
        Me.ViewButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ViewActivityPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DetailLabel
        '
        Me.DetailLabel.Location = New System.Drawing.Point(0, 0)
        Me.DetailLabel.Name = "DetailLabel"
        Me.DetailLabel.Size = New System.Drawing.Size(616, 68)
        Me.DetailLabel.TabIndex = 0
        Me.DetailLabel.Text = resources.GetString("DetailLabel.Text")
        '
        'ValidateSettingsButton
        '
        Me.ValidateSettingsButton.Location = New System.Drawing.Point(343, 78)
        Me.ValidateSettingsButton.Name = "ValidateSettingsButton"
        Me.ValidateSettingsButton.Size = New System.Drawing.Size(111, 23)
        Me.ValidateSettingsButton.TabIndex = 3
        Me.ValidateSettingsButton.Text = "Validate"
        Me.ValidateSettingsButton.UseVisualStyleBackColor = True
        '
        'ViewActivityPanel
        '
        Me.ViewActivityPanel.Controls.Add(Me.ViewButton)
        Me.ViewActivityPanel.Controls.Add(Me.StatusLabel)
        Me.ViewActivityPanel.Location = New System.Drawing.Point(3, 168)
        Me.ViewActivityPanel.Name = "ViewActivityPanel"
        Me.ViewActivityPanel.Size = New System.Drawing.Size(546, 59)
        Me.ViewActivityPanel.TabIndex = 2
        Me.ViewActivityPanel.Visible = False
        '
        'ViewButton
        '
        Me.ViewButton.Location = New System.Drawing.Point(340, 31)
        Me.ViewButton.Name = "ViewButton"
        Me.ViewButton.Size = New System.Drawing.Size(111, 23)
        Me.ViewButton.TabIndex = 1
        Me.ViewButton.Text = "View"
        Me.ViewButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(525, 28)
        Me.StatusLabel.TabIndex = 0
        Me.StatusLabel.Text = "It looks like Email notification settings are not configured properly. "
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(299, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Verify the Email notification settings before processing files."
        '
        'ActivityLogPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ValidateSettingsButton)
        Me.Controls.Add(Me.ViewActivityPanel)
        Me.Controls.Add(Me.DetailLabel)
        Me.Description = ""
        Me.Name = "EmailActivityLogOptions"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Activity Log"
        Me.ViewActivityPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents ValidateSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ViewActivityPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ViewButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
