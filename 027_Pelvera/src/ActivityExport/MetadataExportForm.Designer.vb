Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataExportForm
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataExportForm))
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MetadataFilePanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.HiddenSheetButton = New System.Windows.Forms.Button()
        Me.cboSheetName = New System.Windows.Forms.ComboBox()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lbcolumns = New System.Windows.Forms.ListView()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.MetadataFilePanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = Global.My.Resources.Resources.r1SA_Form1_116ExcelMetadataDateBrowseFileFilter
        Me.ExternalMetadataFileSelectorDialog.Title = Global.My.Resources.Resources.r1SA_Form1_041ExcelSkyMetadataExtractDesignLookupFileSelection
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = Global.My.Resources.Resources.r1SA_Form1_117ContextMenuStrip1Name
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(101, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = Global.My.Resources.Resources.r1SA_Form1_118CSVToolStripMenuItemName
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.CSVToolStripMenuItem.Text = Global.My.Resources.Resources.r1SA_Form1_119CSVToolStripMenuItemText
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = Global.My.Resources.Resources.r1SA_Form1_120ExcelToolStripMenuItemName
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.ExcelToolStripMenuItem.Text = Global.My.Resources.Resources.r1SA_Form1_121ExcelToolStripMenuItemText
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 82)
        Me.Label3.Name = Global.My.Resources.Resources.r1SA_Form1_127Label3Name
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = Global.My.Resources.Resources.r1SA_Form1_100DateColumnsText
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(387, 209)
        Me.chkSelectAll.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.chkSelectAll.Name = Global.My.Resources.Resources.r1SA_Form1_122chkSelectAllName
        Me.chkSelectAll.Size = New System.Drawing.Size(68, 17)
        Me.chkSelectAll.TabIndex = 21
        Me.chkSelectAll.Text = Global.My.Resources.Resources.r1SA_Form1_123chkSelectAllText
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 9)
        Me.Label2.Name = Global.My.Resources.Resources.r1SA_Form1_103Label2Name
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = Global.My.Resources.Resources.r1SA_Form1_124Label2Text
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(307, 240)
        Me.OKButton.Name = Global.My.Resources.Resources.r1SA_Form1_102OKButtonName
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 18
        Me.OKButton.Text = Global.My.Resources.Resources.r1SA_Form1_125OKButtonText
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(388, 240)
        Me.CancelButton.Name = Global.My.Resources.Resources.r1SA_Form1_126CancelButtonName
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = Global.My.Resources.Resources.r1SA_Form1_107CancelButtonText
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(-4, 232)
        Me.GroupBox3.Name = Global.My.Resources.Resources.r1SA_Form1_086GroupBox3Name
        Me.GroupBox3.Size = New System.Drawing.Size(500, 2)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        '
        'MetadataFilePanel
        '
        Me.MetadataFilePanel.Controls.Add(Me.ActionPanel)
        Me.MetadataFilePanel.Controls.Add(Me.Panel16)
        Me.MetadataFilePanel.Location = New System.Drawing.Point(3, 25)
        Me.MetadataFilePanel.Name = Global.My.Resources.Resources.r1SA_Form1_128MetadataFilePanelName
        Me.MetadataFilePanel.Size = New System.Drawing.Size(460, 54)
        Me.MetadataFilePanel.TabIndex = 15
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 27)
        Me.ActionPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ActionPanel.Name = Global.My.Resources.Resources.r1SA_Form1_090ActionPanelName
        Me.ActionPanel.Size = New System.Drawing.Size(460, 27)
        Me.ActionPanel.TabIndex = 84
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.HiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetNamePanel.Name = Global.My.Resources.Resources.r1SA_Form1_129SheetNamePanelName
        Me.SheetNamePanel.Size = New System.Drawing.Size(294, 27)
        Me.SheetNamePanel.TabIndex = 8
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Location = New System.Drawing.Point(263, 1)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = Global.My.Resources.Resources.r1SA_Form1_096HiddenSheetButtonName
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 3
        Me.HiddenSheetButton.Text = Global.My.Resources.Resources.r1SA_Form1_085BrowseOthersButtonText
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(66, 3)
        Me.cboSheetName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboSheetName.Name = Global.My.Resources.Resources.r1SA_Form1_095CboSheetNameName
        Me.cboSheetName.Size = New System.Drawing.Size(193, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Location = New System.Drawing.Point(0, 6)
        Me.lblSheetName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSheetName.Name = Global.My.Resources.Resources.r1SA_Form1_094LblSheetNameName
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = Global.My.Resources.Resources.r1SA_Form1_087LblSheetNameText
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonsPanel.Location = New System.Drawing.Point(294, 0)
        Me.ButtonsPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ButtonsPanel.Name = Global.My.Resources.Resources.r1SA_Form1_130ButtonsPanelName
        Me.ButtonsPanel.Size = New System.Drawing.Size(166, 27)
        Me.ButtonsPanel.TabIndex = 7
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(236, 7)
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StatusLabel.Name = Global.My.Resources.Resources.r1SA_Form1_088StatusLabelName
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(86, 3)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdClear.Name = Global.My.Resources.Resources.r1SA_Form1_097CmdClearName
        Me.cmdClear.Size = New System.Drawing.Size(77, 23)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = Global.My.Resources.Resources.r1SA_Form1_108CmdClearText
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(5, 3)
        Me.cmdViewExtractedMetadata.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdViewExtractedMetadata.Name = Global.My.Resources.Resources.r1SA_Form1_131cmdViewExtractedMetadataName
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(77, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = Global.My.Resources.Resources.r1SA_Form1_132cmdViewExtractedMetadataText
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.txtFileName)
        Me.Panel16.Controls.Add(Me.ViewSampleMetadataButton)
        Me.Panel16.Controls.Add(Me.lblFileName)
        Me.Panel16.Controls.Add(Me.cmdBrowse)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel16.Location = New System.Drawing.Point(0, 0)
        Me.Panel16.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel16.Name = Global.My.Resources.Resources.r1SA_Form1_133Panel16Name
        Me.Panel16.Size = New System.Drawing.Size(460, 27)
        Me.Panel16.TabIndex = 82
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(66, 3)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtFileName.Name = Global.My.Resources.Resources.r1SA_Form1_091TxtFileNameName
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(324, 21)
        Me.txtFileName.TabIndex = 6
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.Image = CType(resources.GetObject(Global.My.Resources.Resources.r1SA_Form1_134ViewSampleMetadataButtonImage), System.Drawing.Image)
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(425, 2)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = Global.My.Resources.Resources.r1SA_Form1_135ViewSampleMetadataButtonName
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(35, 24)
        Me.ViewSampleMetadataButton.TabIndex = 5
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(0, 6)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFileName.Name = Global.My.Resources.Resources.r1SA_Form1_092LblFileNameName
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = Global.My.Resources.Resources.r1SA_Form1_093LblFileNameText
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(394, 2)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdBrowse.Name = Global.My.Resources.Resources.r1SA_Form1_098CmdBrowseName
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = Global.My.Resources.Resources.r1SA_Form1_085BrowseOthersButtonText
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lbcolumns
        '
        Me.lbcolumns.CheckBoxes = True
        Me.lbcolumns.FullRowSelect = True
        Me.lbcolumns.Location = New System.Drawing.Point(69, 82)
        Me.lbcolumns.Name = Global.My.Resources.Resources.r1SA_Form1_138lbcolumnsName
        Me.lbcolumns.Size = New System.Drawing.Size(313, 144)
        Me.lbcolumns.TabIndex = 23
        Me.lbcolumns.UseCompatibleStateImageBehavior = False
        Me.lbcolumns.View = System.Windows.Forms.View.List
        '
        'MetadataExportForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(470, 267)
        Me.Controls.Add(Me.lbcolumns)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.MetadataFilePanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.My.Resources.Resources.r1SA_Form1_136Name
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.My.Resources.Resources.r1SA_Form1_137Text
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.MetadataFilePanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents MetadataFilePanel As System.Windows.Forms.Panel
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lbcolumns As System.Windows.Forms.ListView
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
End Class
End Namespace
