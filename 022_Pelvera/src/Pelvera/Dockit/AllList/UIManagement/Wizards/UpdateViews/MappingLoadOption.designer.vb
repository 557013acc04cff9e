Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingLoadOption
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MappingLoadOption))
        Me.PnlBody = New System.Windows.Forms.Panel
        Me.MetadataColumns = New System.Windows.Forms.Panel
        Me.lblMetadata = New System.Windows.Forms.Label
        Me.lblCounts = New System.Windows.Forms.Label
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.LBColumns = New System.Windows.Forms.CheckedListBox
        Me.MetadataHeader = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.DateTimePanel = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox
        Me.cboDateFormat = New System.Windows.Forms.ComboBox
        Me.AttachmentPanel = New System.Windows.Forms.Panel
        Me.AttachmentLabel = New System.Windows.Forms.Label
        Me.AttachmentComboBox = New System.Windows.Forms.ComboBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ActionLabel = New System.Windows.Forms.Label
        Me.ActionComboBox = New System.Windows.Forms.ComboBox
        Me.ReferencePanel = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ReferenceLabel = New System.Windows.Forms.Label
        Me.ReferenceComboBox = New System.Windows.Forms.ComboBox
        Me.FileNamePanel = New System.Windows.Forms.Panel
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button
        Me.BatchReferencePanel = New System.Windows.Forms.Panel
        Me.SheetNamePanel = New System.Windows.Forms.Panel
        Me.HiddenSheetButton = New System.Windows.Forms.Button
        Me.cboSheetName = New System.Windows.Forms.ComboBox
        Me.lblSheetName = New System.Windows.Forms.Label
        Me.ButtonsPanel = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button
        Me.ButtonsSeperator = New System.Windows.Forms.GroupBox
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.FileHeader = New System.Windows.Forms.Panel
        Me.headerRow = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DateTimeFormatLabel = New System.Windows.Forms.Label
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LookupFileSelectorDialog = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlBody.SuspendLayout()
        Me.MetadataColumns.SuspendLayout()
        Me.MetadataHeader.SuspendLayout()
        Me.DateTimePanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ReferencePanel.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.BatchReferencePanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.FileHeader.SuspendLayout()
        Me.headerRow.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlBody
        '
        Me.PnlBody.Controls.Add(Me.MetadataColumns)
        Me.PnlBody.Controls.Add(Me.MetadataHeader)
        Me.PnlBody.Controls.Add(Me.DateTimePanel)
        Me.PnlBody.Controls.Add(Me.AttachmentPanel)
        Me.PnlBody.Controls.Add(Me.ActionPanel)
        Me.PnlBody.Controls.Add(Me.ReferencePanel)
        Me.PnlBody.Controls.Add(Me.FileNamePanel)
        Me.PnlBody.Controls.Add(Me.FileHeader)
        Me.PnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBody.Location = New System.Drawing.Point(0, 0)
        Me.PnlBody.Name = "PnlBody"
        Me.PnlBody.Size = New System.Drawing.Size(650, 379)
        Me.PnlBody.TabIndex = 65
        '
        'MetadataColumns
        '
        Me.MetadataColumns.Controls.Add(Me.lblMetadata)
        Me.MetadataColumns.Controls.Add(Me.lblCounts)
        Me.MetadataColumns.Controls.Add(Me.chkSelectAll)
        Me.MetadataColumns.Controls.Add(Me.LBColumns)
        Me.MetadataColumns.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetadataColumns.Enabled = False
        Me.MetadataColumns.Location = New System.Drawing.Point(0, 199)
        Me.MetadataColumns.Name = "MetadataColumns"
        Me.MetadataColumns.Size = New System.Drawing.Size(650, 178)
        Me.MetadataColumns.TabIndex = 98
        '
        'lblMetadata
        '
        Me.lblMetadata.AutoSize = True
        Me.lblMetadata.Location = New System.Drawing.Point(467, 156)
        Me.lblMetadata.Name = "lblMetadata"
        Me.lblMetadata.Size = New System.Drawing.Size(137, 13)
        Me.lblMetadata.TabIndex = 20
        Me.lblMetadata.Text = "(Column Name [Column Type])"
        '
        'lblCounts
        '
        Me.lblCounts.AutoSize = True
        Me.lblCounts.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounts.Location = New System.Drawing.Point(451, 156)
        Me.lblCounts.Name = "lblCounts"
        Me.lblCounts.Size = New System.Drawing.Size(13, 13)
        Me.lblCounts.TabIndex = 2
        Me.lblCounts.Text = "0"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(451, 135)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelectAll.TabIndex = 19
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'LBColumns
        '
        Me.LBColumns.CheckOnClick = True
        Me.LBColumns.FormattingEnabled = True
        Me.LBColumns.Location = New System.Drawing.Point(111, 8)
        Me.LBColumns.Name = "LBColumns"
        Me.LBColumns.Size = New System.Drawing.Size(335, 169)
        Me.LBColumns.TabIndex = 18
        '
        'MetadataHeader
        '
        Me.MetadataHeader.Controls.Add(Me.GroupBox2)
        Me.MetadataHeader.Controls.Add(Me.Label9)
        Me.MetadataHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetadataHeader.Location = New System.Drawing.Point(0, 184)
        Me.MetadataHeader.Name = "MetadataHeader"
        Me.MetadataHeader.Size = New System.Drawing.Size(650, 15)
        Me.MetadataHeader.TabIndex = 99
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(125, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(524, 3)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(3, 1)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(115, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Select Metadata(s) :"
        '
        'DateTimePanel
        '
        Me.DateTimePanel.Controls.Add(Me.Label4)
        Me.DateTimePanel.Controls.Add(Me.cboTimeFormat)
        Me.DateTimePanel.Controls.Add(Me.cboDateFormat)
        Me.DateTimePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateTimePanel.Enabled = False
        Me.DateTimePanel.Location = New System.Drawing.Point(0, 159)
        Me.DateTimePanel.Name = "DateTimePanel"
        Me.DateTimePanel.Size = New System.Drawing.Size(650, 25)
        Me.DateTimePanel.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(108, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Date/Time Format :"
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {"None", "hhmmss", "hhmmtt", "hh:mm:ss", "hh:mm tt", "HHmmss", "HHmm", "HH:mm:ss", "HH:mm", "hh", "HH", "h"})
        Me.cboTimeFormat.Location = New System.Drawing.Point(353, 3)
        Me.cboTimeFormat.Name = "cboTimeFormat"
        Me.cboTimeFormat.Size = New System.Drawing.Size(92, 21)
        Me.cboTimeFormat.TabIndex = 5
        '
        'cboDateFormat
        '
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {"None", "dd-MM-yyyy", "dd/MM/yyyy", "dd.MM.yyyy", "dd MMM yyyy", "dd MMMM yyyy", "d-MMM-yyyy", "M-d-yy", "m-d-yy", "mm-dd-yy", "MM-dd-yy", "M-d-yyyy", "m-d-yyyy", "mm-dd-yyyy", "MM-dd-yyyy", "M/d/yy", "m/d/yy", "mm/dd/yy", "MM/dd/yy", "M/d/yyyy", "m/d/yyyy", "mm/dd/yyyy", "MM/dd/yyyy"})
        Me.cboDateFormat.Location = New System.Drawing.Point(239, 3)
        Me.cboDateFormat.Name = "cboDateFormat"
        Me.cboDateFormat.Size = New System.Drawing.Size(110, 21)
        Me.cboDateFormat.TabIndex = 4
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.AttachmentLabel)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentComboBox)
        Me.AttachmentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttachmentPanel.Enabled = False
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 130)
        Me.AttachmentPanel.Name = "AttachmentPanel"
        Me.AttachmentPanel.Size = New System.Drawing.Size(650, 29)
        Me.AttachmentPanel.TabIndex = 95
        '
        'AttachmentLabel
        '
        Me.AttachmentLabel.AutoSize = True
        Me.AttachmentLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentLabel.Location = New System.Drawing.Point(107, 8)
        Me.AttachmentLabel.Name = "AttachmentLabel"
        Me.AttachmentLabel.Size = New System.Drawing.Size(132, 13)
        Me.AttachmentLabel.TabIndex = 2
        Me.AttachmentLabel.Text = "Attachments Column :"
        '
        'AttachmentComboBox
        '
        Me.AttachmentComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AttachmentComboBox.FormattingEnabled = True
        Me.AttachmentComboBox.Items.AddRange(New Object() {"None"})
        Me.AttachmentComboBox.Location = New System.Drawing.Point(240, 5)
        Me.AttachmentComboBox.Name = "AttachmentComboBox"
        Me.AttachmentComboBox.Size = New System.Drawing.Size(205, 21)
        Me.AttachmentComboBox.TabIndex = 3
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionLabel)
        Me.ActionPanel.Controls.Add(Me.ActionComboBox)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Enabled = False
        Me.ActionPanel.Location = New System.Drawing.Point(0, 101)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(650, 29)
        Me.ActionPanel.TabIndex = 94
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(108, 8)
        Me.ActionLabel.Name = "ActionLabel"
        Me.ActionLabel.Size = New System.Drawing.Size(106, 13)
        Me.ActionLabel.TabIndex = 2
        Me.ActionLabel.Text = "Action Column :"
        '
        'ActionComboBox
        '
        Me.ActionComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionComboBox.FormattingEnabled = True
        Me.ActionComboBox.Location = New System.Drawing.Point(240, 5)
        Me.ActionComboBox.Name = "ActionComboBox"
        Me.ActionComboBox.Size = New System.Drawing.Size(204, 21)
        Me.ActionComboBox.TabIndex = 3
        '
        'ReferencePanel
        '
        Me.ReferencePanel.Controls.Add(Me.Label2)
        Me.ReferencePanel.Controls.Add(Me.Label1)
        Me.ReferencePanel.Controls.Add(Me.ReferenceLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceComboBox)
        Me.ReferencePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferencePanel.Enabled = False
        Me.ReferencePanel.Location = New System.Drawing.Point(0, 72)
        Me.ReferencePanel.Name = "ReferencePanel"
        Me.ReferencePanel.Size = New System.Drawing.Size(650, 29)
        Me.ReferencePanel.TabIndex = 93
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(451, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(186, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "This is used to identify your item in "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Reference * :"
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = True
        Me.ReferenceLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceLabel.Location = New System.Drawing.Point(108, 8)
        Me.ReferenceLabel.Name = "ReferenceLabel"
        Me.ReferenceLabel.Size = New System.Drawing.Size(126, 13)
        Me.ReferenceLabel.TabIndex = 5
        Me.ReferenceLabel.Text = "What is your Folder ?"
        '
        'ReferenceComboBox
        '
        Me.ReferenceComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReferenceComboBox.FormattingEnabled = True
        Me.ReferenceComboBox.Location = New System.Drawing.Point(240, 5)
        Me.ReferenceComboBox.Name = "ReferenceComboBox"
        Me.ReferenceComboBox.Size = New System.Drawing.Size(205, 21)
        Me.ReferenceComboBox.TabIndex = 6
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.ViewSampleMetadataButton)
        Me.FileNamePanel.Controls.Add(Me.BatchReferencePanel)
        Me.FileNamePanel.Controls.Add(Me.lblFileName)
        Me.FileNamePanel.Controls.Add(Me.txtFileName)
        Me.FileNamePanel.Controls.Add(Me.cmdBrowse)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 16)
        Me.FileNamePanel.Name = "FileNamePanel"
        Me.FileNamePanel.Size = New System.Drawing.Size(650, 56)
        Me.FileNamePanel.TabIndex = 91
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(569, 3)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = "ViewSampleMetadataButton"
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(73, 23)
        Me.ViewSampleMetadataButton.TabIndex = 3
        Me.ViewSampleMetadataButton.Text = "Sample"
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'BatchReferencePanel
        '
        Me.BatchReferencePanel.Controls.Add(Me.SheetNamePanel)
        Me.BatchReferencePanel.Controls.Add(Me.ButtonsPanel)
        Me.BatchReferencePanel.Controls.Add(Me.ButtonsSeperator)
        Me.BatchReferencePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BatchReferencePanel.Location = New System.Drawing.Point(0, 27)
        Me.BatchReferencePanel.Name = "BatchReferencePanel"
        Me.BatchReferencePanel.Size = New System.Drawing.Size(650, 29)
        Me.BatchReferencePanel.TabIndex = 78
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.HiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = "SheetNamePanel"
        Me.SheetNamePanel.Size = New System.Drawing.Size(484, 27)
        Me.SheetNamePanel.TabIndex = 0
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Enabled = False
        Me.HiddenSheetButton.Location = New System.Drawing.Point(452, 2)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = "HiddenSheetButton"
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 2
        Me.HiddenSheetButton.Text = "..."
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(111, 3)
        Me.cboSheetName.Name = "cboSheetName"
        Me.cboSheetName.Size = New System.Drawing.Size(334, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSheetName.Location = New System.Drawing.Point(3, 6)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(100, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = "Sheet Name * :"
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(484, 0)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(166, 27)
        Me.ButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(84, 3)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(3, 3)
        Me.cmdViewExtractedMetadata.Name = "cmdViewExtractedMetadata"
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(75, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = "View"
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'ButtonsSeperator
        '
        Me.ButtonsSeperator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsSeperator.Location = New System.Drawing.Point(0, 27)
        Me.ButtonsSeperator.Name = "ButtonsSeperator"
        Me.ButtonsSeperator.Size = New System.Drawing.Size(650, 2)
        Me.ButtonsSeperator.TabIndex = 9
        Me.ButtonsSeperator.TabStop = False
        Me.ButtonsSeperator.Visible = False
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(3, 6)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(90, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "File Name * :"
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(111, 3)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(419, 20)
        Me.txtFileName.TabIndex = 1
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(534, 2)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'FileHeader
        '
        Me.FileHeader.Controls.Add(Me.headerRow)
        Me.FileHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileHeader.Location = New System.Drawing.Point(0, 0)
        Me.FileHeader.Name = "FileHeader"
        Me.FileHeader.Size = New System.Drawing.Size(650, 16)
        Me.FileHeader.TabIndex = 90
        '
        'headerRow
        '
        Me.headerRow.Controls.Add(Me.Label6)
        Me.headerRow.Controls.Add(Me.GroupBox1)
        Me.headerRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerRow.Location = New System.Drawing.Point(0, 0)
        Me.headerRow.Name = "headerRow"
        Me.headerRow.Size = New System.Drawing.Size(650, 14)
        Me.headerRow.TabIndex = 31
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 2)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Browse Lookup :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(96, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(541, 3)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'DateTimeFormatLabel
        '
        Me.DateTimeFormatLabel.AutoSize = True
        Me.DateTimeFormatLabel.Location = New System.Drawing.Point(108, 8)
        Me.DateTimeFormatLabel.Name = "DateTimeFormatLabel"
        Me.DateTimeFormatLabel.Size = New System.Drawing.Size(115, 13)
        Me.DateTimeFormatLabel.TabIndex = 0
        Me.DateTimeFormatLabel.Text = "Date/Time Format :"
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
        'LookupFileSelectorDialog
        '
        Me.LookupFileSelectorDialog.Filter = "Lookup Files | *.xls; *.xlsx; *.xlsm; *.csv|Excel Files(97-2003) (*.xls)|*.xls|Ex" & _
            "cel Files (2007+) (*.xlsx, *.xlsm)|*.xlsx; *.xlsm|Comma Seperated files (*.csv)|" & _
            "*.csv|All Files|*.*"
        Me.LookupFileSelectorDialog.Title = "Select The Lookup File"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'MappingLoadOption
        '
        Me.Controls.Add(Me.PnlBody)
        Me.Description = resources.GetString("$this.Description")
        Me.Name = "MappingLoadOption"
        Me.Size = New System.Drawing.Size(650, 379)
        Me.Title = "Metadata Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlBody.ResumeLayout(False)
        Me.MetadataColumns.ResumeLayout(False)
        Me.MetadataColumns.PerformLayout()
        Me.MetadataHeader.ResumeLayout(False)
        Me.MetadataHeader.PerformLayout()
        Me.DateTimePanel.ResumeLayout(False)
        Me.DateTimePanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.ReferencePanel.ResumeLayout(False)
        Me.ReferencePanel.PerformLayout()
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.BatchReferencePanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.FileHeader.ResumeLayout(False)
        Me.headerRow.ResumeLayout(False)
        Me.headerRow.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlBody As System.Windows.Forms.Panel
    Friend WithEvents DateTimeFormatLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents ActionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents BatchReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents ButtonsSeperator As System.Windows.Forms.GroupBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents FileHeader As System.Windows.Forms.Panel
    Friend WithEvents headerRow As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MetadataColumns As System.Windows.Forms.Panel
    Friend WithEvents lblMetadata As System.Windows.Forms.Label
    Friend WithEvents lblCounts As System.Windows.Forms.Label
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents LBColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents MetadataHeader As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LookupFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DateTimePanel As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
