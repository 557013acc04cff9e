#Region "Imports"

Imports System.Windows.Forms
Imports System.ComponentModel
Imports WizardFramework

#End Region

Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileOptionsPage
    Inherits WizardPageBase

    'Control overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileOptionsPage))
        Me.DonotOverwriteFileRadioButton = New System.Windows.Forms.RadioButton
        Me.CreateNewVersionRadioButton = New System.Windows.Forms.RadioButton
        Me.OverwriteFileRadioButton = New System.Windows.Forms.RadioButton
        Me.FileOptionsPanel = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.appendPanel = New System.Windows.Forms.Panel
        Me.AppendTextBox = New System.Windows.Forms.TextBox
        Me.prepandPanel = New System.Windows.Forms.Panel
        Me.PrependTextBox = New System.Windows.Forms.TextBox
        Me.CreateNewFileRadioButton = New System.Windows.Forms.RadioButton
        Me.FileOptionTitleLabel = New System.Windows.Forms.Label
        Me.SupressVersionCheckbox = New System.Windows.Forms.CheckBox
        Me.FailSafeSettingsGroupBox = New System.Windows.Forms.GroupBox
        Me.MigrateWithErrorsOrWaningsCheckbox = New System.Windows.Forms.CheckBox
        Me.CheckedOutFillerPanel = New System.Windows.Forms.Panel
        Me.CurrentUserCheckedOutGroupBox = New System.Windows.Forms.GroupBox
        Me.CUCheckinOption = New System.Windows.Forms.RadioButton
        Me.CULeaveAsIsOption = New System.Windows.Forms.RadioButton
        Me.CUOverwriteOption = New System.Windows.Forms.RadioButton
        Me.CheckedOutOptionsPanel = New System.Windows.Forms.Panel
        Me.DisableStreamBufferingCheckBox = New System.Windows.Forms.CheckBox
        Me.FileOptionsPanel.SuspendLayout()
        Me.appendPanel.SuspendLayout()
        Me.prepandPanel.SuspendLayout()
        Me.FailSafeSettingsGroupBox.SuspendLayout()
        Me.CurrentUserCheckedOutGroupBox.SuspendLayout()
        Me.CheckedOutOptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DonotOverwriteFileRadioButton
        '
        Me.DonotOverwriteFileRadioButton.AutoSize = True
        Me.DonotOverwriteFileRadioButton.Checked = True
        Me.DonotOverwriteFileRadioButton.Location = New System.Drawing.Point(18, 26)
        Me.DonotOverwriteFileRadioButton.Name = "DonotOverwriteFileRadioButton"
        Me.DonotOverwriteFileRadioButton.Size = New System.Drawing.Size(106, 17)
        Me.DonotOverwriteFileRadioButton.TabIndex = 1
        Me.DonotOverwriteFileRadioButton.TabStop = True
        Me.DonotOverwriteFileRadioButton.Text = "Do not overwrite"
        Me.DonotOverwriteFileRadioButton.UseVisualStyleBackColor = True
        '
        'CreateNewVersionRadioButton
        '
        Me.CreateNewVersionRadioButton.AutoSize = True
        Me.CreateNewVersionRadioButton.Location = New System.Drawing.Point(18, 95)
        Me.CreateNewVersionRadioButton.Name = "CreateNewVersionRadioButton"
        Me.CreateNewVersionRadioButton.Size = New System.Drawing.Size(119, 17)
        Me.CreateNewVersionRadioButton.TabIndex = 3
        Me.CreateNewVersionRadioButton.TabStop = True
        Me.CreateNewVersionRadioButton.Text = "Create new version"
        Me.CreateNewVersionRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteFileRadioButton
        '
        Me.OverwriteFileRadioButton.AutoSize = True
        Me.OverwriteFileRadioButton.Location = New System.Drawing.Point(18, 49)
        Me.OverwriteFileRadioButton.Name = "OverwriteFileRadioButton"
        Me.OverwriteFileRadioButton.Size = New System.Drawing.Size(73, 17)
        Me.OverwriteFileRadioButton.TabIndex = 2
        Me.OverwriteFileRadioButton.TabStop = True
        Me.OverwriteFileRadioButton.Text = "Overwrite"
        Me.OverwriteFileRadioButton.UseVisualStyleBackColor = True
        '
        'FileOptionsPanel
        '
        Me.FileOptionsPanel.Controls.Add(Me.Label3)
        Me.FileOptionsPanel.Controls.Add(Me.Label2)
        Me.FileOptionsPanel.Controls.Add(Me.appendPanel)
        Me.FileOptionsPanel.Controls.Add(Me.prepandPanel)
        Me.FileOptionsPanel.Controls.Add(Me.CreateNewFileRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.FileOptionTitleLabel)
        Me.FileOptionsPanel.Controls.Add(Me.DonotOverwriteFileRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.OverwriteFileRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.CreateNewVersionRadioButton)
        Me.FileOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileOptionsPanel.Location = New System.Drawing.Point(0, 0)
        Me.FileOptionsPanel.Name = "FileOptionsPanel"
        Me.FileOptionsPanel.Size = New System.Drawing.Size(630, 123)
        Me.FileOptionsPanel.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(328, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Prefix             Suffix"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(462, 93)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 19)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "(original file name)"
        '
        'appendPanel
        '
        Me.appendPanel.Controls.Add(Me.AppendTextBox)
        Me.appendPanel.Location = New System.Drawing.Point(443, 69)
        Me.appendPanel.Name = "appendPanel"
        Me.appendPanel.Size = New System.Drawing.Size(100, 21)
        Me.appendPanel.TabIndex = 7
        '
        'AppendTextBox
        '
        Me.AppendTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AppendTextBox.Enabled = False
        Me.AppendTextBox.Location = New System.Drawing.Point(0, 0)
        Me.AppendTextBox.Name = "AppendTextBox"
        Me.AppendTextBox.Size = New System.Drawing.Size(100, 21)
        Me.AppendTextBox.TabIndex = 6
        '
        'prepandPanel
        '
        Me.prepandPanel.Controls.Add(Me.PrependTextBox)
        Me.prepandPanel.Location = New System.Drawing.Point(227, 69)
        Me.prepandPanel.Name = "prepandPanel"
        Me.prepandPanel.Size = New System.Drawing.Size(100, 21)
        Me.prepandPanel.TabIndex = 5
        '
        'PrependTextBox
        '
        Me.PrependTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrependTextBox.Enabled = False
        Me.PrependTextBox.Location = New System.Drawing.Point(0, 0)
        Me.PrependTextBox.Name = "PrependTextBox"
        Me.PrependTextBox.Size = New System.Drawing.Size(100, 21)
        Me.PrependTextBox.TabIndex = 6
        '
        'CreateNewFileRadioButton
        '
        Me.CreateNewFileRadioButton.AutoSize = True
        Me.CreateNewFileRadioButton.Location = New System.Drawing.Point(18, 72)
        Me.CreateNewFileRadioButton.Name = "CreateNewFileRadioButton"
        Me.CreateNewFileRadioButton.Size = New System.Drawing.Size(207, 17)
        Me.CreateNewFileRadioButton.TabIndex = 4
        Me.CreateNewFileRadioButton.TabStop = True
        Me.CreateNewFileRadioButton.Text = "Create new file with a different name"
        Me.CreateNewFileRadioButton.UseVisualStyleBackColor = True
        '
        'FileOptionTitleLabel
        '
        Me.FileOptionTitleLabel.AutoSize = True
        Me.FileOptionTitleLabel.Location = New System.Drawing.Point(5, 6)
        Me.FileOptionTitleLabel.Name = "FileOptionTitleLabel"
        Me.FileOptionTitleLabel.Size = New System.Drawing.Size(340, 13)
        Me.FileOptionTitleLabel.TabIndex = 0
        Me.FileOptionTitleLabel.Text = "What should be done if the document already exists in the library?"
        '
        'SupressVersionCheckbox
        '
        Me.SupressVersionCheckbox.AutoSize = True
        Me.SupressVersionCheckbox.Location = New System.Drawing.Point(356, 221)
        Me.SupressVersionCheckbox.Name = "SupressVersionCheckbox"
        Me.SupressVersionCheckbox.Size = New System.Drawing.Size(271, 17)
        Me.SupressVersionCheckbox.TabIndex = 3
        Me.SupressVersionCheckbox.Text = "Supress creation of new version (group by same name)"
        Me.SupressVersionCheckbox.UseVisualStyleBackColor = True
        '
        'FailSafeSettingsGroupBox
        '
        Me.FailSafeSettingsGroupBox.Controls.Add(Me.MigrateWithErrorsOrWaningsCheckbox)
        Me.FailSafeSettingsGroupBox.Location = New System.Drawing.Point(3, 220)
        Me.FailSafeSettingsGroupBox.Name = "FailSafeSettingsGroupBox"
        Me.FailSafeSettingsGroupBox.Size = New System.Drawing.Size(615, 65)
        Me.FailSafeSettingsGroupBox.TabIndex = 3
        Me.FailSafeSettingsGroupBox.TabStop = False
        Me.FailSafeSettingsGroupBox.Text = "Fail Safe Settings"
        Me.FailSafeSettingsGroupBox.Visible = False
        '
        'MigrateWithErrorsOrWaningsCheckbox
        '
        Me.MigrateWithErrorsOrWaningsCheckbox.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.MigrateWithErrorsOrWaningsCheckbox.Location = New System.Drawing.Point(16, 26)
        Me.MigrateWithErrorsOrWaningsCheckbox.Name = "MigrateWithErrorsOrWaningsCheckbox"
        Me.MigrateWithErrorsOrWaningsCheckbox.Size = New System.Drawing.Size(593, 31)
        Me.MigrateWithErrorsOrWaningsCheckbox.TabIndex = 1
        Me.MigrateWithErrorsOrWaningsCheckbox.Text = resources.GetString("MigrateWithErrorsOrWaningsCheckbox.Text")
        Me.MigrateWithErrorsOrWaningsCheckbox.UseVisualStyleBackColor = True
        Me.MigrateWithErrorsOrWaningsCheckbox.Visible = False
        '
        'CheckedOutFillerPanel
        '
        Me.CheckedOutFillerPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.CheckedOutFillerPanel.Location = New System.Drawing.Point(0, 0)
        Me.CheckedOutFillerPanel.Name = "CheckedOutFillerPanel"
        Me.CheckedOutFillerPanel.Size = New System.Drawing.Size(30, 95)
        Me.CheckedOutFillerPanel.TabIndex = 0
        '
        'CurrentUserCheckedOutGroupBox
        '
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CUCheckinOption)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CULeaveAsIsOption)
        Me.CurrentUserCheckedOutGroupBox.Controls.Add(Me.CUOverwriteOption)
        Me.CurrentUserCheckedOutGroupBox.Location = New System.Drawing.Point(36, 0)
        Me.CurrentUserCheckedOutGroupBox.Name = "CurrentUserCheckedOutGroupBox"
        Me.CurrentUserCheckedOutGroupBox.Size = New System.Drawing.Size(449, 90)
        Me.CurrentUserCheckedOutGroupBox.TabIndex = 2
        Me.CurrentUserCheckedOutGroupBox.TabStop = False
        Me.CurrentUserCheckedOutGroupBox.Text = "What should be done if the selected files are checked out in the Document Library" & _
            "?"
        '
        'CUCheckinOption
        '
        Me.CUCheckinOption.AutoSize = True
        Me.CUCheckinOption.Location = New System.Drawing.Point(21, 67)
        Me.CUCheckinOption.Name = "CUCheckinOption"
        Me.CUCheckinOption.Size = New System.Drawing.Size(181, 17)
        Me.CUCheckinOption.TabIndex = 2
        Me.CUCheckinOption.TabStop = True
        Me.CUCheckinOption.Text = "Check-in the same for all items"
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
        Me.CUOverwriteOption.Text = "Overwrite the same file"
        Me.CUOverwriteOption.UseVisualStyleBackColor = True
        '
        'CheckedOutOptionsPanel
        '
        Me.CheckedOutOptionsPanel.Controls.Add(Me.CurrentUserCheckedOutGroupBox)
        Me.CheckedOutOptionsPanel.Controls.Add(Me.CheckedOutFillerPanel)
        Me.CheckedOutOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckedOutOptionsPanel.Enabled = False
        Me.CheckedOutOptionsPanel.Location = New System.Drawing.Point(0, 123)
        Me.CheckedOutOptionsPanel.Name = "CheckedOutOptionsPanel"
        Me.CheckedOutOptionsPanel.Size = New System.Drawing.Size(630, 95)
        Me.CheckedOutOptionsPanel.TabIndex = 1
        '
        'DisableStreamBufferingCheckBox
        '
        Me.DisableStreamBufferingCheckBox.AutoSize = True
        Me.DisableStreamBufferingCheckBox.Location = New System.Drawing.Point(18, 285)
        Me.DisableStreamBufferingCheckBox.Name = "DisableStreamBufferingCheckBox"
        Me.DisableStreamBufferingCheckBox.Size = New System.Drawing.Size(330, 17)
        Me.DisableStreamBufferingCheckBox.TabIndex = 4
        Me.DisableStreamBufferingCheckBox.Text = "Disable Stream Buffering (if you get ""Not Enough Memory"" error)"
        Me.DisableStreamBufferingCheckBox.UseVisualStyleBackColor = True
        Me.DisableStreamBufferingCheckBox.Visible = False
        '
        'FileOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.DisableStreamBufferingCheckBox)
        Me.Controls.Add(Me.FailSafeSettingsGroupBox)
        Me.Controls.Add(Me.SupressVersionCheckbox)
        Me.Controls.Add(Me.CheckedOutOptionsPanel)
        Me.Controls.Add(Me.FileOptionsPanel)
        Me.HelpTopic = "65"
        Me.Name = "FileSettingsPage"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.ToolTipText = "65a"
        Me.FileOptionsPanel.ResumeLayout(False)
        Me.FileOptionsPanel.PerformLayout()
        Me.appendPanel.ResumeLayout(False)
        Me.appendPanel.PerformLayout()
        Me.prepandPanel.ResumeLayout(False)
        Me.prepandPanel.PerformLayout()
        Me.FailSafeSettingsGroupBox.ResumeLayout(False)
        Me.CurrentUserCheckedOutGroupBox.ResumeLayout(False)
        Me.CurrentUserCheckedOutGroupBox.PerformLayout()
        Me.CheckedOutOptionsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DonotOverwriteFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateNewVersionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FileOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SupressVersionCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents FailSafeSettingsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FileOptionTitleLabel As System.Windows.Forms.Label
    Friend WithEvents CheckedOutFillerPanel As System.Windows.Forms.Panel
    Friend WithEvents CurrentUserCheckedOutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CUCheckinOption As System.Windows.Forms.RadioButton
    Friend WithEvents CULeaveAsIsOption As System.Windows.Forms.RadioButton
    Friend WithEvents CUOverwriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckedOutOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents MigrateWithErrorsOrWaningsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents DisableStreamBufferingCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents prepandPanel As System.Windows.Forms.Panel
    Friend WithEvents CreateNewFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents appendPanel As System.Windows.Forms.Panel
    Friend WithEvents AppendTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrependTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
