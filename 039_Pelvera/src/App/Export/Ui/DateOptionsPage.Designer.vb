Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateOptionsPage
    Inherits WizardFramework.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Control Designer
    ' It can be modified using the Control Designer.  Do not modify using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.FolderPanel = New System.Windows.Forms.Panel
        Me.FolderModifiedLabel = New System.Windows.Forms.Label
        Me.FolderCreatedLabel = New System.Windows.Forms.Label
        Me.FolderModifiedCombo = New System.Windows.Forms.ComboBox
        Me.FolderCreatedValuePanel = New System.Windows.Forms.Panel
        Me.FolderCreatedValueCombo = New System.Windows.Forms.ComboBox
        Me.FolderCreatedValueTextBox = New System.Windows.Forms.TextBox
        Me.FolderModifiedValuePanel = New System.Windows.Forms.Panel
        Me.FolderModifiedValueCombo = New System.Windows.Forms.ComboBox
        Me.FolderModifiedValueTextBox = New System.Windows.Forms.TextBox
        Me.FolderModifiedCheck = New System.Windows.Forms.CheckBox
        Me.FolderCreatedCheck = New System.Windows.Forms.CheckBox
        Me.FolderCreatedCombo = New System.Windows.Forms.ComboBox
        Me.FolderSectionTitle = New System.Windows.Forms.Label
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.FileCreatedLabel = New System.Windows.Forms.Label
        Me.FileModifiedLabel = New System.Windows.Forms.Label
        Me.FileSectionTitle = New System.Windows.Forms.Label
        Me.FileModifiedCombo = New System.Windows.Forms.ComboBox
        Me.FileCreatedValuePanel = New System.Windows.Forms.Panel
        Me.FileCreatedValueCombo = New System.Windows.Forms.ComboBox
        Me.FileCreatedValueTextBox = New System.Windows.Forms.TextBox
        Me.FileModifiedValuePanel = New System.Windows.Forms.Panel
        Me.FileModifiedValueCombo = New System.Windows.Forms.ComboBox
        Me.FileModifiedValueTextBox = New System.Windows.Forms.TextBox
        Me.FileModifiedCheck = New System.Windows.Forms.CheckBox
        Me.FileCreatedCheck = New System.Windows.Forms.CheckBox
        Me.FileCreatedCombo = New System.Windows.Forms.ComboBox
        Me.DiscussionPanel = New System.Windows.Forms.Panel
        Me.DiscussionLabel = New System.Windows.Forms.Label
        Me.DiscussionSectionTitle = New System.Windows.Forms.Label
        Me.DiscussionCheck = New System.Windows.Forms.CheckBox
        Me.DiscussionCombo = New System.Windows.Forms.ComboBox
        Me.DiscussionValuePanel = New System.Windows.Forms.Panel
        Me.DiscussionValueCombo = New System.Windows.Forms.ComboBox
        Me.DiscussionValueTextBox = New System.Windows.Forms.TextBox
        Me.FolderPanel.SuspendLayout()
        Me.FolderCreatedValuePanel.SuspendLayout()
        Me.FolderModifiedValuePanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FileCreatedValuePanel.SuspendLayout()
        Me.FileModifiedValuePanel.SuspendLayout()
        Me.DiscussionPanel.SuspendLayout()
        Me.DiscussionValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderPanel
        '
        Me.FolderPanel.Controls.Add(Me.FolderModifiedLabel)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedLabel)
        Me.FolderPanel.Controls.Add(Me.FolderModifiedCombo)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedValuePanel)
        Me.FolderPanel.Controls.Add(Me.FolderModifiedValuePanel)
        Me.FolderPanel.Controls.Add(Me.FolderModifiedCheck)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedCheck)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedCombo)
        Me.FolderPanel.Controls.Add(Me.FolderSectionTitle)
        Me.FolderPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderPanel.Name = "FolderPanel"
        Me.FolderPanel.Size = New System.Drawing.Size(624, 100)
        Me.FolderPanel.TabIndex = 53
        '
        'FolderModifiedLabel
        '
        Me.FolderModifiedLabel.Location = New System.Drawing.Point(319, 61)
        Me.FolderModifiedLabel.Name = "FolderModifiedLabel"
        Me.FolderModifiedLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderModifiedLabel.TabIndex = 54
        Me.FolderModifiedLabel.Text = "Folder Name:"
        Me.FolderModifiedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderCreatedLabel
        '
        Me.FolderCreatedLabel.Location = New System.Drawing.Point(320, 30)
        Me.FolderCreatedLabel.Name = "FolderCreatedLabel"
        Me.FolderCreatedLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderCreatedLabel.TabIndex = 53
        Me.FolderCreatedLabel.Text = "Folder Name:"
        Me.FolderCreatedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderModifiedCombo
        '
        Me.FolderModifiedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedCombo.Enabled = False
        Me.FolderModifiedCombo.FormattingEnabled = True
        Me.FolderModifiedCombo.Location = New System.Drawing.Point(123, 57)
        Me.FolderModifiedCombo.Name = "FolderModifiedCombo"
        Me.FolderModifiedCombo.Size = New System.Drawing.Size(182, 21)
        Me.FolderModifiedCombo.TabIndex = 46
        '
        'FolderCreatedValuePanel
        '
        Me.FolderCreatedValuePanel.Controls.Add(Me.FolderCreatedValueCombo)
        Me.FolderCreatedValuePanel.Controls.Add(Me.FolderCreatedValueTextBox)
        Me.FolderCreatedValuePanel.Enabled = False
        Me.FolderCreatedValuePanel.Location = New System.Drawing.Point(403, 28)
        Me.FolderCreatedValuePanel.Name = "FolderCreatedValuePanel"
        Me.FolderCreatedValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedValuePanel.TabIndex = 44
        '
        'FolderCreatedValueCombo
        '
        Me.FolderCreatedValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCreatedValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedValueCombo.FormattingEnabled = True
        Me.FolderCreatedValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderCreatedValueCombo.Name = "FolderCreatedValueCombo"
        Me.FolderCreatedValueCombo.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedValueCombo.TabIndex = 0
        '
        'FolderCreatedValueTextBox
        '
        Me.FolderCreatedValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderCreatedValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderCreatedValueTextBox.Name = "FolderCreatedValueTextBox"
        Me.FolderCreatedValueTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FolderCreatedValueTextBox.TabIndex = 1
        Me.FolderCreatedValueTextBox.Visible = False
        '
        'FolderModifiedValuePanel
        '
        Me.FolderModifiedValuePanel.Controls.Add(Me.FolderModifiedValueCombo)
        Me.FolderModifiedValuePanel.Controls.Add(Me.FolderModifiedValueTextBox)
        Me.FolderModifiedValuePanel.Enabled = False
        Me.FolderModifiedValuePanel.Location = New System.Drawing.Point(403, 59)
        Me.FolderModifiedValuePanel.Name = "FolderModifiedValuePanel"
        Me.FolderModifiedValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedValuePanel.TabIndex = 47
        '
        'FolderModifiedValueCombo
        '
        Me.FolderModifiedValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderModifiedValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedValueCombo.FormattingEnabled = True
        Me.FolderModifiedValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.FolderModifiedValueCombo.Name = "FolderModifiedValueCombo"
        Me.FolderModifiedValueCombo.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedValueCombo.TabIndex = 0
        '
        'FolderModifiedValueTextBox
        '
        Me.FolderModifiedValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderModifiedValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderModifiedValueTextBox.Name = "FolderModifiedValueTextBox"
        Me.FolderModifiedValueTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FolderModifiedValueTextBox.TabIndex = 1
        Me.FolderModifiedValueTextBox.Visible = False
        '
        'FolderModifiedCheck
        '
        Me.FolderModifiedCheck.AutoSize = True
        Me.FolderModifiedCheck.Location = New System.Drawing.Point(28, 59)
        Me.FolderModifiedCheck.Name = "FolderModifiedCheck"
        Me.FolderModifiedCheck.Size = New System.Drawing.Size(95, 17)
        Me.FolderModifiedCheck.TabIndex = 45
        Me.FolderModifiedCheck.Text = "Date modified"
        Me.FolderModifiedCheck.UseVisualStyleBackColor = True
        '
        'FolderCreatedCheck
        '
        Me.FolderCreatedCheck.AutoSize = True
        Me.FolderCreatedCheck.Location = New System.Drawing.Point(28, 26)
        Me.FolderCreatedCheck.Name = "FolderCreatedCheck"
        Me.FolderCreatedCheck.Size = New System.Drawing.Size(92, 17)
        Me.FolderCreatedCheck.TabIndex = 42
        Me.FolderCreatedCheck.Text = "Date created"
        Me.FolderCreatedCheck.UseVisualStyleBackColor = True
        '
        'FolderCreatedCombo
        '
        Me.FolderCreatedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedCombo.Enabled = False
        Me.FolderCreatedCombo.FormattingEnabled = True
        Me.FolderCreatedCombo.Location = New System.Drawing.Point(123, 27)
        Me.FolderCreatedCombo.Name = "FolderCreatedCombo"
        Me.FolderCreatedCombo.Size = New System.Drawing.Size(182, 21)
        Me.FolderCreatedCombo.TabIndex = 43
        '
        'FolderSectionTitle
        '
        Me.FolderSectionTitle.AutoSize = True
        Me.FolderSectionTitle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderSectionTitle.Location = New System.Drawing.Point(3, 0)
        Me.FolderSectionTitle.Name = "FolderSectionTitle"
        Me.FolderSectionTitle.Size = New System.Drawing.Size(124, 13)
        Me.FolderSectionTitle.TabIndex = 0
        Me.FolderSectionTitle.Text = "Folder restored date"
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.FileCreatedLabel)
        Me.FilePanel.Controls.Add(Me.FileModifiedLabel)
        Me.FilePanel.Controls.Add(Me.FileSectionTitle)
        Me.FilePanel.Controls.Add(Me.FileModifiedCombo)
        Me.FilePanel.Controls.Add(Me.FileCreatedValuePanel)
        Me.FilePanel.Controls.Add(Me.FileModifiedValuePanel)
        Me.FilePanel.Controls.Add(Me.FileModifiedCheck)
        Me.FilePanel.Controls.Add(Me.FileCreatedCheck)
        Me.FilePanel.Controls.Add(Me.FileCreatedCombo)
        Me.FilePanel.Location = New System.Drawing.Point(3, 105)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(624, 93)
        Me.FilePanel.TabIndex = 54
        '
        'FileCreatedLabel
        '
        Me.FileCreatedLabel.Location = New System.Drawing.Point(319, 27)
        Me.FileCreatedLabel.Name = "FileCreatedLabel"
        Me.FileCreatedLabel.Size = New System.Drawing.Size(83, 18)
        Me.FileCreatedLabel.TabIndex = 56
        Me.FileCreatedLabel.Text = "Folder Name:"
        Me.FileCreatedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileModifiedLabel
        '
        Me.FileModifiedLabel.Location = New System.Drawing.Point(319, 56)
        Me.FileModifiedLabel.Name = "FileModifiedLabel"
        Me.FileModifiedLabel.Size = New System.Drawing.Size(82, 18)
        Me.FileModifiedLabel.TabIndex = 55
        Me.FileModifiedLabel.Text = "Folder Name:"
        Me.FileModifiedLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileSectionTitle
        '
        Me.FileSectionTitle.AutoSize = True
        Me.FileSectionTitle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileSectionTitle.Location = New System.Drawing.Point(3, 0)
        Me.FileSectionTitle.Name = "FileSectionTitle"
        Me.FileSectionTitle.Size = New System.Drawing.Size(148, 13)
        Me.FileSectionTitle.TabIndex = 48
        Me.FileSectionTitle.Text = "File original created date"
        '
        'FileModifiedCombo
        '
        Me.FileModifiedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedCombo.Enabled = False
        Me.FileModifiedCombo.FormattingEnabled = True
        Me.FileModifiedCombo.Location = New System.Drawing.Point(123, 53)
        Me.FileModifiedCombo.Name = "FileModifiedCombo"
        Me.FileModifiedCombo.Size = New System.Drawing.Size(182, 21)
        Me.FileModifiedCombo.TabIndex = 46
        '
        'FileCreatedValuePanel
        '
        Me.FileCreatedValuePanel.Controls.Add(Me.FileCreatedValueCombo)
        Me.FileCreatedValuePanel.Controls.Add(Me.FileCreatedValueTextBox)
        Me.FileCreatedValuePanel.Enabled = False
        Me.FileCreatedValuePanel.Location = New System.Drawing.Point(405, 23)
        Me.FileCreatedValuePanel.Name = "FileCreatedValuePanel"
        Me.FileCreatedValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedValuePanel.TabIndex = 44
        '
        'FileCreatedValueCombo
        '
        Me.FileCreatedValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCreatedValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedValueCombo.FormattingEnabled = True
        Me.FileCreatedValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileCreatedValueCombo.Name = "FileCreatedValueCombo"
        Me.FileCreatedValueCombo.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedValueCombo.TabIndex = 0
        '
        'FileCreatedValueTextBox
        '
        Me.FileCreatedValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileCreatedValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileCreatedValueTextBox.Name = "FileCreatedValueTextBox"
        Me.FileCreatedValueTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FileCreatedValueTextBox.TabIndex = 1
        Me.FileCreatedValueTextBox.Visible = False
        '
        'FileModifiedValuePanel
        '
        Me.FileModifiedValuePanel.Controls.Add(Me.FileModifiedValueCombo)
        Me.FileModifiedValuePanel.Controls.Add(Me.FileModifiedValueTextBox)
        Me.FileModifiedValuePanel.Enabled = False
        Me.FileModifiedValuePanel.Location = New System.Drawing.Point(405, 54)
        Me.FileModifiedValuePanel.Name = "FileModifiedValuePanel"
        Me.FileModifiedValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedValuePanel.TabIndex = 47
        '
        'FileModifiedValueCombo
        '
        Me.FileModifiedValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileModifiedValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedValueCombo.FormattingEnabled = True
        Me.FileModifiedValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.FileModifiedValueCombo.Name = "FileModifiedValueCombo"
        Me.FileModifiedValueCombo.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedValueCombo.TabIndex = 0
        '
        'FileModifiedValueTextBox
        '
        Me.FileModifiedValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileModifiedValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileModifiedValueTextBox.Name = "FileModifiedValueTextBox"
        Me.FileModifiedValueTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FileModifiedValueTextBox.TabIndex = 1
        Me.FileModifiedValueTextBox.Visible = False
        '
        'FileModifiedCheck
        '
        Me.FileModifiedCheck.AutoSize = True
        Me.FileModifiedCheck.Location = New System.Drawing.Point(28, 57)
        Me.FileModifiedCheck.Name = "FileModifiedCheck"
        Me.FileModifiedCheck.Size = New System.Drawing.Size(95, 17)
        Me.FileModifiedCheck.TabIndex = 45
        Me.FileModifiedCheck.Text = "Date modified"
        Me.FileModifiedCheck.UseVisualStyleBackColor = True
        '
        'FileCreatedCheck
        '
        Me.FileCreatedCheck.AutoSize = True
        Me.FileCreatedCheck.Location = New System.Drawing.Point(28, 26)
        Me.FileCreatedCheck.Name = "FileCreatedCheck"
        Me.FileCreatedCheck.Size = New System.Drawing.Size(92, 17)
        Me.FileCreatedCheck.TabIndex = 42
        Me.FileCreatedCheck.Text = "Date created"
        Me.FileCreatedCheck.UseVisualStyleBackColor = True
        '
        'FileCreatedCombo
        '
        Me.FileCreatedCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedCombo.Enabled = False
        Me.FileCreatedCombo.FormattingEnabled = True
        Me.FileCreatedCombo.Location = New System.Drawing.Point(123, 22)
        Me.FileCreatedCombo.Name = "FileCreatedCombo"
        Me.FileCreatedCombo.Size = New System.Drawing.Size(182, 21)
        Me.FileCreatedCombo.TabIndex = 43
        '
        'DiscussionPanel
        '
        Me.DiscussionPanel.Controls.Add(Me.DiscussionLabel)
        Me.DiscussionPanel.Controls.Add(Me.DiscussionSectionTitle)
        Me.DiscussionPanel.Controls.Add(Me.DiscussionCheck)
        Me.DiscussionPanel.Controls.Add(Me.DiscussionCombo)
        Me.DiscussionPanel.Controls.Add(Me.DiscussionValuePanel)
        Me.DiscussionPanel.Location = New System.Drawing.Point(3, 204)
        Me.DiscussionPanel.Name = "DiscussionPanel"
        Me.DiscussionPanel.Size = New System.Drawing.Size(624, 66)
        Me.DiscussionPanel.TabIndex = 55
        '
        'DiscussionLabel
        '
        Me.DiscussionLabel.Location = New System.Drawing.Point(319, 31)
        Me.DiscussionLabel.Name = "DiscussionLabel"
        Me.DiscussionLabel.Size = New System.Drawing.Size(83, 18)
        Me.DiscussionLabel.TabIndex = 56
        Me.DiscussionLabel.Text = "Folder Name:"
        Me.DiscussionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DiscussionSectionTitle
        '
        Me.DiscussionSectionTitle.AutoSize = True
        Me.DiscussionSectionTitle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DiscussionSectionTitle.Location = New System.Drawing.Point(3, 0)
        Me.DiscussionSectionTitle.Name = "DiscussionSectionTitle"
        Me.DiscussionSectionTitle.Size = New System.Drawing.Size(210, 13)
        Me.DiscussionSectionTitle.TabIndex = 48
        Me.DiscussionSectionTitle.Text = "Discussion board last updated date"
        '
        'DiscussionCheck
        '
        Me.DiscussionCheck.AutoSize = True
        Me.DiscussionCheck.Location = New System.Drawing.Point(27, 30)
        Me.DiscussionCheck.Name = "DiscussionCheck"
        Me.DiscussionCheck.Size = New System.Drawing.Size(93, 17)
        Me.DiscussionCheck.TabIndex = 42
        Me.DiscussionCheck.Text = "Last updated"
        Me.DiscussionCheck.UseVisualStyleBackColor = True
        '
        'DiscussionCombo
        '
        Me.DiscussionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiscussionCombo.Enabled = False
        Me.DiscussionCombo.FormattingEnabled = True
        Me.DiscussionCombo.Location = New System.Drawing.Point(123, 28)
        Me.DiscussionCombo.Name = "DiscussionCombo"
        Me.DiscussionCombo.Size = New System.Drawing.Size(182, 21)
        Me.DiscussionCombo.TabIndex = 43
        '
        'DiscussionValuePanel
        '
        Me.DiscussionValuePanel.Controls.Add(Me.DiscussionValueCombo)
        Me.DiscussionValuePanel.Controls.Add(Me.DiscussionValueTextBox)
        Me.DiscussionValuePanel.Enabled = False
        Me.DiscussionValuePanel.Location = New System.Drawing.Point(403, 28)
        Me.DiscussionValuePanel.Name = "DiscussionValuePanel"
        Me.DiscussionValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.DiscussionValuePanel.TabIndex = 44
        '
        'DiscussionValueCombo
        '
        Me.DiscussionValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscussionValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DiscussionValueCombo.FormattingEnabled = True
        Me.DiscussionValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.DiscussionValueCombo.Name = "DiscussionValueCombo"
        Me.DiscussionValueCombo.Size = New System.Drawing.Size(198, 21)
        Me.DiscussionValueCombo.TabIndex = 0
        '
        'DiscussionValueTextBox
        '
        Me.DiscussionValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscussionValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.DiscussionValueTextBox.Name = "DiscussionValueTextBox"
        Me.DiscussionValueTextBox.Size = New System.Drawing.Size(198, 20)
        Me.DiscussionValueTextBox.TabIndex = 1
        Me.DiscussionValueTextBox.Visible = False
        '
        'DateOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DiscussionPanel)
        Me.Controls.Add(Me.FolderPanel)
        Me.Controls.Add(Me.FilePanel)
        Me.Message = "Below is the summary of the options you have selected. If you wish to change any " & _
            "option do so by navigating through the dialog."
        Me.Name = "DateOptionsPage"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Import Options"
        Me.FolderPanel.ResumeLayout(False)
        Me.FolderPanel.PerformLayout()
        Me.FolderCreatedValuePanel.ResumeLayout(False)
        Me.FolderCreatedValuePanel.PerformLayout()
        Me.FolderModifiedValuePanel.ResumeLayout(False)
        Me.FolderModifiedValuePanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FileCreatedValuePanel.ResumeLayout(False)
        Me.FileCreatedValuePanel.PerformLayout()
        Me.FileModifiedValuePanel.ResumeLayout(False)
        Me.FileModifiedValuePanel.PerformLayout()
        Me.DiscussionPanel.ResumeLayout(False)
        Me.DiscussionPanel.PerformLayout()
        Me.DiscussionValuePanel.ResumeLayout(False)
        Me.DiscussionValuePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ' End Method

    Friend WithEvents FolderPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents FolderCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents FolderModifiedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCreatedValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderCreatedValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCreatedValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderModifiedValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderModifiedValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderModifiedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FolderSectionTitle As System.Windows.Forms.Label
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents FileCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents FileModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents FileSectionTitle As System.Windows.Forms.Label
    Friend WithEvents FileModifiedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileCreatedValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileModifiedValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileModifiedValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileModifiedValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileModifiedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FileCreatedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents FileCreatedCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionPanel As System.Windows.Forms.Panel
    Friend WithEvents DiscussionLabel As System.Windows.Forms.Label
    Friend WithEvents DiscussionSectionTitle As System.Windows.Forms.Label
    Friend WithEvents DiscussionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DiscussionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionValuePanel As System.Windows.Forms.Panel
    Friend WithEvents DiscussionValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionValueTextBox As System.Windows.Forms.TextBox

End Class
' End class declaration
End Namespace
' End namespace
