Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationOptionsPage
    Inherits WizardFramework.WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationOptionsPage))
        Me.VersioningGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UpdateWithVersionOption = New System.Windows.Forms.RadioButton()
        Me.UpdateWithoutVersionOption = New System.Windows.Forms.RadioButton()
        Me.CurrentUserCheckedOutGroupBox = New System.Windows.Forms.GroupBox()
        Me.CUCheckinOption = New System.Windows.Forms.RadioButton()
        Me.CULeaveAsIsOption = New System.Windows.Forms.RadioButton()
        Me.CUOverwriteOption = New System.Windows.Forms.RadioButton()
        Me.MigrateWithErrorsOrWaningsCheckbox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.VersioningGroupBox.SuspendLayout()
        Me.CurrentUserCheckedOutGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'VersioningGroupBox
        '
        Me.VersioningGroupBox.Controls.Add(Me.Label3)
        Me.VersioningGroupBox.Controls.Add(Me.Label2)
        Me.VersioningGroupBox.Controls.Add(Me.UpdateWithVersionOption)
        Me.VersioningGroupBox.Controls.Add(Me.UpdateWithoutVersionOption)
        Me.VersioningGroupBox.Location = New System.Drawing.Point(16, 5)
        Me.VersioningGroupBox.Name = "VersioningGroupBox"
        Me.VersioningGroupBox.Size = New System.Drawing.Size(595, 123)
        Me.VersioningGroupBox.TabIndex = 1
        Me.VersioningGroupBox.TabStop = False
        Me.VersioningGroupBox.Text = "Versioning"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Note:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(42, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(547, 33)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "DocKIT cannot update the documents that are reserved either in SharePoint or Acce" & _
            "ssDirect Check-out"
        '
        'UpdateWithVersionOption
        '
        Me.UpdateWithVersionOption.AutoSize = True
        Me.UpdateWithVersionOption.Checked = True
        Me.UpdateWithVersionOption.Location = New System.Drawing.Point(21, 21)
        Me.UpdateWithVersionOption.Name = "UpdateWithVersionOption"
        Me.UpdateWithVersionOption.Size = New System.Drawing.Size(259, 17)
        Me.UpdateWithVersionOption.TabIndex = 0
        Me.UpdateWithVersionOption.TabStop = True
        Me.UpdateWithVersionOption.Text = "Update existing documents and add a new version"
        Me.UpdateWithVersionOption.UseVisualStyleBackColor = True
        '
        'UpdateWithoutVersionOption
        '
        Me.UpdateWithoutVersionOption.AutoSize = True
        Me.UpdateWithoutVersionOption.Location = New System.Drawing.Point(21, 44)
        Me.UpdateWithoutVersionOption.Name = "UpdateWithoutVersionOption"
        Me.UpdateWithoutVersionOption.Size = New System.Drawing.Size(386, 17)
        Me.UpdateWithoutVersionOption.TabIndex = 1
        Me.UpdateWithoutVersionOption.TabStop = True
        Me.UpdateWithoutVersionOption.Text = "Update existing documents without adding a new version"
        Me.UpdateWithoutVersionOption.UseVisualStyleBackColor = True
        '
        'CurrentUserCheckedOutGroupBox
        '
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CUCheckinOption)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CULeaveAsIsOption)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CUOverwriteOption)
        Me.CurrentUserCheckedOutGroupBox.Location = New System.Drawing.Point(16, 134)
        Me.CurrentUserCheckedOutGroupBox.Name = "CurrentUserCheckedOutGroupBox"
        Me.CurrentUserCheckedOutGroupBox.Size = New System.Drawing.Size(595, 97)
        Me.CurrentUserCheckedOutGroupBox.TabIndex = 2
        Me.CurrentUserCheckedOutGroupBox.TabStop = False
        Me.CurrentUserCheckedOutGroupBox.Text = "Current User Checked-Out Documents"
        '
        'CUCheckinOption
        '
        Me.CUCheckinOption.AutoSize = True
        Me.CUCheckinOption.Location = New System.Drawing.Point(21, 67)
        Me.CUCheckinOption.Name = "CUCheckinOption"
        Me.CUCheckinOption.Size = New System.Drawing.Size(181, 17)
        Me.CUCheckinOption.TabIndex = 2
        Me.CUCheckinOption.TabStop = True
        Me.CUCheckinOption.Text = "Check-in the document after update"
        Me.CUCheckinOption.UseVisualStyleBackColor = True
        '
        'CULeaveAsIsOption
        '
        Me.CULeaveAsIsOption.AutoSize = True
        Me.CULeaveAsIsOption.Checked = True
        Me.CULeaveAsIsOption.Location = New System.Drawing.Point(21, 21)
        Me.CULeaveAsIsOption.Name = "CULeaveAsIsOption"
        Me.CULeaveAsIsOption.Size = New System.Drawing.Size(79, 17)
        Me.CULeaveAsIsOption.TabIndex = 0
        Me.CULeaveAsIsOption.TabStop = True
        Me.CULeaveAsIsOption.Text = "Leave as is"
        Me.CULeaveAsIsOption.UseVisualStyleBackColor = True
        '
        'CUOverwriteOption
        '
        Me.CUOverwriteOption.AutoSize = True
        Me.CUOverwriteOption.Location = New System.Drawing.Point(21, 44)
        Me.CUOverwriteOption.Name = "CUOverwriteOption"
        Me.CUOverwriteOption.Size = New System.Drawing.Size(143, 17)
        Me.CUOverwriteOption.TabIndex = 1
        Me.CUOverwriteOption.TabStop = True
        Me.CUOverwriteOption.Text = "Overwrite the document"
        Me.CUOverwriteOption.UseVisualStyleBackColor = True
        '
        'MigrateWithErrorsOrWaningsCheckbox
        '
        Me.MigrateWithErrorsOrWaningsCheckbox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.MigrateWithErrorsOrWaningsCheckbox.Location = New System.Drawing.Point(41, 255)
        Me.MigrateWithErrorsOrWaningsCheckbox.Name = "MigrateWithErrorsOrWaningsCheckbox"
        Me.MigrateWithErrorsOrWaningsCheckbox.Size = New System.Drawing.Size(574, 31)
        Me.MigrateWithErrorsOrWaningsCheckbox.TabIndex = 2
        Me.MigrateWithErrorsOrWaningsCheckbox.Text = resources.GetString("MigrateWithErrorsOrWaningsCheckbox.Text")
        Me.MigrateWithErrorsOrWaningsCheckbox.UseVisualStyleBackColor = True
        Me.MigrateWithErrorsOrWaningsCheckbox.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 234)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Selection Criteria"
        Me.Label1.Visible = False
        '
        'MigrationOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MigrateWithErrorsOrWaningsCheckbox)
        Me.Controls.Add(Me.VersioningGroupBox)
        Me.Controls.Add(Me.CurrentUserCheckedOutGroupBox)
        Me.HelpTopic = "importconfig_existing_file_options.htm"
        Me.Name = "VersionOptionsControl"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Version options"
        Me.VersioningGroupBox.ResumeLayout(False)
        Me.VersioningGroupBox.PerformLayout()
        Me.CurrentUserCheckedOutGroupBox.ResumeLayout(False)
        Me.CurrentUserCheckedOutGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents VersioningGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents UpdateWithVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateWithoutVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentUserCheckedOutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CUCheckinOption As System.Windows.Forms.RadioButton
    Friend WithEvents CULeaveAsIsOption As System.Windows.Forms.RadioButton
    Friend WithEvents CUOverwriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents MigrateWithErrorsOrWaningsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
End Namespace
