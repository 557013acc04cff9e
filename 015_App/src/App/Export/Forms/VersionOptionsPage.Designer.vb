Imports System.ComponentModel
Imports WizardViews
Imports Pelvera.SPListX
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Application

Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VersionOptionsPage
    Inherits WizardPageBase

    'UserControl overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.LatestVersionOption = New System.Windows.Forms.RadioButton
        Me.AllVersionsOption = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.VersionSettingsPanel = New System.Windows.Forms.Panel
        Me.LatestVersionFolderPanel = New System.Windows.Forms.Panel
        Me.LatestFolderNamePanel = New System.Windows.Forms.Panel
        Me.LatestVersionPictureBox = New System.Windows.Forms.PictureBox
        Me.LatestVersionFolderNameTextBox = New System.Windows.Forms.TextBox
        Me.LatestVersionFolderNameButton = New System.Windows.Forms.Button
        Me.LatestCreateRadioButton = New System.Windows.Forms.RadioButton
        Me.LatestDoNotCreateRadioButton = New System.Windows.Forms.RadioButton
        Me.FileVersionPanel = New System.Windows.Forms.Panel
        Me.VersionFileNamePanel = New System.Windows.Forms.Panel
        Me.AlternateFileMaskPictureBox = New System.Windows.Forms.PictureBox
        Me.showAlternateVersionFileNameMaskButton = New System.Windows.Forms.Button
        Me.VersionFileNameMaskTextBox = New System.Windows.Forms.TextBox
        Me.VersionFolderNamePanel = New System.Windows.Forms.Panel
        Me.VersionFolderNamePictureBox = New System.Windows.Forms.PictureBox
        Me.VersionFolderNameTextBox = New System.Windows.Forms.TextBox
        Me.showVersionFolderMaskButton = New System.Windows.Forms.Button
        Me.VersionFolderPanel = New System.Windows.Forms.Panel
        Me.CreateFolderRadioButton = New System.Windows.Forms.RadioButton
        Me.DoNotCreateFolderRadioButton = New System.Windows.Forms.RadioButton
        Me.ExportVersionFileRadioButton = New System.Windows.Forms.RadioButton
        Me.ExportVersionFolderRadioButton = New System.Windows.Forms.RadioButton
        Me.FileVersionHandlingLabel = New System.Windows.Forms.Label
        Me.MajorVersionOption = New System.Windows.Forms.RadioButton
        Me.EndDateCheckBox = New System.Windows.Forms.CheckBox
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.VersionEndDateLabel = New System.Windows.Forms.Label
        Me.VersionStartDateLabel = New System.Windows.Forms.Label
        Me.VersionDateRangeOption = New System.Windows.Forms.RadioButton
        Me.VersionEndTextBox = New System.Windows.Forms.TextBox
        Me.VersionEndLabel = New System.Windows.Forms.Label
        Me.VersionStartTextBox = New System.Windows.Forms.TextBox
        Me.VersionStartLabel = New System.Windows.Forms.Label
        Me.VersionRangeOption = New System.Windows.Forms.RadioButton
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VersionSettingsPanel.SuspendLayout()
        Me.LatestVersionFolderPanel.SuspendLayout()
        Me.LatestFolderNamePanel.SuspendLayout()
        CType(Me.LatestVersionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileVersionPanel.SuspendLayout()
        Me.VersionFileNamePanel.SuspendLayout()
        CType(Me.AlternateFileMaskPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VersionFolderNamePanel.SuspendLayout()
        CType(Me.VersionFolderNamePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VersionFolderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LatestVersionOption
        '
        Me.LatestVersionOption.AutoSize = True
        Me.LatestVersionOption.Location = New System.Drawing.Point(55, 124)
        Me.LatestVersionOption.Name = "LatestVersionOption"
        Me.LatestVersionOption.Size = New System.Drawing.Size(113, 17)
        Me.LatestVersionOption.TabIndex = 5
        Me.LatestVersionOption.Text = "Latest version only"
        Me.LatestVersionOption.UseVisualStyleBackColor = True
        '
        'AllVersionsOption
        '
        Me.AllVersionsOption.AutoSize = True
        Me.AllVersionsOption.Checked = True
        Me.AllVersionsOption.Location = New System.Drawing.Point(55, 31)
        Me.AllVersionsOption.Name = "AllVersionsOption"
        Me.AllVersionsOption.Size = New System.Drawing.Size(78, 17)
        Me.AllVersionsOption.TabIndex = 1
        Me.AllVersionsOption.TabStop = True
        Me.AllVersionsOption.Text = "All versions"
        Me.AllVersionsOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Version settings:"
        '
        'VersionSettingsPanel
        '
        Me.VersionSettingsPanel.Controls.Add(Me.LatestVersionFolderPanel)
        Me.VersionSettingsPanel.Controls.Add(Me.FileVersionPanel)
        Me.VersionSettingsPanel.Controls.Add(Me.FileVersionHandlingLabel)
        Me.VersionSettingsPanel.Controls.Add(Me.MajorVersionOption)
        Me.VersionSettingsPanel.Controls.Add(Me.EndDateCheckBox)
        Me.VersionSettingsPanel.Controls.Add(Me.dtpEndDate)
        Me.VersionSettingsPanel.Controls.Add(Me.dtpStartDate)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionEndDateLabel)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionStartDateLabel)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionDateRangeOption)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionEndTextBox)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionEndLabel)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionStartTextBox)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionStartLabel)
        Me.VersionSettingsPanel.Controls.Add(Me.VersionRangeOption)
        Me.VersionSettingsPanel.Controls.Add(Me.LatestVersionOption)
        Me.VersionSettingsPanel.Controls.Add(Me.AllVersionsOption)
        Me.VersionSettingsPanel.Controls.Add(Me.Label1)
        Me.VersionSettingsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VersionSettingsPanel.Location = New System.Drawing.Point(0, 0)
        Me.VersionSettingsPanel.Name = "VersionSettingsPanel"
        Me.VersionSettingsPanel.Size = New System.Drawing.Size(649, 300)
        Me.VersionSettingsPanel.TabIndex = 0
        '
        'LatestVersionFolderPanel
        '
        Me.LatestVersionFolderPanel.Controls.Add(Me.LatestFolderNamePanel)
        Me.LatestVersionFolderPanel.Controls.Add(Me.LatestCreateRadioButton)
        Me.LatestVersionFolderPanel.Controls.Add(Me.LatestDoNotCreateRadioButton)
        Me.LatestVersionFolderPanel.Location = New System.Drawing.Point(46, 175)
        Me.LatestVersionFolderPanel.Name = "LatestVersionFolderPanel"
        Me.LatestVersionFolderPanel.Size = New System.Drawing.Size(570, 56)
        Me.LatestVersionFolderPanel.TabIndex = 11
        '
        'LatestFolderNamePanel
        '
        Me.LatestFolderNamePanel.Controls.Add(Me.LatestVersionPictureBox)
        Me.LatestFolderNamePanel.Controls.Add(Me.LatestVersionFolderNameTextBox)
        Me.LatestFolderNamePanel.Controls.Add(Me.LatestVersionFolderNameButton)
        Me.LatestFolderNamePanel.Location = New System.Drawing.Point(264, 17)
        Me.LatestFolderNamePanel.Name = "LatestFolderNamePanel"
        Me.LatestFolderNamePanel.Size = New System.Drawing.Size(293, 37)
        Me.LatestFolderNamePanel.TabIndex = 155
        '
        'LatestVersionPictureBox
        '
        Me.LatestVersionPictureBox.Location = New System.Drawing.Point(254, 11)
        Me.LatestVersionPictureBox.Name = "LatestVersionPictureBox"
        Me.LatestVersionPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.LatestVersionPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LatestVersionPictureBox.TabIndex = 152
        Me.LatestVersionPictureBox.TabStop = False
        Me.BaloonTip.SetToolTip(Me.LatestVersionPictureBox, "The latest version folder name can contain both internal and external fields. Let" & _
                "'s have a look at an example for an external field: minutes of the meeting-{#O=t" & _
                "ext:Meeting}-{Date(MM-dd)}{#M=version:Major:Version}.{#M=file:extension}")
        '
        'LatestVersionFolderNameTextBox
        '
        Me.LatestVersionFolderNameTextBox.Location = New System.Drawing.Point(3, 8)
        Me.LatestVersionFolderNameTextBox.Name = "LatestVersionFolderNameTextBox"
        Me.LatestVersionFolderNameTextBox.Size = New System.Drawing.Size(213, 20)
        Me.LatestVersionFolderNameTextBox.TabIndex = 153
        Me.LatestVersionFolderNameTextBox.Text = "{Folder}"
        '
        'LatestVersionFolderNameButton
        '
        Me.LatestVersionFolderNameButton.Location = New System.Drawing.Point(222, 6)
        Me.LatestVersionFolderNameButton.Name = "LatestVersionFolderNameButton"
        Me.LatestVersionFolderNameButton.Size = New System.Drawing.Size(28, 23)
        Me.LatestVersionFolderNameButton.TabIndex = 151
        Me.LatestVersionFolderNameButton.Text = "..."
        Me.LatestVersionFolderNameButton.UseVisualStyleBackColor = True
        '
        'LatestCreateRadioButton
        '
        Me.LatestCreateRadioButton.AutoSize = True
        Me.LatestCreateRadioButton.Location = New System.Drawing.Point(9, 26)
        Me.LatestCreateRadioButton.Name = "LatestCreateRadioButton"
        Me.LatestCreateRadioButton.Size = New System.Drawing.Size(251, 17)
        Me.LatestCreateRadioButton.TabIndex = 150
        Me.LatestCreateRadioButton.Text = "Create a separate folder for the latest version"
        Me.LatestCreateRadioButton.UseVisualStyleBackColor = True
        '
        'LatestDoNotCreateRadioButton
        '
        Me.LatestDoNotCreateRadioButton.AutoSize = True
        Me.LatestDoNotCreateRadioButton.Checked = True
        Me.LatestDoNotCreateRadioButton.Location = New System.Drawing.Point(9, 3)
        Me.LatestDoNotCreateRadioButton.Name = "LatestDoNotCreateRadioButton"
        Me.LatestDoNotCreateRadioButton.Size = New System.Drawing.Size(176, 17)
        Me.LatestDoNotCreateRadioButton.TabIndex = 149
        Me.LatestDoNotCreateRadioButton.TabStop = True
        Me.LatestDoNotCreateRadioButton.Text = "Do not create folder structure"
        Me.LatestDoNotCreateRadioButton.UseVisualStyleBackColor = True
        '
        'FileVersionPanel
        '
        Me.FileVersionPanel.Controls.Add(Me.VersionFileNamePanel)
        Me.FileVersionPanel.Controls.Add(Me.VersionFolderNamePanel)
        Me.FileVersionPanel.Controls.Add(Me.VersionFolderPanel)
        Me.FileVersionPanel.Controls.Add(Me.ExportVersionFileRadioButton)
        Me.FileVersionPanel.Controls.Add(Me.ExportVersionFolderRadioButton)
        Me.FileVersionPanel.Location = New System.Drawing.Point(0, 177)
        Me.FileVersionPanel.Name = "FileVersionPanel"
        Me.FileVersionPanel.Size = New System.Drawing.Size(649, 121)
        Me.FileVersionPanel.TabIndex = 93
        '
        'VersionFileNamePanel
        '
        Me.VersionFileNamePanel.Controls.Add(Me.AlternateFileMaskPictureBox)
        Me.VersionFileNamePanel.Controls.Add(Me.showAlternateVersionFileNameMaskButton)
        Me.VersionFileNamePanel.Controls.Add(Me.VersionFileNameMaskTextBox)
        Me.VersionFileNamePanel.Location = New System.Drawing.Point(321, 76)
        Me.VersionFileNamePanel.Name = "VersionFileNamePanel"
        Me.VersionFileNamePanel.Size = New System.Drawing.Size(325, 29)
        Me.VersionFileNamePanel.TabIndex = 134
        '
        'AlternateFileMaskPictureBox
        '
        Me.AlternateFileMaskPictureBox.Location = New System.Drawing.Point(288, 7)
        Me.AlternateFileMaskPictureBox.Name = "AlternateFileMaskPictureBox"
        Me.AlternateFileMaskPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.AlternateFileMaskPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.AlternateFileMaskPictureBox.TabIndex = 121
        Me.AlternateFileMaskPictureBox.TabStop = False
        Me.BaloonTip.SetToolTip(Me.AlternateFileMaskPictureBox, "The file name mask is used for constructing the version file name. This can inclu" & _
                "de both internal and external fields. For example: minutes_of_meeting-{#O=text:M" & _
                "eeting}-{Date(MM-dd)}{#M=version:Major:Versio.{#M=file:extension}")
        '
        'showAlternateVersionFileNameMaskButton
        '
        Me.showAlternateVersionFileNameMaskButton.Location = New System.Drawing.Point(257, 3)
        Me.showAlternateVersionFileNameMaskButton.Name = "showAlternateVersionFileNameMaskButton"
        Me.showAlternateVersionFileNameMaskButton.Size = New System.Drawing.Size(28, 23)
        Me.showAlternateVersionFileNameMaskButton.TabIndex = 120
        Me.showAlternateVersionFileNameMaskButton.Text = "..."
        Me.showAlternateVersionFileNameMaskButton.UseVisualStyleBackColor = True
        '
        'VersionFileNameMaskTextBox
        '
        Me.VersionFileNameMaskTextBox.Location = New System.Drawing.Point(8, 4)
        Me.VersionFileNameMaskTextBox.Name = "VersionFileNameMaskTextBox"
        Me.VersionFileNameMaskTextBox.Size = New System.Drawing.Size(243, 20)
        Me.VersionFileNameMaskTextBox.TabIndex = 119
        Me.VersionFileNameMaskTextBox.Text = "{OriginalFileName}"
        '
        'VersionFolderNamePanel
        '
        Me.VersionFolderNamePanel.Controls.Add(Me.VersionFolderNamePictureBox)
        Me.VersionFolderNamePanel.Controls.Add(Me.VersionFolderNameTextBox)
        Me.VersionFolderNamePanel.Controls.Add(Me.showVersionFolderMaskButton)
        Me.VersionFolderNamePanel.Location = New System.Drawing.Point(329, 1)
        Me.VersionFolderNamePanel.Name = "VersionFolderNamePanel"
        Me.VersionFolderNamePanel.Size = New System.Drawing.Size(317, 25)
        Me.VersionFolderNamePanel.TabIndex = 133
        '
        'VersionFolderNamePictureBox
        '
        Me.VersionFolderNamePictureBox.Location = New System.Drawing.Point(280, 4)
        Me.VersionFolderNamePictureBox.Name = "VersionFolderNamePictureBox"
        Me.VersionFolderNamePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.VersionFolderNamePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.VersionFolderNamePictureBox.TabIndex = 133
        Me.VersionFolderNamePictureBox.TabStop = False
        Me.BaloonTip.SetToolTip(Me.VersionFolderNamePictureBox, "The alternate file version folder name can contain both internal and external fiel" & _
                "ds")
        '
        'VersionFolderNameTextBox
        '
        Me.VersionFolderNameTextBox.Location = New System.Drawing.Point(0, 2)
        Me.VersionFolderNameTextBox.Name = "VersionFolderNameTextBox"
        Me.VersionFolderNameTextBox.Size = New System.Drawing.Size(243, 20)
        Me.VersionFolderNameTextBox.TabIndex = 134
        Me.VersionFolderNameTextBox.Text = "{Folder}"
        '
        'showVersionFolderMaskButton
        '
        Me.showVersionFolderMaskButton.Location = New System.Drawing.Point(249, 0)
        Me.showVersionFolderMaskButton.Name = "showVersionFolderMaskButton"
        Me.showVersionFolderMaskButton.Size = New System.Drawing.Size(28, 23)
        Me.showVersionFolderMaskButton.TabIndex = 132
        Me.showVersionFolderMaskButton.Text = "..."
        Me.showVersionFolderMaskButton.UseVisualStyleBackColor = True
        '
        'VersionFolderPanel
        '
        Me.VersionFolderPanel.Controls.Add(Me.CreateFolderRadioButton)
        Me.VersionFolderPanel.Controls.Add(Me.DoNotCreateFolderRadioButton)
        Me.VersionFolderPanel.Location = New System.Drawing.Point(89, 27)
        Me.VersionFolderPanel.Name = "VersionFolderPanel"
        Me.VersionFolderPanel.Size = New System.Drawing.Size(557, 46)
        Me.VersionFolderPanel.TabIndex = 132
        '
        'CreateFolderRadioButton
        '
        Me.CreateFolderRadioButton.AutoSize = True
        Me.CreateFolderRadioButton.Location = New System.Drawing.Point(9, 26)
        Me.CreateFolderRadioButton.Name = "CreateFolderRadioButton"
        Me.CreateFolderRadioButton.Size = New System.Drawing.Size(262, 17)
        Me.CreateFolderRadioButton.TabIndex = 150
        Me.CreateFolderRadioButton.Text = "Create a separate folder for each file version"
        Me.CreateFolderRadioButton.UseVisualStyleBackColor = True
        '
        'DoNotCreateFolderRadioButton
        '
        Me.DoNotCreateFolderRadioButton.AutoSize = True
        Me.DoNotCreateFolderRadioButton.Checked = True
        Me.DoNotCreateFolderRadioButton.Location = New System.Drawing.Point(9, 3)
        Me.DoNotCreateFolderRadioButton.Name = "DoNotCreateFolderRadioButton"
        Me.DoNotCreateFolderRadioButton.Size = New System.Drawing.Size(176, 17)
        Me.DoNotCreateFolderRadioButton.TabIndex = 149
        Me.DoNotCreateFolderRadioButton.TabStop = True
        Me.DoNotCreateFolderRadioButton.Text = "Do not create folder structure"
        Me.DoNotCreateFolderRadioButton.UseVisualStyleBackColor = True
        '
        'ExportVersionFileRadioButton
        '
        Me.ExportVersionFileRadioButton.AutoSize = True
        Me.ExportVersionFileRadioButton.Location = New System.Drawing.Point(55, 81)
        Me.ExportVersionFileRadioButton.Name = "ExportVersionFileRadioButton"
        Me.ExportVersionFileRadioButton.Size = New System.Drawing.Size(263, 17)
        Me.ExportVersionFileRadioButton.TabIndex = 130
        Me.ExportVersionFileRadioButton.Text = "Export each version as an alternate version file"
        Me.ExportVersionFileRadioButton.UseVisualStyleBackColor = True
        '
        'ExportVersionFolderRadioButton
        '
        Me.ExportVersionFolderRadioButton.AutoSize = True
        Me.ExportVersionFolderRadioButton.Checked = True
        Me.ExportVersionFolderRadioButton.Location = New System.Drawing.Point(55, 4)
        Me.ExportVersionFolderRadioButton.Name = "ExportVersionFolderRadioButton"
        Me.ExportVersionFolderRadioButton.Size = New System.Drawing.Size(271, 17)
        Me.ExportVersionFolderRadioButton.TabIndex = 131
        Me.ExportVersionFolderRadioButton.TabStop = True
        Me.ExportVersionFolderRadioButton.Text = "Export each version to separate folder hierarchy"
        Me.ExportVersionFolderRadioButton.UseVisualStyleBackColor = True
        '
        'FileVersionHandlingLabel
        '
        Me.FileVersionHandlingLabel.AutoSize = True
        Me.FileVersionHandlingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileVersionHandlingLabel.Location = New System.Drawing.Point(3, 154)
        Me.FileVersionHandlingLabel.Name = "FileVersionHandlingLabel"
        Me.FileVersionHandlingLabel.Size = New System.Drawing.Size(218, 13)
        Me.FileVersionHandlingLabel.TabIndex = 92
        Me.FileVersionHandlingLabel.Text = "Physical file version handling settings :"
        '
        'MajorVersionOption
        '
        Me.MajorVersionOption.AutoSize = True
        Me.MajorVersionOption.Location = New System.Drawing.Point(55, 101)
        Me.MajorVersionOption.Name = "MajorVersionOption"
        Me.MajorVersionOption.Size = New System.Drawing.Size(147, 17)
        Me.MajorVersionOption.TabIndex = 4
        Me.MajorVersionOption.Text = "Major version (published)"
        Me.MajorVersionOption.UseVisualStyleBackColor = True
        '
        'EndDateCheckBox
        '
        Me.EndDateCheckBox.AutoSize = True
        Me.EndDateCheckBox.Enabled = False
        Me.EndDateCheckBox.Location = New System.Drawing.Point(350, 81)
        Me.EndDateCheckBox.Name = "EndDateCheckBox"
        Me.EndDateCheckBox.Size = New System.Drawing.Size(15, 14)
        Me.EndDateCheckBox.TabIndex = 9
        Me.EndDateCheckBox.UseVisualStyleBackColor = True
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Enabled = False
        Me.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEndDate.Location = New System.Drawing.Point(403, 78)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(78, 20)
        Me.dtpEndDate.TabIndex = 10
        Me.dtpEndDate.Value = New Date(2010, 10, 7, 0, 0, 0, 0)
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Enabled = False
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStartDate.Location = New System.Drawing.Point(260, 78)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(78, 20)
        Me.dtpStartDate.TabIndex = 8
        Me.dtpStartDate.Value = New Date(2010, 10, 7, 0, 0, 0, 0)
        '
        'VersionEndDateLabel
        '
        Me.VersionEndDateLabel.AutoSize = True
        Me.VersionEndDateLabel.Enabled = False
        Me.VersionEndDateLabel.Location = New System.Drawing.Point(371, 81)
        Me.VersionEndDateLabel.Name = "VersionEndDateLabel"
        Me.VersionEndDateLabel.Size = New System.Drawing.Size(29, 13)
        Me.VersionEndDateLabel.TabIndex = 21
        Me.VersionEndDateLabel.Text = "End :"
        '
        'VersionStartDateLabel
        '
        Me.VersionStartDateLabel.AutoSize = True
        Me.VersionStartDateLabel.Enabled = False
        Me.VersionStartDateLabel.Location = New System.Drawing.Point(219, 82)
        Me.VersionStartDateLabel.Name = "VersionStartDateLabel"
        Me.VersionStartDateLabel.Size = New System.Drawing.Size(32, 13)
        Me.VersionStartDateLabel.TabIndex = 20
        Me.VersionStartDateLabel.Text = "Start :"
        '
        'VersionDateRangeOption
        '
        Me.VersionDateRangeOption.AutoSize = True
        Me.VersionDateRangeOption.Location = New System.Drawing.Point(55, 77)
        Me.VersionDateRangeOption.Name = "VersionDateRangeOption"
        Me.VersionDateRangeOption.Size = New System.Drawing.Size(149, 17)
        Me.VersionDateRangeOption.TabIndex = 3
        Me.VersionDateRangeOption.Text = "Version date range option :"
        Me.VersionDateRangeOption.UseVisualStyleBackColor = True
        '
        'VersionEndTextBox
        '
        Me.VersionEndTextBox.Enabled = False
        Me.VersionEndTextBox.Location = New System.Drawing.Point(403, 53)
        Me.VersionEndTextBox.Name = "VersionEndTextBox"
        Me.VersionEndTextBox.Size = New System.Drawing.Size(78, 20)
        Me.VersionEndTextBox.TabIndex = 7
        '
        'VersionEndLabel
        '
        Me.VersionEndLabel.AutoSize = True
        Me.VersionEndLabel.Enabled = False
        Me.VersionEndLabel.Location = New System.Drawing.Point(371, 56)
        Me.VersionEndLabel.Name = "VersionEndLabel"
        Me.VersionEndLabel.Size = New System.Drawing.Size(29, 13)
        Me.VersionEndLabel.TabIndex = 22
        Me.VersionEndLabel.Text = "End :"
        '
        'VersionStartTextBox
        '
        Me.VersionStartTextBox.Enabled = False
        Me.VersionStartTextBox.Location = New System.Drawing.Point(260, 53)
        Me.VersionStartTextBox.Name = "VersionStartTextBox"
        Me.VersionStartTextBox.Size = New System.Drawing.Size(78, 20)
        Me.VersionStartTextBox.TabIndex = 6
        '
        'VersionStartLabel
        '
        Me.VersionStartLabel.AutoSize = True
        Me.VersionStartLabel.Enabled = False
        Me.VersionStartLabel.Location = New System.Drawing.Point(219, 56)
        Me.VersionStartLabel.Name = "VersionStartLabel"
        Me.VersionStartLabel.Size = New System.Drawing.Size(32, 13)
        Me.VersionStartLabel.TabIndex = 22
        Me.VersionStartLabel.Text = "Start :"
        '
        'VersionRangeOption
        '
        Me.VersionRangeOption.AutoSize = True
        Me.VersionRangeOption.Location = New System.Drawing.Point(55, 54)
        Me.VersionRangeOption.Name = "VersionRangeOption"
        Me.VersionRangeOption.Size = New System.Drawing.Size(125, 17)
        Me.VersionRangeOption.TabIndex = 2
        Me.VersionRangeOption.Text = "Version range option:"
        Me.VersionRangeOption.UseVisualStyleBackColor = True
        '
        'BaloonTip
        '
        Me.BaloonTip.AutoPopDelay = 5000
        Me.BaloonTip.InitialDelay = 500
        Me.BaloonTip.IsBalloon = True
        Me.BaloonTip.ReshowDelay = 500
        Me.BaloonTip.ShowAlways = True
        Me.BaloonTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BaloonTip.ToolTipTitle = "Note"
        '
        'VersionSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.VersionSettingsPanel)
        Me.SetHeaderText(Resources_ConstructedStrings.VersionSettingsHeader)
        Me.Name = "VersionSettings"
        Me.Size = New System.Drawing.Size(649, 300)
        Me.SetViewText(Resources_ConstructedStrings.VersionSettingsHeader)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VersionSettingsPanel.ResumeLayout(False)
        Me.VersionSettingsPanel.PerformLayout()
        Me.LatestVersionFolderPanel.ResumeLayout(False)
        Me.LatestVersionFolderPanel.PerformLayout()
        Me.LatestFolderNamePanel.ResumeLayout(False)
        Me.LatestFolderNamePanel.PerformLayout()
        CType(Me.LatestVersionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FileVersionPanel.ResumeLayout(False)
        Me.FileVersionPanel.PerformLayout()
        Me.VersionFileNamePanel.ResumeLayout(False)
        Me.VersionFileNamePanel.PerformLayout()
        CType(Me.AlternateFileMaskPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VersionFolderNamePanel.ResumeLayout(False)
        Me.VersionFolderNamePanel.PerformLayout()
        CType(Me.VersionFolderNamePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VersionFolderPanel.ResumeLayout(False)
        Me.VersionFolderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LatestVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents AllVersionsOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents VersionSettingsPanel As System.Windows.Forms.Panel
    Friend WithEvents VersionRangeOption As System.Windows.Forms.RadioButton
    Friend WithEvents VersionStartTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionStartLabel As System.Windows.Forms.Label
    Friend WithEvents VersionEndTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionEndLabel As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents VersionEndDateLabel As System.Windows.Forms.Label
    Friend WithEvents VersionStartDateLabel As System.Windows.Forms.Label
    Friend WithEvents VersionDateRangeOption As System.Windows.Forms.RadioButton
    Friend WithEvents EndDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MajorVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents FileVersionHandlingLabel As System.Windows.Forms.Label
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents FileVersionPanel As System.Windows.Forms.Panel
    Friend WithEvents VersionFileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents AlternateFileMaskPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents showAlternateVersionFileNameMaskButton As System.Windows.Forms.Button
    Friend WithEvents VersionFileNameMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VersionFolderNamePanel As System.Windows.Forms.Panel
    Friend WithEvents VersionFolderNamePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents VersionFolderNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents showVersionFolderMaskButton As System.Windows.Forms.Button
    Friend WithEvents VersionFolderPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportVersionFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportVersionFolderRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CreateFolderRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DoNotCreateFolderRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LatestVersionFolderPanel As System.Windows.Forms.Panel
    Friend WithEvents LatestFolderNamePanel As System.Windows.Forms.Panel
    Friend WithEvents LatestVersionPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents LatestVersionFolderNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LatestVersionFolderNameButton As System.Windows.Forms.Button
    Friend WithEvents LatestCreateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LatestDoNotCreateRadioButton As System.Windows.Forms.RadioButton

End Class
End Namespace
