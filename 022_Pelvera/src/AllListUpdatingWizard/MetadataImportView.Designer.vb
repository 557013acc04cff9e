Namespace AllListUpdatingWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataImportView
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataImportView))
        Me.LookupFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.HiddenSheetButton = New System.Windows.Forms.Button()
        Me.cboSheetName = New System.Windows.Forms.ComboBox()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ReferenceLabel = New System.Windows.Forms.Label()
        Me.ReferenceComboBox = New System.Windows.Forms.ComboBox()
        Me.AttachmentComboBox = New System.Windows.Forms.ComboBox()
        Me.AttachmentLabel = New System.Windows.Forms.Label()
        Me.DateTimeFormatLabel = New System.Windows.Forms.Label()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button()
        Me.ButtonsSeperator = New System.Windows.Forms.GroupBox()
        Me.BatchReferencePanel = New System.Windows.Forms.Panel()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.FileNamePanel = New System.Windows.Forms.Panel()
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlBody = New System.Windows.Forms.Panel()
        Me.ColumnsPanel = New System.Windows.Forms.Panel()
        Me.AllowFillInSettingsButton = New System.Windows.Forms.Button()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.ImportOptionPanel = New System.Windows.Forms.Panel()
        Me.optDonotImport = New System.Windows.Forms.RadioButton()
        Me.optIgnoreSelected = New System.Windows.Forms.RadioButton()
        Me.optImportSelected = New System.Windows.Forms.RadioButton()
        Me.optImportAll = New System.Windows.Forms.RadioButton()
        Me.lblColumnOptions = New System.Windows.Forms.Label()
        Me.lbColumns = New System.Windows.Forms.CheckedListBox()
        Me.FailSafePanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ErrorOptionComboBox = New System.Windows.Forms.ComboBox()
        Me.ErrorLabel = New System.Windows.Forms.Label()
        Me.SkipTheItemCheckbox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DateTimePanel = New System.Windows.Forms.Panel()
        Me.AttachmentPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.ActionLabel = New System.Windows.Forms.Label()
        Me.ActionComboBox = New System.Windows.Forms.ComboBox()
        Me.ReferencePanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolTipManager = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetNamePanel.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.BatchReferencePanel.SuspendLayout()
        Me.FileNamePanel.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlBody.SuspendLayout()
        Me.ColumnsPanel.SuspendLayout()
        Me.ImportOptionPanel.SuspendLayout()
        Me.FailSafePanel.SuspendLayout()
        Me.DateTimePanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ReferencePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LookupFileSelectorDialog
        '
        Me.LookupFileSelectorDialog.Filter = ResourceStrings.blr()
        Me.LookupFileSelectorDialog.Title = ResourceStrings.bls()
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.HiddenSheetButton)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Name = ResourceStrings.bru()
        Me.SheetNamePanel.Size = New System.Drawing.Size(477, 27)
        Me.SheetNamePanel.TabIndex = 0
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Enabled = False
        Me.HiddenSheetButton.Location = New System.Drawing.Point(445, 2)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = ResourceStrings.brv()
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 2
        Me.HiddenSheetButton.Text = ResourceStrings.Ч()
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(111, 3)
        Me.cboSheetName.Name = ResourceStrings.brw()
        Me.cboSheetName.Size = New System.Drawing.Size(328, 21)
        Me.cboSheetName.TabIndex = 1
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSheetName.Location = New System.Drawing.Point(3, 6)
        Me.lblSheetName.Name = ResourceStrings.brx()
        Me.lblSheetName.Size = New System.Drawing.Size(100, 13)
        Me.lblSheetName.TabIndex = 0
        Me.lblSheetName.Text = ResourceStrings.drx()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = ResourceStrings.М()
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = ResourceStrings.brj()
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = True
        Me.ReferenceLabel.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceLabel.Location = New System.Drawing.Point(108, 3)
        Me.ReferenceLabel.Name = ResourceStrings.brk()
        Me.ReferenceLabel.Size = New System.Drawing.Size(126, 13)
        Me.ReferenceLabel.TabIndex = 1
        Me.ReferenceLabel.Text = ResourceStrings.brl()
        '
        'ReferenceComboBox
        '
        Me.ReferenceComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReferenceComboBox.FormattingEnabled = True
        Me.ReferenceComboBox.Location = New System.Drawing.Point(240, 0)
        Me.ReferenceComboBox.Name = ResourceStrings.brm()
        Me.ReferenceComboBox.Size = New System.Drawing.Size(199, 21)
        Me.ReferenceComboBox.TabIndex = 2
        '
        'AttachmentComboBox
        '
        Me.AttachmentComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AttachmentComboBox.FormattingEnabled = True
        Me.AttachmentComboBox.Items.AddRange(New Object() {ResourceStrings.blk()})
        Me.AttachmentComboBox.Location = New System.Drawing.Point(240, 0)
        Me.AttachmentComboBox.Name = ResourceStrings.brc()
        Me.AttachmentComboBox.Size = New System.Drawing.Size(199, 21)
        Me.AttachmentComboBox.TabIndex = 1
        '
        'AttachmentLabel
        '
        Me.AttachmentLabel.AutoSize = True
        Me.AttachmentLabel.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentLabel.Location = New System.Drawing.Point(108, 3)
        Me.AttachmentLabel.Name = ResourceStrings.bra()
        Me.AttachmentLabel.Size = New System.Drawing.Size(132, 13)
        Me.AttachmentLabel.TabIndex = 0
        Me.AttachmentLabel.Text = ResourceStrings.brb()
        '
        'DateTimeFormatLabel
        '
        Me.DateTimeFormatLabel.AutoSize = True
        Me.DateTimeFormatLabel.Location = New System.Drawing.Point(108, 3)
        Me.DateTimeFormatLabel.Name = ResourceStrings.bpo()
        Me.DateTimeFormatLabel.Size = New System.Drawing.Size(112, 13)
        Me.DateTimeFormatLabel.TabIndex = 0
        Me.DateTimeFormatLabel.Text = ResourceStrings.bpp()
        '
        'cboDateFormat
        '
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {ResourceStrings.bqd(), ResourceStrings.bqe(), ResourceStrings.Ύ(), ResourceStrings.bqf(), ResourceStrings.bqg(), ResourceStrings.bqh(), ResourceStrings.bqi(), ResourceStrings.bqj(), ResourceStrings.bqk(), ResourceStrings.bql(), ResourceStrings.bqm(), ResourceStrings.bqn(), ResourceStrings.bqo(), ResourceStrings.bqp(), ResourceStrings.bqq(), ResourceStrings.bqr(), ResourceStrings.bqs(), ResourceStrings.drw(), ResourceStrings.bqt(), ResourceStrings.bqu(), ResourceStrings.bqv(), ResourceStrings.bqw(), ResourceStrings.bqx()})
        Me.cboDateFormat.Location = New System.Drawing.Point(240, 0)
        Me.cboDateFormat.Name = ResourceStrings.bqy()
        Me.cboDateFormat.Size = New System.Drawing.Size(104, 21)
        Me.cboDateFormat.TabIndex = 1
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {ResourceStrings.bpq(), ResourceStrings.bpr(), ResourceStrings.bps(), ResourceStrings.bpt(), ResourceStrings.bpu(), ResourceStrings.bpv(), ResourceStrings.bpw(), ResourceStrings.bpx(), ResourceStrings.bpy(), ResourceStrings.bpz(), ResourceStrings.bqa(), ResourceStrings.bqb()})
        Me.cboTimeFormat.Location = New System.Drawing.Point(350, 0)
        Me.cboTimeFormat.Name = ResourceStrings.bqc()
        Me.cboTimeFormat.Size = New System.Drawing.Size(89, 21)
        Me.cboTimeFormat.TabIndex = 2
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Location = New System.Drawing.Point(477, 0)
        Me.ButtonsPanel.Name = ResourceStrings.bry()
        Me.ButtonsPanel.Size = New System.Drawing.Size(166, 27)
        Me.ButtonsPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = ResourceStrings.brz()
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(84, 3)
        Me.cmdClear.Name = ResourceStrings.bsa()
        Me.cmdClear.Size = New System.Drawing.Size(75, 23)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = ResourceStrings.bsb()
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(3, 3)
        Me.cmdViewExtractedMetadata.Name = ResourceStrings.bsc()
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(75, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 0
        Me.cmdViewExtractedMetadata.Text = ResourceStrings.bsd()
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'ButtonsSeperator
        '
        Me.ButtonsSeperator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsSeperator.Location = New System.Drawing.Point(0, 27)
        Me.ButtonsSeperator.Name = ResourceStrings.bse()
        Me.ButtonsSeperator.Size = New System.Drawing.Size(643, 2)
        Me.ButtonsSeperator.TabIndex = 9
        Me.ButtonsSeperator.TabStop = False
        Me.ButtonsSeperator.Visible = False
        '
        'BatchReferencePanel
        '
        Me.BatchReferencePanel.Controls.Add(Me.SheetNamePanel)
        Me.BatchReferencePanel.Controls.Add(Me.ButtonsPanel)
        Me.BatchReferencePanel.Controls.Add(Me.ButtonsSeperator)
        Me.BatchReferencePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BatchReferencePanel.Location = New System.Drawing.Point(0, 27)
        Me.BatchReferencePanel.Name = ResourceStrings.brt()
        Me.BatchReferencePanel.Size = New System.Drawing.Size(643, 29)
        Me.BatchReferencePanel.TabIndex = 1
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(3, 6)
        Me.lblFileName.Name = ResourceStrings.bsf()
        Me.lblFileName.Size = New System.Drawing.Size(90, 13)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = ResourceStrings.bsg()
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(111, 3)
        Me.txtFileName.Name = ResourceStrings.bsh()
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(451, 20)
        Me.txtFileName.TabIndex = 1
        '
        'FileNamePanel
        '
        Me.FileNamePanel.Controls.Add(Me.ViewSampleMetadataButton)
        Me.FileNamePanel.Controls.Add(Me.lblFileName)
        Me.FileNamePanel.Controls.Add(Me.txtFileName)
        Me.FileNamePanel.Controls.Add(Me.cmdBrowse)
        Me.FileNamePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.FileNamePanel.Name = ResourceStrings.brq()
        Me.FileNamePanel.Size = New System.Drawing.Size(643, 27)
        Me.FileNamePanel.TabIndex = 0
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.Image = CType(resources.GetObject(ResourceStrings.brr()), System.Drawing.Image)
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(600, 2)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = ResourceStrings.brs()
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(35, 24)
        Me.ViewSampleMetadataButton.TabIndex = 3
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(568, 3)
        Me.cmdBrowse.Name = ResourceStrings.bsi()
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 23)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = ResourceStrings.Ч()
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = ResourceStrings.blt()
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(111, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = ResourceStrings.blu()
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.CSVToolStripMenuItem.Text = ResourceStrings.blv()
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = ResourceStrings.blw()
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ExcelToolStripMenuItem.Text = ResourceStrings.blx()
        '
        'pnlBody
        '
        Me.pnlBody.Controls.Add(Me.ColumnsPanel)
        Me.pnlBody.Controls.Add(Me.FailSafePanel)
        Me.pnlBody.Controls.Add(Me.DateTimePanel)
        Me.pnlBody.Controls.Add(Me.AttachmentPanel)
        Me.pnlBody.Controls.Add(Me.ActionPanel)
        Me.pnlBody.Controls.Add(Me.ReferencePanel)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Enabled = False
        Me.pnlBody.Location = New System.Drawing.Point(0, 56)
        Me.pnlBody.Name = ResourceStrings.btg()
        Me.pnlBody.Size = New System.Drawing.Size(643, 252)
        Me.pnlBody.TabIndex = 2
        '
        'ColumnsPanel
        '
        Me.ColumnsPanel.Controls.Add(Me.AllowFillInSettingsButton)
        Me.ColumnsPanel.Controls.Add(Me.chkSelectAll)
        Me.ColumnsPanel.Controls.Add(Me.ImportOptionPanel)
        Me.ColumnsPanel.Controls.Add(Me.lblColumnOptions)
        Me.ColumnsPanel.Controls.Add(Me.lbColumns)
        Me.ColumnsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColumnsPanel.Location = New System.Drawing.Point(0, 104)
        Me.ColumnsPanel.Name = ResourceStrings.bth()
        Me.ColumnsPanel.Size = New System.Drawing.Size(643, 98)
        Me.ColumnsPanel.TabIndex = 4
        Me.ColumnsPanel.Visible = False
        '
        'AllowFillInSettingsButton
        '
        Me.AllowFillInSettingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AllowFillInSettingsButton.Location = New System.Drawing.Point(536, 2)
        Me.AllowFillInSettingsButton.Name = ResourceStrings.bti()
        Me.AllowFillInSettingsButton.Size = New System.Drawing.Size(99, 24)
        Me.AllowFillInSettingsButton.TabIndex = 2
        Me.AllowFillInSettingsButton.Text = ResourceStrings.btj()
        Me.ToolTipManager.SetToolTip(Me.AllowFillInSettingsButton, ResourceStrings.btk())
        Me.AllowFillInSettingsButton.UseVisualStyleBackColor = True
        Me.AllowFillInSettingsButton.Visible = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(538, 75)
        Me.chkSelectAll.Name = ResourceStrings.btl()
        Me.chkSelectAll.Size = New System.Drawing.Size(69, 17)
        Me.chkSelectAll.TabIndex = 3
        Me.chkSelectAll.Text = ResourceStrings.btm()
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'ImportOptionPanel
        '
        Me.ImportOptionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportOptionPanel.Controls.Add(Me.optDonotImport)
        Me.ImportOptionPanel.Controls.Add(Me.optIgnoreSelected)
        Me.ImportOptionPanel.Controls.Add(Me.optImportSelected)
        Me.ImportOptionPanel.Controls.Add(Me.optImportAll)
        Me.ImportOptionPanel.Location = New System.Drawing.Point(111, 1)
        Me.ImportOptionPanel.Name = ResourceStrings.btn()
        Me.ImportOptionPanel.Size = New System.Drawing.Size(186, 96)
        Me.ImportOptionPanel.TabIndex = 0
        '
        'optDonotImport
        '
        Me.optDonotImport.AutoSize = True
        Me.optDonotImport.Dock = System.Windows.Forms.DockStyle.Top
        Me.optDonotImport.Location = New System.Drawing.Point(0, 0)
        Me.optDonotImport.Name = ResourceStrings.bto()
        Me.optDonotImport.Size = New System.Drawing.Size(186, 17)
        Me.optDonotImport.TabIndex = 0
        Me.optDonotImport.Text = ResourceStrings.btp()
        Me.optDonotImport.UseVisualStyleBackColor = True
        '
        'optIgnoreSelected
        '
        Me.optIgnoreSelected.AutoSize = True
        Me.optIgnoreSelected.Location = New System.Drawing.Point(0, 72)
        Me.optIgnoreSelected.Name = ResourceStrings.btq()
        Me.optIgnoreSelected.Size = New System.Drawing.Size(140, 17)
        Me.optIgnoreSelected.TabIndex = 3
        Me.optIgnoreSelected.Text = ResourceStrings.btr()
        Me.optIgnoreSelected.UseVisualStyleBackColor = True
        '
        'optImportSelected
        '
        Me.optImportSelected.AutoSize = True
        Me.optImportSelected.Location = New System.Drawing.Point(0, 47)
        Me.optImportSelected.Name = ResourceStrings.bts()
        Me.optImportSelected.Size = New System.Drawing.Size(161, 17)
        Me.optImportSelected.TabIndex = 2
        Me.optImportSelected.Text = ResourceStrings.btt()
        Me.optImportSelected.UseVisualStyleBackColor = True
        '
        'optImportAll
        '
        Me.optImportAll.AutoSize = True
        Me.optImportAll.Checked = True
        Me.optImportAll.Location = New System.Drawing.Point(0, 24)
        Me.optImportAll.Name = ResourceStrings.btu()
        Me.optImportAll.Size = New System.Drawing.Size(109, 17)
        Me.optImportAll.TabIndex = 1
        Me.optImportAll.TabStop = True
        Me.optImportAll.Text = ResourceStrings.btv()
        Me.optImportAll.UseVisualStyleBackColor = True
        '
        'lblColumnOptions
        '
        Me.lblColumnOptions.AutoSize = True
        Me.lblColumnOptions.Location = New System.Drawing.Point(2, 2)
        Me.lblColumnOptions.Name = ResourceStrings.btw()
        Me.lblColumnOptions.Size = New System.Drawing.Size(93, 13)
        Me.lblColumnOptions.TabIndex = 0
        Me.lblColumnOptions.Text = ResourceStrings.btx()
        '
        'lbColumns
        '
        Me.lbColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbColumns.FormattingEnabled = True
        Me.lbColumns.IntegralHeight = False
        Me.lbColumns.Location = New System.Drawing.Point(303, 2)
        Me.lbColumns.Name = ResourceStrings.bty()
        Me.lbColumns.Size = New System.Drawing.Size(227, 90)
        Me.lbColumns.TabIndex = 1
        '
        'FailSafePanel
        '
        Me.FailSafePanel.Controls.Add(Me.GroupBox1)
        Me.FailSafePanel.Controls.Add(Me.ErrorOptionComboBox)
        Me.FailSafePanel.Controls.Add(Me.ErrorLabel)
        Me.FailSafePanel.Controls.Add(Me.SkipTheItemCheckbox)
        Me.FailSafePanel.Controls.Add(Me.Label5)
        Me.FailSafePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FailSafePanel.Location = New System.Drawing.Point(0, 202)
        Me.FailSafePanel.Name = ResourceStrings.btz()
        Me.FailSafePanel.Size = New System.Drawing.Size(643, 50)
        Me.FailSafePanel.TabIndex = 5
        Me.FailSafePanel.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = ResourceStrings.bsl()
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Size = New System.Drawing.Size(643, 2)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'ErrorOptionComboBox
        '
        Me.ErrorOptionComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorOptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ErrorOptionComboBox.FormattingEnabled = True
        Me.ErrorOptionComboBox.Items.AddRange(New Object() {ResourceStrings.btb(), ResourceStrings.btf()})
        Me.ErrorOptionComboBox.Location = New System.Drawing.Point(445, 26)
        Me.ErrorOptionComboBox.Name = ResourceStrings.bua()
        Me.ErrorOptionComboBox.Size = New System.Drawing.Size(124, 21)
        Me.ErrorOptionComboBox.TabIndex = 3
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.Location = New System.Drawing.Point(108, 29)
        Me.ErrorLabel.Name = ResourceStrings.bub()
        Me.ErrorLabel.Size = New System.Drawing.Size(307, 13)
        Me.ErrorLabel.TabIndex = 2
        Me.ErrorLabel.Text = ResourceStrings.buc()
        '
        'SkipTheItemCheckbox
        '
        Me.SkipTheItemCheckbox.AutoSize = True
        Me.SkipTheItemCheckbox.Location = New System.Drawing.Point(111, 6)
        Me.SkipTheItemCheckbox.Name = ResourceStrings.bud()
        Me.SkipTheItemCheckbox.Size = New System.Drawing.Size(367, 17)
        Me.SkipTheItemCheckbox.TabIndex = 1
        Me.SkipTheItemCheckbox.Text = ResourceStrings.bue()
        Me.SkipTheItemCheckbox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 5)
        Me.Label5.Name = ResourceStrings.bjp()
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = ResourceStrings.buf()
        '
        'DateTimePanel
        '
        Me.DateTimePanel.Controls.Add(Me.DateTimeFormatLabel)
        Me.DateTimePanel.Controls.Add(Me.cboTimeFormat)
        Me.DateTimePanel.Controls.Add(Me.cboDateFormat)
        Me.DateTimePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateTimePanel.Location = New System.Drawing.Point(0, 78)
        Me.DateTimePanel.Name = ResourceStrings.bpn()
        Me.DateTimePanel.Size = New System.Drawing.Size(643, 26)
        Me.DateTimePanel.TabIndex = 3
        Me.DateTimePanel.Visible = False
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.AttachmentLabel)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentComboBox)
        Me.AttachmentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 52)
        Me.AttachmentPanel.Name = ResourceStrings.bqz()
        Me.AttachmentPanel.Size = New System.Drawing.Size(643, 26)
        Me.AttachmentPanel.TabIndex = 2
        Me.AttachmentPanel.Visible = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ActionLabel)
        Me.ActionPanel.Controls.Add(Me.ActionComboBox)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 26)
        Me.ActionPanel.Name = ResourceStrings.brd()
        Me.ActionPanel.Size = New System.Drawing.Size(643, 26)
        Me.ActionPanel.TabIndex = 1
        Me.ActionPanel.Visible = False
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(108, 3)
        Me.ActionLabel.Name = ResourceStrings.bre()
        Me.ActionLabel.Size = New System.Drawing.Size(106, 13)
        Me.ActionLabel.TabIndex = 0
        Me.ActionLabel.Text = ResourceStrings.brf()
        '
        'ActionComboBox
        '
        Me.ActionComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionComboBox.FormattingEnabled = True
        Me.ActionComboBox.Location = New System.Drawing.Point(240, 0)
        Me.ActionComboBox.Name = ResourceStrings.brg()
        Me.ActionComboBox.Size = New System.Drawing.Size(199, 21)
        Me.ActionComboBox.TabIndex = 1
        '
        'ReferencePanel
        '
        Me.ReferencePanel.Controls.Add(Me.Label2)
        Me.ReferencePanel.Controls.Add(Me.Label1)
        Me.ReferencePanel.Controls.Add(Me.ReferenceLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceComboBox)
        Me.ReferencePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferencePanel.Location = New System.Drawing.Point(0, 0)
        Me.ReferencePanel.Name = ResourceStrings.brh()
        Me.ReferencePanel.Size = New System.Drawing.Size(643, 26)
        Me.ReferencePanel.TabIndex = 0
        Me.ReferencePanel.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(445, 3)
        Me.Label2.Name = ResourceStrings.Ш()
        Me.Label2.Size = New System.Drawing.Size(186, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = ResourceStrings.bri()
        '
        'MetadataImportView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.BatchReferencePanel)
        Me.Controls.Add(Me.FileNamePanel)
        Me.Description = resources.GetString(ResourceStrings.bsm())
        Me.Name = ResourceStrings.blp()
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = ResourceStrings.bso()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.BatchReferencePanel.ResumeLayout(False)
        Me.FileNamePanel.ResumeLayout(False)
        Me.FileNamePanel.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlBody.ResumeLayout(False)
        Me.ColumnsPanel.ResumeLayout(False)
        Me.ColumnsPanel.PerformLayout()
        Me.ImportOptionPanel.ResumeLayout(False)
        Me.ImportOptionPanel.PerformLayout()
        Me.FailSafePanel.ResumeLayout(False)
        Me.FailSafePanel.PerformLayout()
        Me.DateTimePanel.ResumeLayout(False)
        Me.DateTimePanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.ReferencePanel.ResumeLayout(False)
        Me.ReferencePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LookupFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents ButtonsSeperator As System.Windows.Forms.GroupBox
    Friend WithEvents BatchReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents FileNamePanel As System.Windows.Forms.Panel
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents pnlBody As System.Windows.Forms.Panel
    Friend WithEvents ActionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FailSafePanel As System.Windows.Forms.Panel
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents DateTimeFormatLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SkipTheItemCheckbox As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ErrorOptionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DateTimePanel As System.Windows.Forms.Panel
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnsPanel As System.Windows.Forms.Panel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents ImportOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents optDonotImport As System.Windows.Forms.RadioButton
    Friend WithEvents optIgnoreSelected As System.Windows.Forms.RadioButton
    Friend WithEvents optImportSelected As System.Windows.Forms.RadioButton
    Friend WithEvents optImportAll As System.Windows.Forms.RadioButton
    Friend WithEvents lblColumnOptions As System.Windows.Forms.Label
    Friend WithEvents lbColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AllowFillInSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ToolTipManager As System.Windows.Forms.ToolTip

End Class
End Namespace
