Namespace CleanupWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CleanupOptionsPage
    Inherits WizardPage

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
        Me.CleanupWorkerFilesOption = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CleanupScheduleTaskOption = New System.Windows.Forms.CheckBox()
        Me.CleanupScheduledTaskDescLabel = New System.Windows.Forms.Label()
        Me.UninstallProductOption = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CleanupStoredProfileOption = New System.Windows.Forms.CheckBox()
        Me.CleanupStoredProfileDescLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CleanupWorkerFilesOption
        '
        Me.CleanupWorkerFilesOption.AutoSize = True
        Me.CleanupWorkerFilesOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CleanupWorkerFilesOption.Font = New System.Drawing.Font(ResourceStrings.OptionFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CleanupWorkerFilesOption.Location = New System.Drawing.Point(15, 3)
        Me.CleanupWorkerFilesOption.Name = ResourceStrings.CleanupWorkerFilesOptionName()
        Me.CleanupWorkerFilesOption.Size = New System.Drawing.Size(306, 18)
        Me.CleanupWorkerFilesOption.TabIndex = 0
        Me.CleanupWorkerFilesOption.Text = ResourceStrings.CleanupWorkerFilesOptionText()
        Me.CleanupWorkerFilesOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(31, 23)
        Me.Label1.Name = ResourceStrings.Label1Name()
        Me.Label1.Size = New System.Drawing.Size(497, 31)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = ResourceStrings.Label1Text()
        '
        'CleanupScheduleTaskOption
        '
        Me.CleanupScheduleTaskOption.AutoSize = True
        Me.CleanupScheduleTaskOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CleanupScheduleTaskOption.Font = New System.Drawing.Font(ResourceStrings.OptionFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CleanupScheduleTaskOption.Location = New System.Drawing.Point(34, 66)
        Me.CleanupScheduleTaskOption.Name = ResourceStrings.CleanupScheduleTaskOptionName()
        Me.CleanupScheduleTaskOption.Size = New System.Drawing.Size(408, 18)
        Me.CleanupScheduleTaskOption.TabIndex = 2
        Me.CleanupScheduleTaskOption.Text = ResourceStrings.CleanupScheduleTaskOptionText()
        Me.CleanupScheduleTaskOption.UseVisualStyleBackColor = True
        '
        'CleanupScheduledTaskDescLabel
        '
        Me.CleanupScheduledTaskDescLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CleanupScheduledTaskDescLabel.Location = New System.Drawing.Point(50, 86)
        Me.CleanupScheduledTaskDescLabel.Name = ResourceStrings.CleanupScheduledTaskDescLabelName()
        Me.CleanupScheduledTaskDescLabel.Size = New System.Drawing.Size(497, 27)
        Me.CleanupScheduledTaskDescLabel.TabIndex = 3
        Me.CleanupScheduledTaskDescLabel.Text = ResourceStrings.CleanupScheduledTaskDescLabelText()
        '
        'UninstallProductOption
        '
        Me.UninstallProductOption.AutoSize = True
        Me.UninstallProductOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UninstallProductOption.Font = New System.Drawing.Font(ResourceStrings.OptionFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UninstallProductOption.Location = New System.Drawing.Point(15, 184)
        Me.UninstallProductOption.Name = ResourceStrings.UninstallProductOptionName()
        Me.UninstallProductOption.Size = New System.Drawing.Size(190, 18)
        Me.UninstallProductOption.TabIndex = 6
        Me.UninstallProductOption.Text = ResourceStrings.UninstallProductOptionText()
        Me.UninstallProductOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(31, 204)
        Me.Label2.Name = ResourceStrings.Label2Name()
        Me.Label2.Size = New System.Drawing.Size(379, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = ResourceStrings.Label2Text()
        '
        'CleanupStoredProfileOption
        '
        Me.CleanupStoredProfileOption.AutoSize = True
        Me.CleanupStoredProfileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CleanupStoredProfileOption.Font = New System.Drawing.Font(ResourceStrings.OptionFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CleanupStoredProfileOption.Location = New System.Drawing.Point(15, 129)
        Me.CleanupStoredProfileOption.Name = ResourceStrings.CleanupStoredProfileOptionName()
        Me.CleanupStoredProfileOption.Size = New System.Drawing.Size(200, 18)
        Me.CleanupStoredProfileOption.TabIndex = 8
        Me.CleanupStoredProfileOption.Text = ResourceStrings.CleanupStoredProfileOptionText()
        Me.CleanupStoredProfileOption.UseVisualStyleBackColor = True
        '
        'CleanupStoredProfileDescLabel
        '
        Me.CleanupStoredProfileDescLabel.AutoSize = True
        Me.CleanupStoredProfileDescLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CleanupStoredProfileDescLabel.Location = New System.Drawing.Point(31, 149)
        Me.CleanupStoredProfileDescLabel.Name = ResourceStrings.CleanupStoredProfileDescLabelName()
        Me.CleanupStoredProfileDescLabel.Size = New System.Drawing.Size(474, 13)
        Me.CleanupStoredProfileDescLabel.TabIndex = 9
        Me.CleanupStoredProfileDescLabel.Text = ResourceStrings.CleanupStoredProfileDescLabelText()
        '
        'CleanupOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CleanupStoredProfileOption)
        Me.Controls.Add(Me.CleanupStoredProfileDescLabel)
        Me.Controls.Add(Me.UninstallProductOption)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CleanupWorkerFilesOption)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CleanupScheduledTaskDescLabel)
        Me.Controls.Add(Me.CleanupScheduleTaskOption)
        Me.SetPanelTitle(ResourceStrings.WizardTitle())
        Me.Name = ResourceStrings.CleanupOptionsPageName()
        Me.Size = New System.Drawing.Size(582, 247)
        Me.SetPanelDescription(ResourceStrings.CleanupOptionsPageDescription())
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CleanupScheduledTaskDescLabel As System.Windows.Forms.Label
    Friend WithEvents CleanupWorkerFilesOption As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CleanupScheduleTaskOption As System.Windows.Forms.CheckBox
    Friend WithEvents UninstallProductOption As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CleanupStoredProfileOption As System.Windows.Forms.CheckBox
    Friend WithEvents CleanupStoredProfileDescLabel As System.Windows.Forms.Label

End Class
End Namespace
