Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileOptionsPage
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileOptionsPage))
        Me.DonotOverwriteFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateNewVersionRadioButton = New System.Windows.Forms.RadioButton()
        Me.OverwriteFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.FileOptionsPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblFileSettings = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.appendPanel = New System.Windows.Forms.Panel()
        Me.AppendTextBox = New System.Windows.Forms.TextBox()
        Me.prepandPanel = New System.Windows.Forms.Panel()
        Me.PrependTextBox = New System.Windows.Forms.TextBox()
        Me.CreateNewFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.FileOptionTitleLabel = New System.Windows.Forms.Label()
        Me.SupressVersionCheckbox = New System.Windows.Forms.CheckBox()
        Me.FailSafeSettingsGroupBox = New System.Windows.Forms.GroupBox()
        Me.MigrateWithErrorsOrWaningsCheckbox = New System.Windows.Forms.CheckBox()
        Me.CheckedOutFillerPanel = New System.Windows.Forms.Panel()
        Me.CurrentUserCheckedOutGroupBox = New System.Windows.Forms.GroupBox()
        Me.CUCheckinOption = New System.Windows.Forms.RadioButton()
        Me.CULeaveAsIsOption = New System.Windows.Forms.RadioButton()
        Me.CUOverwriteOption = New System.Windows.Forms.RadioButton()
        Me.CheckedOutOptionsPanel = New System.Windows.Forms.Panel()
        Me.DisableStreamBufferingCheckBox = New System.Windows.Forms.CheckBox()
        Me.FolderOptionsPanel = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FolderAppendTextBox = New System.Windows.Forms.TextBox()
        Me.FolderAppendPanel = New System.Windows.Forms.Panel()
        Me.FolderPrependTextBox = New System.Windows.Forms.TextBox()
        Me.FolderPrependPanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CreateNewFolderRadioButton = New System.Windows.Forms.RadioButton()
        Me.FolderOptionTitleLabel = New System.Windows.Forms.Label()
        Me.DontOverwriteFolderRadioButton = New System.Windows.Forms.RadioButton()
        Me.OverwriteFolderRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblFolderSettings = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileOptionsPanel.SuspendLayout()
        Me.appendPanel.SuspendLayout()
        Me.prepandPanel.SuspendLayout()
        Me.FailSafeSettingsGroupBox.SuspendLayout()
        Me.CurrentUserCheckedOutGroupBox.SuspendLayout()
        Me.CheckedOutOptionsPanel.SuspendLayout()
        Me.FolderOptionsPanel.SuspendLayout()
        Me.FolderAppendPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'DonotOverwriteFileRadioButton
        '
        Me.DonotOverwriteFileRadioButton.AutoSize = True
        Me.DonotOverwriteFileRadioButton.Checked = True
        Me.DonotOverwriteFileRadioButton.Location = New System.Drawing.Point(18, 42)
        Me.DonotOverwriteFileRadioButton.Name = "DonotOverwriteFileRadioButton"
        Me.DonotOverwriteFileRadioButton.Size = New System.Drawing.Size(103, 17)
        Me.DonotOverwriteFileRadioButton.TabIndex = 1
        Me.DonotOverwriteFileRadioButton.TabStop = True
        Me.DonotOverwriteFileRadioButton.Text = "Do Not Copy File"
        Me.DonotOverwriteFileRadioButton.UseVisualStyleBackColor = True
        '
        'CreateNewVersionRadioButton
        '
        Me.CreateNewVersionRadioButton.AutoSize = True
        Me.CreateNewVersionRadioButton.Location = New System.Drawing.Point(18, 111)
        Me.CreateNewVersionRadioButton.Name = "CreateNewVersionRadioButton"
        Me.CreateNewVersionRadioButton.Size = New System.Drawing.Size(116, 17)
        Me.CreateNewVersionRadioButton.TabIndex = 6
        Me.CreateNewVersionRadioButton.TabStop = True
        Me.CreateNewVersionRadioButton.Text = "Create New Version"
        Me.CreateNewVersionRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteFileRadioButton
        '
        Me.OverwriteFileRadioButton.AutoSize = True
        Me.OverwriteFileRadioButton.Location = New System.Drawing.Point(18, 65)
        Me.OverwriteFileRadioButton.Name = "OverwriteFileRadioButton"
        Me.OverwriteFileRadioButton.Size = New System.Drawing.Size(70, 17)
        Me.OverwriteFileRadioButton.TabIndex = 2
        Me.OverwriteFileRadioButton.TabStop = True
        Me.OverwriteFileRadioButton.Text = "Overwrite"
        Me.OverwriteFileRadioButton.UseVisualStyleBackColor = True
        '
        'FileOptionsPanel
        '
        Me.FileOptionsPanel.Controls.Add(Me.GroupBox1)
        Me.FileOptionsPanel.Controls.Add(Me.lblFileSettings)
        Me.FileOptionsPanel.Controls.Add(Me.Label3)
        Me.FileOptionsPanel.Controls.Add(Me.Label2)
        Me.FileOptionsPanel.Controls.Add(Me.appendPanel)
        Me.FileOptionsPanel.Controls.Add(Me.prepandPanel)
        Me.FileOptionsPanel.Controls.Add(Me.CreateNewFileRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.FileOptionTitleLabel)
        Me.FileOptionsPanel.Controls.Add(Me.DonotOverwriteFileRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.OverwriteFileRadioButton)
        Me.FileOptionsPanel.Controls.Add(Me.CreateNewVersionRadioButton)
        Me.FileOptionsPanel.Location = New System.Drawing.Point(0, 125)
        Me.FileOptionsPanel.Name = "FileOptionsPanel"
        Me.FileOptionsPanel.Size = New System.Drawing.Size(630, 134)
        Me.FileOptionsPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(84, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(545, 3)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        '
        'lblFileSettings
        '
        Me.lblFileSettings.AutoSize = True
        Me.lblFileSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileSettings.Location = New System.Drawing.Point(2, 4)
        Me.lblFileSettings.Name = "lblFileSettings"
        Me.lblFileSettings.Size = New System.Drawing.Size(79, 13)
        Me.lblFileSettings.TabIndex = 24
        Me.lblFileSettings.Text = "File Settings:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(352, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Prepend filename with:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(473, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 19)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Append filename with:"
        '
        'appendPanel
        '
        Me.appendPanel.Controls.Add(Me.AppendTextBox)
        Me.appendPanel.Location = New System.Drawing.Point(479, 84)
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
        Me.AppendTextBox.Size = New System.Drawing.Size(100, 20)
        Me.AppendTextBox.TabIndex = 5
        '
        'prepandPanel
        '
        Me.prepandPanel.Controls.Add(Me.PrependTextBox)
        Me.prepandPanel.Location = New System.Drawing.Point(244, 85)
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
        Me.PrependTextBox.Size = New System.Drawing.Size(100, 20)
        Me.PrependTextBox.TabIndex = 4
        '
        'CreateNewFileRadioButton
        '
        Me.CreateNewFileRadioButton.AutoSize = True
        Me.CreateNewFileRadioButton.Location = New System.Drawing.Point(18, 88)
        Me.CreateNewFileRadioButton.Name = "CreateNewFileRadioButton"
        Me.CreateNewFileRadioButton.Size = New System.Drawing.Size(202, 17)
        Me.CreateNewFileRadioButton.TabIndex = 3
        Me.CreateNewFileRadioButton.TabStop = True
        Me.CreateNewFileRadioButton.Text = "Do not overwrite; instead create new"
        Me.CreateNewFileRadioButton.UseVisualStyleBackColor = True
        '
        'FileOptionTitleLabel
        '
        Me.FileOptionTitleLabel.AutoSize = True
        Me.FileOptionTitleLabel.Location = New System.Drawing.Point(5, 22)
        Me.FileOptionTitleLabel.Name = "FileOptionTitleLabel"
        Me.FileOptionTitleLabel.Size = New System.Drawing.Size(327, 13)
        Me.FileOptionTitleLabel.TabIndex = 0
        Me.FileOptionTitleLabel.Text = "When files being migrated already exist at the destination location:"
        '
        'SupressVersionCheckbox
        '
        Me.SupressVersionCheckbox.AutoSize = True
        Me.SupressVersionCheckbox.Location = New System.Drawing.Point(356, 221)
        Me.SupressVersionCheckbox.Name = "SupressVersionCheckbox"
        Me.SupressVersionCheckbox.Size = New System.Drawing.Size(266, 17)
        Me.SupressVersionCheckbox.TabIndex = 3
        Me.SupressVersionCheckbox.Text = "Do not add version even if destination is versioned"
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
        Me.CurrentUserCheckedOutGroupBox.TabIndex = 7
        Me.CurrentUserCheckedOutGroupBox.TabStop = False
        Me.CurrentUserCheckedOutGroupBox.Text = "When files are locked by current user"
        '
        'CUCheckinOption
        '
        Me.CUCheckinOption.AutoSize = True
        Me.CUCheckinOption.Location = New System.Drawing.Point(21, 67)
        Me.CUCheckinOption.Name = "CUCheckinOption"
        Me.CUCheckinOption.Size = New System.Drawing.Size(181, 17)
        Me.CUCheckinOption.TabIndex = 10
        Me.CUCheckinOption.TabStop = True
        Me.CUCheckinOption.Text = "Check in the file after migrating."
        Me.CUCheckinOption.UseVisualStyleBackColor = True
        '
        'CULeaveAsIsOption
        '
        Me.CULeaveAsIsOption.AutoSize = True
        Me.CULeaveAsIsOption.Checked = True
        Me.CULeaveAsIsOption.Location = New System.Drawing.Point(21, 21)
        Me.CULeaveAsIsOption.Name = "CULeaveAsIsOption"
        Me.CULeaveAsIsOption.Size = New System.Drawing.Size(79, 17)
        Me.CULeaveAsIsOption.TabIndex = 8
        Me.CULeaveAsIsOption.TabStop = True
        Me.CULeaveAsIsOption.Text = "Leave as is."
        Me.CULeaveAsIsOption.UseVisualStyleBackColor = True
        '
        'CUOverwriteOption
        '
        Me.CUOverwriteOption.AutoSize = True
        Me.CUOverwriteOption.Location = New System.Drawing.Point(21, 44)
        Me.CUOverwriteOption.Name = "CUOverwriteOption"
        Me.CUOverwriteOption.Size = New System.Drawing.Size(143, 17)
        Me.CUOverwriteOption.TabIndex = 9
        Me.CUOverwriteOption.TabStop = True
        Me.CUOverwriteOption.Text = "Overwrite the check out."
        Me.CUOverwriteOption.UseVisualStyleBackColor = True
        '
        'CheckedOutOptionsPanel
        '
        Me.CheckedOutOptionsPanel.Controls.Add(Me.CurrentUserCheckedOutGroupBox)
        Me.CheckedOutOptionsPanel.Controls.Add(Me.CheckedOutFillerPanel)
        Me.CheckedOutOptionsPanel.Enabled = False
        Me.CheckedOutOptionsPanel.Location = New System.Drawing.Point(0, 261)
        Me.CheckedOutOptionsPanel.Name = "CheckedOutOptionsPanel"
        Me.CheckedOutOptionsPanel.Size = New System.Drawing.Size(630, 95)
        Me.CheckedOutOptionsPanel.TabIndex = 1
        '
        'DisableStreamBufferingCheckBox
        '
        Me.DisableStreamBufferingCheckBox.AutoSize = True
        Me.DisableStreamBufferingCheckBox.Location = New System.Drawing.Point(18, 285)
        Me.DisableStreamBufferingCheckBox.Name = "DisableStreamBufferingCheckBox"
        Me.DisableStreamBufferingCheckBox.Size = New System.Drawing.Size(320, 17)
        Me.DisableStreamBufferingCheckBox.TabIndex = 4
        Me.DisableStreamBufferingCheckBox.Text = "Check in copied files immediately instead of bulk loading. (File Upload)"
        Me.DisableStreamBufferingCheckBox.UseVisualStyleBackColor = True
        Me.DisableStreamBufferingCheckBox.Visible = False
        '
        'FolderOptionsPanel
        '
        Me.FolderOptionsPanel.Controls.Add(Me.Label4)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderAppendPanel)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderPrependTextBox)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderPrependPanel)
        Me.FolderOptionsPanel.Controls.Add(Me.Label1)
        Me.FolderOptionsPanel.Controls.Add(Me.CreateNewFolderRadioButton)
        Me.FolderOptionsPanel.Controls.Add(Me.FolderOptionTitleLabel)
        Me.FolderOptionsPanel.Controls.Add(Me.DontOverwriteFolderRadioButton)
        Me.FolderOptionsPanel.Controls.Add(Me.OverwriteFolderRadioButton)
        Me.FolderOptionsPanel.Controls.Add(Me.GroupBox4)
        Me.FolderOptionsPanel.Controls.Add(Me.lblFolderSettings)
        Me.FolderOptionsPanel.Location = New System.Drawing.Point(0, 0)
        Me.FolderOptionsPanel.Name = "FolderOptionsPanel"
        Me.FolderOptionsPanel.Size = New System.Drawing.Size(630, 128)
        Me.FolderOptionsPanel.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(480, 109)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(137, 13)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Append filename with:"
        '
        'FolderAppendTextBox
        '
        Me.FolderAppendTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAppendTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAppendTextBox.Name = "FolderAppendTextBox"
        Me.FolderAppendTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FolderAppendTextBox.TabIndex = 26
        '
        'FolderAppendPanel
        '
        Me.FolderAppendPanel.Controls.Add(Me.FolderAppendTextBox)
        Me.FolderAppendPanel.Location = New System.Drawing.Point(485, 84)
        Me.FolderAppendPanel.Name = "FolderAppendPanel"
        Me.FolderAppendPanel.Size = New System.Drawing.Size(100, 21)
        Me.FolderAppendPanel.TabIndex = 28
        '
        'FolderPrependTextBox
        '
        Me.FolderPrependTextBox.Location = New System.Drawing.Point(245, 85)
        Me.FolderPrependTextBox.Name = "FolderPrependTextBox"
        Me.FolderPrependTextBox.Size = New System.Drawing.Size(100, 20)
        Me.FolderPrependTextBox.TabIndex = 24
        '
        'FolderPrependPanel
        '
        Me.FolderPrependPanel.Location = New System.Drawing.Point(245, 84)
        Me.FolderPrependPanel.Name = "FolderPrependPanel"
        Me.FolderPrependPanel.Size = New System.Drawing.Size(100, 22)
        Me.FolderPrependPanel.TabIndex = 27
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(351, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Prepend filename with:"
        '
        'CreateNewFolderRadioButton
        '
        Me.CreateNewFolderRadioButton.AutoSize = True
        Me.CreateNewFolderRadioButton.Location = New System.Drawing.Point(18, 89)
        Me.CreateNewFolderRadioButton.Name = "CreateNewFolderRadioButton"
        Me.CreateNewFolderRadioButton.Size = New System.Drawing.Size(215, 17)
        Me.CreateNewFolderRadioButton.TabIndex = 23
        Me.CreateNewFolderRadioButton.TabStop = True
        Me.CreateNewFolderRadioButton.Text = "Do not overwrite; instead create new "
        Me.CreateNewFolderRadioButton.UseVisualStyleBackColor = True
        '
        'FolderOptionTitleLabel
        '
        Me.FolderOptionTitleLabel.AutoSize = True
        Me.FolderOptionTitleLabel.Location = New System.Drawing.Point(5, 24)
        Me.FolderOptionTitleLabel.Name = "FolderOptionTitleLabel"
        Me.FolderOptionTitleLabel.Size = New System.Drawing.Size(340, 13)
        Me.FolderOptionTitleLabel.TabIndex = 22
        Me.FolderOptionTitleLabel.Text = "When folders being migrated already exist at the destination location"
        '
        'DontOverwriteFolderRadioButton
        '
        Me.DontOverwriteFolderRadioButton.AutoSize = True
        Me.DontOverwriteFolderRadioButton.Checked = True
        Me.DontOverwriteFolderRadioButton.Location = New System.Drawing.Point(18, 44)
        Me.DontOverwriteFolderRadioButton.Name = "DontOverwriteFolderRadioButton"
        Me.DontOverwriteFolderRadioButton.Size = New System.Drawing.Size(137, 17)
        Me.DontOverwriteFolderRadioButton.TabIndex = 18
        Me.DontOverwriteFolderRadioButton.TabStop = True
        Me.DontOverwriteFolderRadioButton.Text = "Do Not Migrate Folder"
        Me.DontOverwriteFolderRadioButton.UseVisualStyleBackColor = True
        '
        'OverwriteFolderRadioButton
        '
        Me.OverwriteFolderRadioButton.AutoSize = True
        Me.OverwriteFolderRadioButton.Location = New System.Drawing.Point(18, 67)
        Me.OverwriteFolderRadioButton.Name = "OverwriteFolderRadioButton"
        Me.OverwriteFolderRadioButton.Size = New System.Drawing.Size(104, 17)
        Me.OverwriteFolderRadioButton.TabIndex = 19
        Me.OverwriteFolderRadioButton.Text = "Overwrite Folder"
        Me.OverwriteFolderRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(101, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(535, 3)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        '
        'lblFolderSettings
        '
        Me.lblFolderSettings.AutoSize = True
        Me.lblFolderSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolderSettings.Location = New System.Drawing.Point(3, 6)
        Me.lblFolderSettings.Name = "lblFolderSettings"
        Me.lblFolderSettings.Size = New System.Drawing.Size(95, 13)
        Me.lblFolderSettings.TabIndex = 20
        Me.lblFolderSettings.Text = "Folder Settings:"
        '
        'FileOptionsPage
        '
        Me.Controls.Add(Me.FolderOptionsPanel)
        Me.Controls.Add(Me.CheckedOutOptionsPanel)
        Me.Controls.Add(Me.FileOptionsPanel)
        Me.Controls.Add(Me.FailSafeSettingsGroupBox)
        Me.Controls.Add(Me.SupressVersionCheckbox)
        Me.Controls.Add(Me.DisableStreamBufferingCheckBox)
        Me.Description = "Specify how files should be imported when they already exist at the destination l" & _
            "ocation in SharePoint."
        Me.Name = "FileOptionsPage"
        Me.Size = New System.Drawing.Size(630, 360)
        Me.Title = "File and Folder Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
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
        Me.FolderOptionsPanel.ResumeLayout(False)
        Me.FolderOptionsPanel.PerformLayout()
        Me.FolderAppendPanel.ResumeLayout(False)
        Me.FolderAppendPanel.PerformLayout()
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
    Friend WithEvents FolderOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents DontOverwriteFolderRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteFolderRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFolderSettings As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileSettings As System.Windows.Forms.Label
    Friend WithEvents FolderOptionTitleLabel As System.Windows.Forms.Label
    Friend WithEvents CreateNewFolderRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FolderAppendTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FolderPrependTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderAppendPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderPrependPanel As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
