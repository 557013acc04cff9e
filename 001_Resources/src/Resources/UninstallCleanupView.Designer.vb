Namespace Resources
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UninstallCleanupView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.WorkerFilesOption = New System.Windows.Forms.CheckBox
        Me.WorkerFilesDescLabel = New System.Windows.Forms.Label
        Me.ScheduleTaskOption = New System.Windows.Forms.CheckBox
        Me.ScheduledTaskDescLabel = New System.Windows.Forms.Label
        Me.UninstallOption = New System.Windows.Forms.CheckBox
        Me.UninstallDescLabel = New System.Windows.Forms.Label
        Me.StoredProfileOption = New System.Windows.Forms.CheckBox
        Me.BatchImportDescLabel = New System.Windows.Forms.Label
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WorkerFilesOption
        '
        Me.WorkerFilesOption.AutoSize = True
        Me.WorkerFilesOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.WorkerFilesOption.Font = New System.Drawing.Font(StringTable.GetStringAt2812Len12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WorkerFilesOption.Location = New System.Drawing.Point(15, 3)
        Me.WorkerFilesOption.Name = StringTable.ΐ()
        Me.WorkerFilesOption.Size = New System.Drawing.Size(306, 18)
        Me.WorkerFilesOption.TabIndex = 0
        Me.WorkerFilesOption.Text = StringTable.Α()
        Me.WorkerFilesOption.UseVisualStyleBackColor = True
        '
        'WorkerFilesDescLabel
        '
        Me.WorkerFilesDescLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.WorkerFilesDescLabel.Location = New System.Drawing.Point(31, 23)
        Me.WorkerFilesDescLabel.Name = StringTable.Β()
        Me.WorkerFilesDescLabel.Size = New System.Drawing.Size(497, 31)
        Me.WorkerFilesDescLabel.TabIndex = 1
        Me.WorkerFilesDescLabel.Text = StringTable.Γ()
        '
        'ScheduleTaskOption
        '
        Me.ScheduleTaskOption.AutoSize = True
        Me.ScheduleTaskOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScheduleTaskOption.Font = New System.Drawing.Font(StringTable.GetStringAt2812Len12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScheduleTaskOption.Location = New System.Drawing.Point(34, 66)
        Me.ScheduleTaskOption.Name = StringTable.Δ()
        Me.ScheduleTaskOption.Size = New System.Drawing.Size(408, 18)
        Me.ScheduleTaskOption.TabIndex = 2
        Me.ScheduleTaskOption.Text = StringTable.Ε()
        Me.ScheduleTaskOption.UseVisualStyleBackColor = True
        '
        'ScheduledTaskDescLabel
        '
        Me.ScheduledTaskDescLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScheduledTaskDescLabel.Location = New System.Drawing.Point(50, 86)
        Me.ScheduledTaskDescLabel.Name = StringTable.Ζ()
        Me.ScheduledTaskDescLabel.Size = New System.Drawing.Size(497, 27)
        Me.ScheduledTaskDescLabel.TabIndex = 3
        Me.ScheduledTaskDescLabel.Text = StringTable.Η()
        '
        'UninstallOption
        '
        Me.UninstallOption.AutoSize = True
        Me.UninstallOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UninstallOption.Font = New System.Drawing.Font(StringTable.GetStringAt2812Len12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UninstallOption.Location = New System.Drawing.Point(15, 192)
        Me.UninstallOption.Name = StringTable.Θ()
        Me.UninstallOption.Size = New System.Drawing.Size(189, 18)
        Me.UninstallOption.TabIndex = 6
        Me.UninstallOption.Text = StringTable.Ι()
        Me.UninstallOption.UseVisualStyleBackColor = True
        '
        'UninstallDescLabel
        '
        Me.UninstallDescLabel.AutoSize = True
        Me.UninstallDescLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UninstallDescLabel.Location = New System.Drawing.Point(31, 212)
        Me.UninstallDescLabel.Name = StringTable.Κ()
        Me.UninstallDescLabel.Size = New System.Drawing.Size(378, 13)
        Me.UninstallDescLabel.TabIndex = 7
        Me.UninstallDescLabel.Text = StringTable.Λ()
        '
        'StoredProfileOption
        '
        Me.StoredProfileOption.AutoSize = True
        Me.StoredProfileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StoredProfileOption.Font = New System.Drawing.Font(StringTable.GetStringAt2812Len12(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StoredProfileOption.Location = New System.Drawing.Point(15, 132)
        Me.StoredProfileOption.Name = StringTable.Μ()
        Me.StoredProfileOption.Size = New System.Drawing.Size(200, 18)
        Me.StoredProfileOption.TabIndex = 4
        Me.StoredProfileOption.Text = StringTable.Ξ()
        Me.StoredProfileOption.UseVisualStyleBackColor = True
        '
        'BatchImportDescLabel
        '
        Me.BatchImportDescLabel.AutoSize = True
        Me.BatchImportDescLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BatchImportDescLabel.Location = New System.Drawing.Point(31, 152)
        Me.BatchImportDescLabel.Name = StringTable.Ο()
        Me.BatchImportDescLabel.Size = New System.Drawing.Size(464, 13)
        Me.BatchImportDescLabel.TabIndex = 5
        Me.BatchImportDescLabel.Text = StringTable.Π()
        '
        'UninstallCleanupView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.StoredProfileOption)
        Me.Controls.Add(Me.BatchImportDescLabel)
        Me.Controls.Add(Me.UninstallOption)
        Me.Controls.Add(Me.UninstallDescLabel)
        Me.Controls.Add(Me.WorkerFilesOption)
        Me.Controls.Add(Me.WorkerFilesDescLabel)
        Me.Controls.Add(Me.ScheduledTaskDescLabel)
        Me.Controls.Add(Me.ScheduleTaskOption)
        Me.Description = StringTable.Έ()
        Me.Name = StringTable.Ό()
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = StringTable.Ρ()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ScheduledTaskDescLabel As System.Windows.Forms.Label
    Friend WithEvents WorkerFilesOption As System.Windows.Forms.CheckBox
    Friend WithEvents WorkerFilesDescLabel As System.Windows.Forms.Label
    Friend WithEvents ScheduleTaskOption As System.Windows.Forms.CheckBox
    Friend WithEvents UninstallOption As System.Windows.Forms.CheckBox
    Friend WithEvents UninstallDescLabel As System.Windows.Forms.Label
    Friend WithEvents StoredProfileOption As System.Windows.Forms.CheckBox
    Friend WithEvents BatchImportDescLabel As System.Windows.Forms.Label
End Class
End Namespace
