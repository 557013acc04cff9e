Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SystemDatesView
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
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.FolderPanel = New System.Windows.Forms.Panel()
        Me.FolderModifiedDateLabel = New System.Windows.Forms.Label()
        Me.FolderCreatedDateLabel = New System.Windows.Forms.Label()
        Me.FolderModifiedDateOptions = New System.Windows.Forms.ComboBox()
        Me.FolderCreatedDateValuePanel = New System.Windows.Forms.Panel()
        Me.FolderAssignCreatedDateCombobox = New System.Windows.Forms.ComboBox()
        Me.FolderAssignCreatedDateTextBox = New System.Windows.Forms.TextBox()
        Me.FolderModifiedDateValuePanel = New System.Windows.Forms.Panel()
        Me.FolderAssignModifiedDateComboBox = New System.Windows.Forms.ComboBox()
        Me.FolderAssignModifiedDateTextBox = New System.Windows.Forms.TextBox()
        Me.FolderModifiedDateCheckBox = New System.Windows.Forms.CheckBox()
        Me.FolderCreatedDateCheckBox = New System.Windows.Forms.CheckBox()
        Me.FolderCreatedDateOptions = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FilePanel = New System.Windows.Forms.Panel()
        Me.FileCreatedDateLabel = New System.Windows.Forms.Label()
        Me.FileModifiedDateLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FileModifiedDateOptions = New System.Windows.Forms.ComboBox()
        Me.FileCreatedDateValuePanel = New System.Windows.Forms.Panel()
        Me.FileAssignCreatedDateCombobox = New System.Windows.Forms.ComboBox()
        Me.FileAssignCreatedDateTextBox = New System.Windows.Forms.TextBox()
        Me.FileModifiedDateValuePanel = New System.Windows.Forms.Panel()
        Me.FileAssignModifiedDateComboBox = New System.Windows.Forms.ComboBox()
        Me.FileAssignModifiedDateTextBox = New System.Windows.Forms.TextBox()
        Me.FileModifiedDateCheckBox = New System.Windows.Forms.CheckBox()
        Me.FileCreatedDateCheckBox = New System.Windows.Forms.CheckBox()
        Me.FileCreatedDateOptions = New System.Windows.Forms.ComboBox()
        Me.DiscussionBoardPanel = New System.Windows.Forms.Panel()
        Me.DBLastUpdatedDateLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DBLastUpdatedDateCheckBox = New System.Windows.Forms.CheckBox()
        Me.DBLastUpdatedDateOptions = New System.Windows.Forms.ComboBox()
        Me.DiscussionBoardLastUpdatedValuePanel = New System.Windows.Forms.Panel()
        Me.DBAssignLastUpdatedDateComboBox = New System.Windows.Forms.ComboBox()
        Me.DBAssignLastUpdatedDateTextBox = New System.Windows.Forms.TextBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FolderPanel.SuspendLayout()
        Me.FolderCreatedDateValuePanel.SuspendLayout()
        Me.FolderModifiedDateValuePanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FileCreatedDateValuePanel.SuspendLayout()
        Me.FileModifiedDateValuePanel.SuspendLayout()
        Me.DiscussionBoardPanel.SuspendLayout()
        Me.DiscussionBoardLastUpdatedValuePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileSystemFolderBrowserDialog
        '
        '
        'FolderPanel
        '
        Me.FolderPanel.Controls.Add(Me.FolderModifiedDateLabel)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedDateLabel)
        Me.FolderPanel.Controls.Add(Me.FolderModifiedDateOptions)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedDateValuePanel)
        Me.FolderPanel.Controls.Add(Me.FolderModifiedDateValuePanel)
        Me.FolderPanel.Controls.Add(Me.FolderModifiedDateCheckBox)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedDateCheckBox)
        Me.FolderPanel.Controls.Add(Me.FolderCreatedDateOptions)
        Me.FolderPanel.Controls.Add(Me.Label2)
        Me.FolderPanel.Location = New System.Drawing.Point(3, 3)
        Me.FolderPanel.Name = "FolderPanel"
        Me.FolderPanel.Size = New System.Drawing.Size(624, 100)
        Me.FolderPanel.TabIndex = 53
        '
        'FolderModifiedDateLabel
        '
        Me.FolderModifiedDateLabel.Location = New System.Drawing.Point(319, 61)
        Me.FolderModifiedDateLabel.Name = "FolderModifiedDateLabel"
        Me.FolderModifiedDateLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderModifiedDateLabel.TabIndex = 54
        Me.FolderModifiedDateLabel.Text = "Modified Date"
        Me.FolderModifiedDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderCreatedDateLabel
        '
        Me.FolderCreatedDateLabel.Location = New System.Drawing.Point(320, 30)
        Me.FolderCreatedDateLabel.Name = "FolderCreatedDateLabel"
        Me.FolderCreatedDateLabel.Size = New System.Drawing.Size(83, 18)
        Me.FolderCreatedDateLabel.TabIndex = 53
        Me.FolderCreatedDateLabel.Text = "Created Date"
        Me.FolderCreatedDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FolderModifiedDateOptions
        '
        Me.FolderModifiedDateOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderModifiedDateOptions.Enabled = False
        Me.FolderModifiedDateOptions.FormattingEnabled = True
        Me.FolderModifiedDateOptions.Location = New System.Drawing.Point(123, 57)
        Me.FolderModifiedDateOptions.Name = "FolderModifiedDateOptions"
        Me.FolderModifiedDateOptions.Size = New System.Drawing.Size(182, 21)
        Me.FolderModifiedDateOptions.TabIndex = 46
        '
        'FolderCreatedDateValuePanel
        '
        Me.FolderCreatedDateValuePanel.Controls.Add(Me.FolderAssignCreatedDateCombobox)
        Me.FolderCreatedDateValuePanel.Controls.Add(Me.FolderAssignCreatedDateTextBox)
        Me.FolderCreatedDateValuePanel.Enabled = False
        Me.FolderCreatedDateValuePanel.Location = New System.Drawing.Point(403, 28)
        Me.FolderCreatedDateValuePanel.Name = "FolderCreatedDateValuePanel"
        Me.FolderCreatedDateValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderCreatedDateValuePanel.TabIndex = 44
        '
        'FolderAssignCreatedDateCombobox
        '
        Me.FolderAssignCreatedDateCombobox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAssignCreatedDateCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderAssignCreatedDateCombobox.FormattingEnabled = True
        Me.FolderAssignCreatedDateCombobox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAssignCreatedDateCombobox.Name = "FolderAssignCreatedDateCombobox"
        Me.FolderAssignCreatedDateCombobox.Size = New System.Drawing.Size(198, 21)
        Me.FolderAssignCreatedDateCombobox.TabIndex = 0
        '
        'FolderAssignCreatedDateTextBox
        '
        Me.FolderAssignCreatedDateTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAssignCreatedDateTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAssignCreatedDateTextBox.Name = "FolderAssignCreatedDateTextBox"
        Me.FolderAssignCreatedDateTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FolderAssignCreatedDateTextBox.TabIndex = 1
        Me.FolderAssignCreatedDateTextBox.Visible = False
        '
        'FolderModifiedDateValuePanel
        '
        Me.FolderModifiedDateValuePanel.Controls.Add(Me.FolderAssignModifiedDateComboBox)
        Me.FolderModifiedDateValuePanel.Controls.Add(Me.FolderAssignModifiedDateTextBox)
        Me.FolderModifiedDateValuePanel.Enabled = False
        Me.FolderModifiedDateValuePanel.Location = New System.Drawing.Point(403, 59)
        Me.FolderModifiedDateValuePanel.Name = "FolderModifiedDateValuePanel"
        Me.FolderModifiedDateValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FolderModifiedDateValuePanel.TabIndex = 47
        '
        'FolderAssignModifiedDateComboBox
        '
        Me.FolderAssignModifiedDateComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAssignModifiedDateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderAssignModifiedDateComboBox.FormattingEnabled = True
        Me.FolderAssignModifiedDateComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAssignModifiedDateComboBox.Name = "FolderAssignModifiedDateComboBox"
        Me.FolderAssignModifiedDateComboBox.Size = New System.Drawing.Size(198, 21)
        Me.FolderAssignModifiedDateComboBox.TabIndex = 0
        '
        'FolderAssignModifiedDateTextBox
        '
        Me.FolderAssignModifiedDateTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderAssignModifiedDateTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FolderAssignModifiedDateTextBox.Name = "FolderAssignModifiedDateTextBox"
        Me.FolderAssignModifiedDateTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FolderAssignModifiedDateTextBox.TabIndex = 1
        Me.FolderAssignModifiedDateTextBox.Visible = False
        '
        'FolderModifiedDateCheckBox
        '
        Me.FolderModifiedDateCheckBox.AutoSize = True
        Me.FolderModifiedDateCheckBox.Location = New System.Drawing.Point(28, 59)
        Me.FolderModifiedDateCheckBox.Name = "FolderModifiedDateCheckBox"
        Me.FolderModifiedDateCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.FolderModifiedDateCheckBox.TabIndex = 45
        Me.FolderModifiedDateCheckBox.Text = "Modified Date"
        Me.FolderModifiedDateCheckBox.UseVisualStyleBackColor = True
        '
        'FolderCreatedDateCheckBox
        '
        Me.FolderCreatedDateCheckBox.AutoSize = True
        Me.FolderCreatedDateCheckBox.Location = New System.Drawing.Point(28, 26)
        Me.FolderCreatedDateCheckBox.Name = "FolderCreatedDateCheckBox"
        Me.FolderCreatedDateCheckBox.Size = New System.Drawing.Size(92, 17)
        Me.FolderCreatedDateCheckBox.TabIndex = 42
        Me.FolderCreatedDateCheckBox.Text = "Created Date"
        Me.FolderCreatedDateCheckBox.UseVisualStyleBackColor = True
        '
        'FolderCreatedDateOptions
        '
        Me.FolderCreatedDateOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderCreatedDateOptions.Enabled = False
        Me.FolderCreatedDateOptions.FormattingEnabled = True
        Me.FolderCreatedDateOptions.Location = New System.Drawing.Point(123, 27)
        Me.FolderCreatedDateOptions.Name = "FolderCreatedDateOptions"
        Me.FolderCreatedDateOptions.Size = New System.Drawing.Size(182, 21)
        Me.FolderCreatedDateOptions.TabIndex = 43
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Folder System Dates"
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.FileCreatedDateLabel)
        Me.FilePanel.Controls.Add(Me.FileModifiedDateLabel)
        Me.FilePanel.Controls.Add(Me.Label3)
        Me.FilePanel.Controls.Add(Me.FileModifiedDateOptions)
        Me.FilePanel.Controls.Add(Me.FileCreatedDateValuePanel)
        Me.FilePanel.Controls.Add(Me.FileModifiedDateValuePanel)
        Me.FilePanel.Controls.Add(Me.FileModifiedDateCheckBox)
        Me.FilePanel.Controls.Add(Me.FileCreatedDateCheckBox)
        Me.FilePanel.Controls.Add(Me.FileCreatedDateOptions)
        Me.FilePanel.Location = New System.Drawing.Point(3, 105)
        Me.FilePanel.Name = "FilePanel"
        Me.FilePanel.Size = New System.Drawing.Size(624, 93)
        Me.FilePanel.TabIndex = 54
        '
        'FileCreatedDateLabel
        '
        Me.FileCreatedDateLabel.Location = New System.Drawing.Point(319, 27)
        Me.FileCreatedDateLabel.Name = "FileCreatedDateLabel"
        Me.FileCreatedDateLabel.Size = New System.Drawing.Size(83, 18)
        Me.FileCreatedDateLabel.TabIndex = 56
        Me.FileCreatedDateLabel.Text = "Created Date"
        Me.FileCreatedDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'FileModifiedDateLabel
        '
        Me.FileModifiedDateLabel.Location = New System.Drawing.Point(319, 56)
        Me.FileModifiedDateLabel.Name = "FileModifiedDateLabel"
        Me.FileModifiedDateLabel.Size = New System.Drawing.Size(82, 18)
        Me.FileModifiedDateLabel.TabIndex = 55
        Me.FileModifiedDateLabel.Text = "Modified Date"
        Me.FileModifiedDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 13)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "File Objects System Dates"
        '
        'FileModifiedDateOptions
        '
        Me.FileModifiedDateOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileModifiedDateOptions.Enabled = False
        Me.FileModifiedDateOptions.FormattingEnabled = True
        Me.FileModifiedDateOptions.Location = New System.Drawing.Point(123, 53)
        Me.FileModifiedDateOptions.Name = "FileModifiedDateOptions"
        Me.FileModifiedDateOptions.Size = New System.Drawing.Size(182, 21)
        Me.FileModifiedDateOptions.TabIndex = 46
        '
        'FileCreatedDateValuePanel
        '
        Me.FileCreatedDateValuePanel.Controls.Add(Me.FileAssignCreatedDateCombobox)
        Me.FileCreatedDateValuePanel.Controls.Add(Me.FileAssignCreatedDateTextBox)
        Me.FileCreatedDateValuePanel.Enabled = False
        Me.FileCreatedDateValuePanel.Location = New System.Drawing.Point(405, 23)
        Me.FileCreatedDateValuePanel.Name = "FileCreatedDateValuePanel"
        Me.FileCreatedDateValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FileCreatedDateValuePanel.TabIndex = 44
        '
        'FileAssignCreatedDateCombobox
        '
        Me.FileAssignCreatedDateCombobox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileAssignCreatedDateCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileAssignCreatedDateCombobox.FormattingEnabled = True
        Me.FileAssignCreatedDateCombobox.Location = New System.Drawing.Point(0, 0)
        Me.FileAssignCreatedDateCombobox.Name = "FileAssignCreatedDateCombobox"
        Me.FileAssignCreatedDateCombobox.Size = New System.Drawing.Size(198, 21)
        Me.FileAssignCreatedDateCombobox.TabIndex = 0
        '
        'FileAssignCreatedDateTextBox
        '
        Me.FileAssignCreatedDateTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileAssignCreatedDateTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileAssignCreatedDateTextBox.Name = "FileAssignCreatedDateTextBox"
        Me.FileAssignCreatedDateTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FileAssignCreatedDateTextBox.TabIndex = 1
        Me.FileAssignCreatedDateTextBox.Visible = False
        '
        'FileModifiedDateValuePanel
        '
        Me.FileModifiedDateValuePanel.Controls.Add(Me.FileAssignModifiedDateComboBox)
        Me.FileModifiedDateValuePanel.Controls.Add(Me.FileAssignModifiedDateTextBox)
        Me.FileModifiedDateValuePanel.Enabled = False
        Me.FileModifiedDateValuePanel.Location = New System.Drawing.Point(405, 54)
        Me.FileModifiedDateValuePanel.Name = "FileModifiedDateValuePanel"
        Me.FileModifiedDateValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.FileModifiedDateValuePanel.TabIndex = 47
        '
        'FileAssignModifiedDateComboBox
        '
        Me.FileAssignModifiedDateComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileAssignModifiedDateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileAssignModifiedDateComboBox.FormattingEnabled = True
        Me.FileAssignModifiedDateComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FileAssignModifiedDateComboBox.Name = "FileAssignModifiedDateComboBox"
        Me.FileAssignModifiedDateComboBox.Size = New System.Drawing.Size(198, 21)
        Me.FileAssignModifiedDateComboBox.TabIndex = 0
        '
        'FileAssignModifiedDateTextBox
        '
        Me.FileAssignModifiedDateTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileAssignModifiedDateTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileAssignModifiedDateTextBox.Name = "FileAssignModifiedDateTextBox"
        Me.FileAssignModifiedDateTextBox.Size = New System.Drawing.Size(198, 20)
        Me.FileAssignModifiedDateTextBox.TabIndex = 1
        Me.FileAssignModifiedDateTextBox.Visible = False
        '
        'FileModifiedDateCheckBox
        '
        Me.FileModifiedDateCheckBox.AutoSize = True
        Me.FileModifiedDateCheckBox.Location = New System.Drawing.Point(28, 57)
        Me.FileModifiedDateCheckBox.Name = "FileModifiedDateCheckBox"
        Me.FileModifiedDateCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.FileModifiedDateCheckBox.TabIndex = 45
        Me.FileModifiedDateCheckBox.Text = "Modified Date"
        Me.FileModifiedDateCheckBox.UseVisualStyleBackColor = True
        '
        'FileCreatedDateCheckBox
        '
        Me.FileCreatedDateCheckBox.AutoSize = True
        Me.FileCreatedDateCheckBox.Location = New System.Drawing.Point(28, 26)
        Me.FileCreatedDateCheckBox.Name = "FileCreatedDateCheckBox"
        Me.FileCreatedDateCheckBox.Size = New System.Drawing.Size(92, 17)
        Me.FileCreatedDateCheckBox.TabIndex = 42
        Me.FileCreatedDateCheckBox.Text = "Created Date"
        Me.FileCreatedDateCheckBox.UseVisualStyleBackColor = True
        '
        'FileCreatedDateOptions
        '
        Me.FileCreatedDateOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FileCreatedDateOptions.Enabled = False
        Me.FileCreatedDateOptions.FormattingEnabled = True
        Me.FileCreatedDateOptions.Location = New System.Drawing.Point(123, 22)
        Me.FileCreatedDateOptions.Name = "FileCreatedDateOptions"
        Me.FileCreatedDateOptions.Size = New System.Drawing.Size(182, 21)
        Me.FileCreatedDateOptions.TabIndex = 43
        '
        'DiscussionBoardPanel
        '
        Me.DiscussionBoardPanel.Controls.Add(Me.DBLastUpdatedDateLabel)
        Me.DiscussionBoardPanel.Controls.Add(Me.Label5)
        Me.DiscussionBoardPanel.Controls.Add(Me.DBLastUpdatedDateCheckBox)
        Me.DiscussionBoardPanel.Controls.Add(Me.DBLastUpdatedDateOptions)
        Me.DiscussionBoardPanel.Controls.Add(Me.DiscussionBoardLastUpdatedValuePanel)
        Me.DiscussionBoardPanel.Location = New System.Drawing.Point(3, 204)
        Me.DiscussionBoardPanel.Name = "DiscussionBoardPanel"
        Me.DiscussionBoardPanel.Size = New System.Drawing.Size(624, 66)
        Me.DiscussionBoardPanel.TabIndex = 55
        '
        'DBLastUpdatedDateLabel
        '
        Me.DBLastUpdatedDateLabel.Location = New System.Drawing.Point(319, 31)
        Me.DBLastUpdatedDateLabel.Name = "DBLastUpdatedDateLabel"
        Me.DBLastUpdatedDateLabel.Size = New System.Drawing.Size(83, 18)
        Me.DBLastUpdatedDateLabel.TabIndex = 56
        Me.DBLastUpdatedDateLabel.Text = "Modified Date"
        Me.DBLastUpdatedDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(210, 13)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "Discussion Board System Dates"
        '
        'DBLastUpdatedDateCheckBox
        '
        Me.DBLastUpdatedDateCheckBox.AutoSize = True
        Me.DBLastUpdatedDateCheckBox.Location = New System.Drawing.Point(27, 30)
        Me.DBLastUpdatedDateCheckBox.Name = "DBLastUpdatedDateCheckBox"
        Me.DBLastUpdatedDateCheckBox.Size = New System.Drawing.Size(93, 17)
        Me.DBLastUpdatedDateCheckBox.TabIndex = 42
        Me.DBLastUpdatedDateCheckBox.Text = "Modified date"
        Me.DBLastUpdatedDateCheckBox.UseVisualStyleBackColor = True
        '
        'DBLastUpdatedDateOptions
        '
        Me.DBLastUpdatedDateOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DBLastUpdatedDateOptions.Enabled = False
        Me.DBLastUpdatedDateOptions.FormattingEnabled = True
        Me.DBLastUpdatedDateOptions.Location = New System.Drawing.Point(123, 28)
        Me.DBLastUpdatedDateOptions.Name = "DBLastUpdatedDateOptions"
        Me.DBLastUpdatedDateOptions.Size = New System.Drawing.Size(182, 21)
        Me.DBLastUpdatedDateOptions.TabIndex = 43
        '
        'DiscussionBoardLastUpdatedValuePanel
        '
        Me.DiscussionBoardLastUpdatedValuePanel.Controls.Add(Me.DBAssignLastUpdatedDateComboBox)
        Me.DiscussionBoardLastUpdatedValuePanel.Controls.Add(Me.DBAssignLastUpdatedDateTextBox)
        Me.DiscussionBoardLastUpdatedValuePanel.Enabled = False
        Me.DiscussionBoardLastUpdatedValuePanel.Location = New System.Drawing.Point(403, 28)
        Me.DiscussionBoardLastUpdatedValuePanel.Name = "DiscussionBoardLastUpdatedValuePanel"
        Me.DiscussionBoardLastUpdatedValuePanel.Size = New System.Drawing.Size(198, 21)
        Me.DiscussionBoardLastUpdatedValuePanel.TabIndex = 44
        '
        'DBAssignLastUpdatedDateComboBox
        '
        Me.DBAssignLastUpdatedDateComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBAssignLastUpdatedDateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DBAssignLastUpdatedDateComboBox.FormattingEnabled = True
        Me.DBAssignLastUpdatedDateComboBox.Location = New System.Drawing.Point(0, 0)
        Me.DBAssignLastUpdatedDateComboBox.Name = "DBAssignLastUpdatedDateComboBox"
        Me.DBAssignLastUpdatedDateComboBox.Size = New System.Drawing.Size(198, 21)
        Me.DBAssignLastUpdatedDateComboBox.TabIndex = 0
        '
        'DBAssignLastUpdatedDateTextBox
        '
        Me.DBAssignLastUpdatedDateTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DBAssignLastUpdatedDateTextBox.Location = New System.Drawing.Point(0, 0)
        Me.DBAssignLastUpdatedDateTextBox.Name = "DBAssignLastUpdatedDateTextBox"
        Me.DBAssignLastUpdatedDateTextBox.Size = New System.Drawing.Size(198, 20)
        Me.DBAssignLastUpdatedDateTextBox.TabIndex = 1
        Me.DBAssignLastUpdatedDateTextBox.Visible = False
        '
        'SystemDatesView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DiscussionBoardPanel)
        Me.Controls.Add(Me.FolderPanel)
        Me.Controls.Add(Me.FilePanel)
        Me.Description = "Specify the system dates to be inserted."
        Me.Name = "Frm_ImportSysDates"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "System Dates"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FolderPanel.ResumeLayout(False)
        Me.FolderPanel.PerformLayout()
        Me.FolderCreatedDateValuePanel.ResumeLayout(False)
        Me.FolderCreatedDateValuePanel.PerformLayout()
        Me.FolderModifiedDateValuePanel.ResumeLayout(False)
        Me.FolderModifiedDateValuePanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FileCreatedDateValuePanel.ResumeLayout(False)
        Me.FileCreatedDateValuePanel.PerformLayout()
        Me.FileModifiedDateValuePanel.ResumeLayout(False)
        Me.FileModifiedDateValuePanel.PerformLayout()
        Me.DiscussionBoardPanel.ResumeLayout(False)
        Me.DiscussionBoardPanel.PerformLayout()
        Me.DiscussionBoardLastUpdatedValuePanel.ResumeLayout(False)
        Me.DiscussionBoardLastUpdatedValuePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FolderPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderModifiedDateLabel As System.Windows.Forms.Label
    Friend WithEvents FolderCreatedDateLabel As System.Windows.Forms.Label
    Friend WithEvents FolderModifiedDateOptions As System.Windows.Forms.ComboBox
    Friend WithEvents FolderCreatedDateValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderAssignCreatedDateCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderAssignCreatedDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderModifiedDateValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FolderAssignModifiedDateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FolderAssignModifiedDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderModifiedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FolderCreatedDateOptions As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents FileCreatedDateLabel As System.Windows.Forms.Label
    Friend WithEvents FileModifiedDateLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FileModifiedDateOptions As System.Windows.Forms.ComboBox
    Friend WithEvents FileCreatedDateValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileAssignCreatedDateCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents FileAssignCreatedDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileModifiedDateValuePanel As System.Windows.Forms.Panel
    Friend WithEvents FileAssignModifiedDateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileAssignModifiedDateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileModifiedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FileCreatedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FileCreatedDateOptions As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionBoardPanel As System.Windows.Forms.Panel
    Friend WithEvents DBLastUpdatedDateLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DBLastUpdatedDateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DBLastUpdatedDateOptions As System.Windows.Forms.ComboBox
    Friend WithEvents DiscussionBoardLastUpdatedValuePanel As System.Windows.Forms.Panel
    Friend WithEvents DBAssignLastUpdatedDateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DBAssignLastUpdatedDateTextBox As System.Windows.Forms.TextBox
End Class
End Namespace
