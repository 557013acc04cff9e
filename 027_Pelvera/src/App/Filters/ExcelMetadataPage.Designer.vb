Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExcelMetadataPage
    Inherits WizardFramework.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExcelMetadataPage))
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog
        Me.cboSheetName = New System.Windows.Forms.ComboBox
        Me.HiddenSheetButton = New System.Windows.Forms.Button
        Me.lblSheetName = New System.Windows.Forms.Label
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UserCredentialPanel = New System.Windows.Forms.Panel
        Me.MoveNo = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.MoveYes = New System.Windows.Forms.RadioButton
        Me.MoveLabel = New System.Windows.Forms.Label
        Me.MovePanel = New System.Windows.Forms.Panel
        Me.DeleteTheFileAlreadyExistsCheckbox = New System.Windows.Forms.CheckBox
        Me.FolderBrowserButton = New System.Windows.Forms.Button
        Me.txtTargetLocation = New System.Windows.Forms.TextBox
        Me.lblTarget = New System.Windows.Forms.Label
        Me.cboFileOption = New System.Windows.Forms.ComboBox
        Me.lblMoveOption = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button
        Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FileNamePanel = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.MoveFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.ContextMenuStrip1.SuspendLayout()
        Me.UserCredentialPanel.SuspendLayout()
        Me.MovePanel.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(5, 9)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "File Name :"
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(76, 6)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(399, 21)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(479, 3)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = "Microsoft Excel Files(*.xls)|*.xls|All Files (*.*)|*.*"
        Me.ExternalMetadataFileSelectorDialog.Title = "Select the Excel workbook containing metadata"
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.Enabled = False
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(76, 37)
        Me.cboSheetName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboSheetName.Name = "cboSheetName"
        Me.cboSheetName.Size = New System.Drawing.Size(310, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Enabled = False
        Me.HiddenSheetButton.Location = New System.Drawing.Point(390, 36)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = "HiddenSheetButton"
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 3
        Me.HiddenSheetButton.Text = "..."
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Enabled = False
        Me.lblSheetName.Location = New System.Drawing.Point(5, 40)
        Me.lblSheetName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = "Sheet Name:"
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(510, 36)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(77, 23)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "&Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(429, 37)
        Me.cmdViewExtractedMetadata.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdViewExtractedMetadata.Name = "cmdViewExtractedMetadata"
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(77, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = "&View data"
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = "CSVToolStripMenuItem"
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.CSVToolStripMenuItem.Text = "CSV"
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = "ExcelToolStripMenuItem"
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.ExcelToolStripMenuItem.Text = "Excel"
        '
        'UserCredentialPanel
        '
        Me.UserCredentialPanel.Controls.Add(Me.MoveNo)
        Me.UserCredentialPanel.Controls.Add(Me.Label1)
        Me.UserCredentialPanel.Controls.Add(Me.MoveYes)
        Me.UserCredentialPanel.Controls.Add(Me.MoveLabel)
        Me.UserCredentialPanel.Controls.Add(Me.MovePanel)
        Me.UserCredentialPanel.Controls.Add(Me.HiddenSheetButton)
        Me.UserCredentialPanel.Controls.Add(Me.GroupBox2)
        Me.UserCredentialPanel.Controls.Add(Me.ViewSampleMetadataButton)
        Me.UserCredentialPanel.Controls.Add(Me.cboSheetName)
        Me.UserCredentialPanel.Controls.Add(Me.lblFileName)
        Me.UserCredentialPanel.Controls.Add(Me.txtFileName)
        Me.UserCredentialPanel.Controls.Add(Me.lblSheetName)
        Me.UserCredentialPanel.Controls.Add(Me.cmdBrowse)
        Me.UserCredentialPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.UserCredentialPanel.Controls.Add(Me.cmdClear)
        Me.UserCredentialPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserCredentialPanel.Location = New System.Drawing.Point(0, 27)
        Me.UserCredentialPanel.Name = "UserCredentialPanel"
        Me.UserCredentialPanel.Size = New System.Drawing.Size(630, 280)
        Me.UserCredentialPanel.TabIndex = 20
        '
        'MoveNo
        '
        Me.MoveNo.AutoSize = True
        Me.MoveNo.Location = New System.Drawing.Point(397, 123)
        Me.MoveNo.Name = "MoveNo"
        Me.MoveNo.Size = New System.Drawing.Size(38, 17)
        Me.MoveNo.TabIndex = 10
        Me.MoveNo.TabStop = True
        Me.MoveNo.Text = "No"
        Me.MoveNo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 102)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(210, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Move Metadata Files in Target location"
        '
        'MoveYes
        '
        Me.MoveYes.AutoSize = True
        Me.MoveYes.Location = New System.Drawing.Point(342, 123)
        Me.MoveYes.Name = "MoveYes"
        Me.MoveYes.Size = New System.Drawing.Size(42, 17)
        Me.MoveYes.TabIndex = 8
        Me.MoveYes.TabStop = True
        Me.MoveYes.Text = "Yes"
        Me.MoveYes.UseVisualStyleBackColor = True
        '
        'MoveLabel
        '
        Me.MoveLabel.Location = New System.Drawing.Point(5, 125)
        Me.MoveLabel.Name = "MoveLabel"
        Me.MoveLabel.Size = New System.Drawing.Size(464, 13)
        Me.MoveLabel.TabIndex = 7
        Me.MoveLabel.Text = "After execution of import will metadata files be moved to another location:"
        '
        'MovePanel
        '
        Me.MovePanel.Controls.Add(Me.DeleteTheFileAlreadyExistsCheckbox)
        Me.MovePanel.Controls.Add(Me.FolderBrowserButton)
        Me.MovePanel.Controls.Add(Me.txtTargetLocation)
        Me.MovePanel.Controls.Add(Me.lblTarget)
        Me.MovePanel.Controls.Add(Me.cboFileOption)
        Me.MovePanel.Controls.Add(Me.lblMoveOption)
        Me.MovePanel.Enabled = False
        Me.MovePanel.Location = New System.Drawing.Point(0, 142)
        Me.MovePanel.Name = "MovePanel"
        Me.MovePanel.Size = New System.Drawing.Size(630, 83)
        Me.MovePanel.TabIndex = 9
        '
        'DeleteTheFileAlreadyExistsCheckbox
        '
        Me.DeleteTheFileAlreadyExistsCheckbox.AutoSize = True
        Me.DeleteTheFileAlreadyExistsCheckbox.Location = New System.Drawing.Point(92, 61)
        Me.DeleteTheFileAlreadyExistsCheckbox.Name = "DeleteTheFileAlreadyExistsCheckbox"
        Me.DeleteTheFileAlreadyExistsCheckbox.Size = New System.Drawing.Size(284, 17)
        Me.DeleteTheFileAlreadyExistsCheckbox.TabIndex = 8
        Me.DeleteTheFileAlreadyExistsCheckbox.Text = "Delete the file if it already exists in the move location"
        Me.DeleteTheFileAlreadyExistsCheckbox.UseVisualStyleBackColor = True
        '
        'FolderBrowserButton
        '
        Me.FolderBrowserButton.Location = New System.Drawing.Point(436, 30)
        Me.FolderBrowserButton.Name = "FolderBrowserButton"
        Me.FolderBrowserButton.Size = New System.Drawing.Size(27, 23)
        Me.FolderBrowserButton.TabIndex = 6
        Me.FolderBrowserButton.Text = "..."
        Me.FolderBrowserButton.UseVisualStyleBackColor = True
        '
        'txtTargetLocation
        '
        Me.txtTargetLocation.Location = New System.Drawing.Point(92, 32)
        Me.txtTargetLocation.Name = "txtTargetLocation"
        Me.txtTargetLocation.Size = New System.Drawing.Size(339, 21)
        Me.txtTargetLocation.TabIndex = 5
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.Location = New System.Drawing.Point(5, 37)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(83, 13)
        Me.lblTarget.TabIndex = 12
        Me.lblTarget.Text = "Target location:"
        '
        'cboFileOption
        '
        Me.cboFileOption.DropDownHeight = 108
        Me.cboFileOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOption.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboFileOption.FormattingEnabled = True
        Me.cboFileOption.IntegralHeight = False
        Me.cboFileOption.Items.AddRange(New Object() {"1. Metadata File", "2. Metadata & Source File", "3. Metadata & Source File (RootFolder)"})
        Me.cboFileOption.Location = New System.Drawing.Point(92, 5)
        Me.cboFileOption.Name = "cboFileOption"
        Me.cboFileOption.Size = New System.Drawing.Size(339, 21)
        Me.cboFileOption.TabIndex = 4
        '
        'lblMoveOption
        '
        Me.lblMoveOption.AutoSize = True
        Me.lblMoveOption.Location = New System.Drawing.Point(5, 8)
        Me.lblMoveOption.Name = "lblMoveOption"
        Me.lblMoveOption.Size = New System.Drawing.Size(77, 13)
        Me.lblMoveOption.TabIndex = 10
        Me.lblMoveOption.Text = "Move option:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(0, 85)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(630, 3)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.Image = CType(resources.GetObject("ViewSampleMetadataButton.Image"), System.Drawing.Image)
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(510, 3)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = "ViewSampleMetadataButton"
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(35, 24)
        Me.ViewSampleMetadataButton.TabIndex = 5
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'AboutStoredCredentialBaloonTip
        '
        Me.AboutStoredCredentialBaloonTip.IsBalloon = True
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.Label6)
        Me.FileNamePanel.Controls.Add(Me.GroupBox1)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.FileNamePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.FileNamePanel.Name = "FileNamePanel"
        Me.FileNamePanel.Size = New System.Drawing.Size(630, 27)
        Me.FileNamePanel.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(5, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Metadata"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(93, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(538, 3)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'ExcelMetadataPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.UserCredentialPanel)
        Me.Controls.Add(Me.FileNamePanel)
        Me.PageTitle = ""
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "MetadataPathControl"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.PageDescription = ""
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.UserCredentialPanel.ResumeLayout(False)
        Me.UserCredentialPanel.PerformLayout()
        Me.MovePanel.ResumeLayout(False)
        Me.MovePanel.PerformLayout()
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents UserCredentialPanel As System.Windows.Forms.Panel
    Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MoveFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents MoveNo As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MoveYes As System.Windows.Forms.RadioButton
    Friend WithEvents MoveLabel As System.Windows.Forms.Label
    Friend WithEvents MovePanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteTheFileAlreadyExistsCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserButton As System.Windows.Forms.Button
    Friend WithEvents txtTargetLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Private WithEvents cboFileOption As System.Windows.Forms.ComboBox
    Private WithEvents lblMoveOption As System.Windows.Forms.Label

End Class
End Namespace
