Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataFilePage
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
        Me.components = New System.ComponentModel.Container()
        Me.mappingPanel = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.lblMetadata = New System.Windows.Forms.Label()
        Me.lblCounts = New System.Windows.Forms.Label()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.LBColumns = New System.Windows.Forms.CheckedListBox()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DateFormatPanel = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.HiddenSheetButton = New System.Windows.Forms.Button()
        Me.cboSheetName = New System.Windows.Forms.ComboBox()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdViewExtractedMetadata = New System.Windows.Forms.Button()
        Me.pnlUseBatchAsMetadata = New System.Windows.Forms.Panel()
        Me.UseBatchFileAsMetadataCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.ViewSampleMetadataButton = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EXCELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mappingPanel.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.DateFormatPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.ButtonsPanel.SuspendLayout()
        Me.pnlUseBatchAsMetadata.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mappingPanel
        '
        Me.mappingPanel.Controls.Add(Me.Panel20)
        Me.mappingPanel.Controls.Add(Me.Panel21)
        Me.mappingPanel.Controls.Add(Me.DateFormatPanel)
        Me.mappingPanel.Controls.Add(Me.ActionPanel)
        Me.mappingPanel.Controls.Add(Me.pnlUseBatchAsMetadata)
        Me.mappingPanel.Controls.Add(Me.Panel16)
        Me.mappingPanel.Controls.Add(Me.Panel6)
        Me.mappingPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mappingPanel.Location = New System.Drawing.Point(0, 0)
        Me.mappingPanel.Name = "mappingPanel"
        Me.mappingPanel.Size = New System.Drawing.Size(636, 361)
        Me.mappingPanel.TabIndex = 0
        Me.mappingPanel.Visible = False
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.ButtonRefresh)
        Me.Panel20.Controls.Add(Me.lblMetadata)
        Me.Panel20.Controls.Add(Me.lblCounts)
        Me.Panel20.Controls.Add(Me.chkSelectAll)
        Me.Panel20.Controls.Add(Me.LBColumns)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel20.Enabled = False
        Me.Panel20.Location = New System.Drawing.Point(0, 146)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(636, 215)
        Me.Panel20.TabIndex = 18
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.Image = Global.My.Resources.Resources.Load
        Me.ButtonRefresh.Location = New System.Drawing.Point(425, 6)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(26, 23)
        Me.ButtonRefresh.TabIndex = 22
        Me.ButtonRefresh.UseVisualStyleBackColor = True
        '
        'lblMetadata
        '
        Me.lblMetadata.AutoSize = True
        Me.lblMetadata.Location = New System.Drawing.Point(443, 199)
        Me.lblMetadata.Name = "lblMetadata"
        Me.lblMetadata.Size = New System.Drawing.Size(137, 13)
        Me.lblMetadata.TabIndex = 21
        Me.lblMetadata.Text = "Total columns in metadata"
        '
        'lblCounts
        '
        Me.lblCounts.AutoSize = True
        Me.lblCounts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCounts.Location = New System.Drawing.Point(426, 199)
        Me.lblCounts.Name = "lblCounts"
        Me.lblCounts.Size = New System.Drawing.Size(13, 13)
        Me.lblCounts.TabIndex = 2
        Me.lblCounts.Text = "0"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(425, 180)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelectAll.TabIndex = 20
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'LBColumns
        '
        Me.LBColumns.CheckOnClick = True
        Me.LBColumns.FormattingEnabled = True
        Me.LBColumns.Location = New System.Drawing.Point(74, 6)
        Me.LBColumns.Name = "LBColumns"
        Me.LBColumns.Size = New System.Drawing.Size(346, 199)
        Me.LBColumns.TabIndex = 19
        '
        'Panel21
        '
        Me.Panel21.Controls.Add(Me.GroupBox2)
        Me.Panel21.Controls.Add(Me.Label9)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel21.Location = New System.Drawing.Point(0, 126)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(636, 20)
        Me.Panel21.TabIndex = 17
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(147, 11)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(486, 3)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(2, 4)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(148, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Metadata columns to import"
        '
        'DateFormatPanel
        '
        Me.DateFormatPanel.Controls.Add(Me.Label8)
        Me.DateFormatPanel.Controls.Add(Me.cboTimeFormat)
        Me.DateFormatPanel.Controls.Add(Me.cboDateFormat)
        Me.DateFormatPanel.Controls.Add(Me.Label1)
        Me.DateFormatPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateFormatPanel.Enabled = False
        Me.DateFormatPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateFormatPanel.Location = New System.Drawing.Point(0, 93)
        Me.DateFormatPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DateFormatPanel.Name = "DateFormatPanel"
        Me.DateFormatPanel.Size = New System.Drawing.Size(636, 33)
        Me.DateFormatPanel.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(230, 9)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Time format:"
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {Global.My.Resources.Resources.BlankString, Global.My.Resources.Resources.DateFormat_TimeFormat_1, Global.My.Resources.Resources.DateFormat_TimeFormat_2, Global.My.Resources.Resources.DateFormat_TimeFormat_3, Global.My.Resources.Resources.DateFormat_TimeFormat_4, Global.My.Resources.Resources.DateFormat_TimeFormat_5, Global.My.Resources.Resources.DateFormat_TimeFormat_6, Global.My.Resources.Resources.DateFormat_TimeFormat_7, Global.My.Resources.Resources.DateFormat_TimeFormat_8, Global.My.Resources.Resources.DateFormat_TimeFormat_9, Global.My.Resources.Resources.DateFormat_TimeFormat_10, Global.My.Resources.Resources.DateFormat_TimeFormat_11, Global.My.Resources.Resources.DateFormat_TimeFormat_12, Global.My.Resources.Resources.DateFormat_TimeFormat_13, Global.My.Resources.Resources.DateFormat_TimeFormat_14})
        Me.cboTimeFormat.Location = New System.Drawing.Point(305, 6)
        Me.cboTimeFormat.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboTimeFormat.Name = "cboTimeFormat"
        Me.cboTimeFormat.Size = New System.Drawing.Size(118, 21)
        Me.cboTimeFormat.TabIndex = 16
        '
        'cboDateFormat
        '
        Me.cboDateFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {Global.My.Resources.Resources.DateFormat_1, Global.My.Resources.Resources.DateFormat_2, Global.My.Resources.Resources.DateFormat_3, Global.My.Resources.Resources.DateFormat_4, Global.My.Resources.Resources.DateFormat_5, Global.My.Resources.Resources.DateFormat_6, Global.My.Resources.Resources.DateFormat_7, Global.My.Resources.Resources.DateFormat_8, Global.My.Resources.Resources.DateFormat_9, Global.My.Resources.Resources.DateFormat_10, Global.My.Resources.Resources.DateFormat_11, Global.My.Resources.Resources.DateFormat_12, Global.My.Resources.Resources.DateFormat_13, Global.My.Resources.Resources.DateFormat_14, Global.My.Resources.Resources.DateFormat_15, Global.My.Resources.Resources.DateFormat_16, Global.My.Resources.Resources.DateFormat_17, Global.My.Resources.Resources.DateFormat_18, Global.My.Resources.Resources.DateFormat_19, Global.My.Resources.Resources.DateFormat_20, Global.My.Resources.Resources.DateFormat_21, Global.My.Resources.Resources.DateFormat_22, Global.My.Resources.Resources.DateFormat_23, Global.My.Resources.Resources.DateFormat_24})
        Me.cboDateFormat.Location = New System.Drawing.Point(74, 6)
        Me.cboDateFormat.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboDateFormat.Name = "cboDateFormat"
        Me.cboDateFormat.Size = New System.Drawing.Size(131, 21)
        Me.cboDateFormat.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(2, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Date format:"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.SheetNamePanel)
        Me.ActionPanel.Controls.Add(Me.ButtonsPanel)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionPanel.Location = New System.Drawing.Point(0, 66)
        Me.ActionPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(636, 27)
        Me.ActionPanel.TabIndex = 6
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.Panel11)
        Me.SheetNamePanel.Controls.Add(Me.cboSheetName)
        Me.SheetNamePanel.Controls.Add(Me.lblSheetName)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Enabled = False
        Me.SheetNamePanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetNamePanel.Name = "SheetNamePanel"
        Me.SheetNamePanel.Size = New System.Drawing.Size(463, 27)
        Me.SheetNamePanel.TabIndex = 7
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.HiddenSheetButton)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel11.Location = New System.Drawing.Point(432, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(31, 27)
        Me.Panel11.TabIndex = 9
        '
        'HiddenSheetButton
        '
        Me.HiddenSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenSheetButton.Location = New System.Drawing.Point(3, 1)
        Me.HiddenSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.HiddenSheetButton.Name = "HiddenSheetButton"
        Me.HiddenSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.HiddenSheetButton.TabIndex = 9
        Me.HiddenSheetButton.Text = "..."
        Me.HiddenSheetButton.UseVisualStyleBackColor = True
        '
        'cboSheetName
        '
        Me.cboSheetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSheetName.FormattingEnabled = True
        Me.cboSheetName.Location = New System.Drawing.Point(74, 3)
        Me.cboSheetName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboSheetName.Name = "cboSheetName"
        Me.cboSheetName.Size = New System.Drawing.Size(349, 21)
        Me.cboSheetName.TabIndex = 8
        '
        'lblSheetName
        '
        Me.lblSheetName.AutoSize = True
        Me.lblSheetName.Location = New System.Drawing.Point(2, 6)
        Me.lblSheetName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(72, 13)
        Me.lblSheetName.TabIndex = 7
        Me.lblSheetName.Text = "Select sheet:"
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonsPanel.Controls.Add(Me.cmdClear)
        Me.ButtonsPanel.Controls.Add(Me.cmdViewExtractedMetadata)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonsPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonsPanel.Location = New System.Drawing.Point(463, 0)
        Me.ButtonsPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(173, 27)
        Me.ButtonsPanel.TabIndex = 10
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(236, 7)
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'cmdClear
        '
        Me.cmdClear.Enabled = False
        Me.cmdClear.Location = New System.Drawing.Point(85, 1)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(77, 23)
        Me.cmdClear.TabIndex = 12
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdViewExtractedMetadata
        '
        Me.cmdViewExtractedMetadata.Enabled = False
        Me.cmdViewExtractedMetadata.Location = New System.Drawing.Point(4, 1)
        Me.cmdViewExtractedMetadata.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdViewExtractedMetadata.Name = "cmdViewExtractedMetadata"
        Me.cmdViewExtractedMetadata.Size = New System.Drawing.Size(77, 23)
        Me.cmdViewExtractedMetadata.TabIndex = 11
        Me.cmdViewExtractedMetadata.Text = "View"
        Me.cmdViewExtractedMetadata.UseVisualStyleBackColor = True
        '
        'pnlUseBatchAsMetadata
        '
        Me.pnlUseBatchAsMetadata.Controls.Add(Me.UseBatchFileAsMetadataCheckBox)
        Me.pnlUseBatchAsMetadata.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUseBatchAsMetadata.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlUseBatchAsMetadata.Location = New System.Drawing.Point(0, 46)
        Me.pnlUseBatchAsMetadata.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.pnlUseBatchAsMetadata.Name = "pnlUseBatchAsMetadata"
        Me.pnlUseBatchAsMetadata.Size = New System.Drawing.Size(636, 20)
        Me.pnlUseBatchAsMetadata.TabIndex = 5
        '
        'UseBatchFileAsMetadataCheckBox
        '
        Me.UseBatchFileAsMetadataCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseBatchFileAsMetadataCheckBox.AutoSize = True
        Me.UseBatchFileAsMetadataCheckBox.Location = New System.Drawing.Point(74, 2)
        Me.UseBatchFileAsMetadataCheckBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UseBatchFileAsMetadataCheckBox.Name = "UseBatchFileAsMetadataCheckBox"
        Me.UseBatchFileAsMetadataCheckBox.Size = New System.Drawing.Size(171, 17)
        Me.UseBatchFileAsMetadataCheckBox.TabIndex = 6
        Me.UseBatchFileAsMetadataCheckBox.Text = "Use batch file as metadata file"
        Me.UseBatchFileAsMetadataCheckBox.UseVisualStyleBackColor = True
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.ViewSampleMetadataButton)
        Me.Panel16.Controls.Add(Me.lblFileName)
        Me.Panel16.Controls.Add(Me.txtFileName)
        Me.Panel16.Controls.Add(Me.cmdBrowse)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel16.Location = New System.Drawing.Point(0, 19)
        Me.Panel16.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(636, 27)
        Me.Panel16.TabIndex = 1
        '
        'ViewSampleMetadataButton
        '
        Me.ViewSampleMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewSampleMetadataButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ViewSampleMetadataButton.Location = New System.Drawing.Point(501, 2)
        Me.ViewSampleMetadataButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ViewSampleMetadataButton.Name = "ViewSampleMetadataButton"
        Me.ViewSampleMetadataButton.Size = New System.Drawing.Size(73, 23)
        Me.ViewSampleMetadataButton.TabIndex = 4
        Me.ViewSampleMetadataButton.Text = "View Sample"
        Me.ViewSampleMetadataButton.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(2, 6)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(60, 13)
        Me.lblFileName.TabIndex = 1
        Me.lblFileName.Text = "File name:"
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFileName.Location = New System.Drawing.Point(74, 3)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ReadOnly = True
        Me.txtFileName.Size = New System.Drawing.Size(392, 21)
        Me.txtFileName.TabIndex = 2
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(470, 2)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowse.TabIndex = 3
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Label6)
        Me.Panel6.Controls.Add(Me.GroupBox1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(636, 19)
        Me.Panel6.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(2, 2)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Metadata source"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(96, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(538, 3)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.EXCELToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(108, 48)
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = "CSVToolStripMenuItem"
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.CSVToolStripMenuItem.Text = "CSV"
        '
        'EXCELToolStripMenuItem
        '
        Me.EXCELToolStripMenuItem.Name = "EXCELToolStripMenuItem"
        Me.EXCELToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.EXCELToolStripMenuItem.Text = "EXCEL"
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Filter = "CSV Files(*.csv)|*.csv|Excel Files(*.xls)|*.xls|Excel Files(*.xlsx)|*.xlsx"
        Me.ExternalMetadataFileSelectorDialog.Title = "Select a Metadata File"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'MetadataFilePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.mappingPanel)
        Me.Description = "Map metadata from a batch file or external text file."
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "MetadataFilePage"
        Me.Size = New System.Drawing.Size(636, 361)
        Me.Title = "Define metadata to import"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mappingPanel.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.DateFormatPanel.ResumeLayout(False)
        Me.DateFormatPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ButtonsPanel.PerformLayout()
        Me.pnlUseBatchAsMetadata.ResumeLayout(False)
        Me.pnlUseBatchAsMetadata.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mappingPanel As System.Windows.Forms.Panel
    Friend WithEvents DateFormatPanel As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents HiddenSheetButton As System.Windows.Forms.Button
    Friend WithEvents cboSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdViewExtractedMetadata As System.Windows.Forms.Button
    Friend WithEvents pnlUseBatchAsMetadata As System.Windows.Forms.Panel
    Friend WithEvents UseBatchFileAsMetadataCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents ViewSampleMetadataButton As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EXCELToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents LBColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblCounts As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblMetadata As System.Windows.Forms.Label
    Friend WithEvents ButtonRefresh As System.Windows.Forms.Button

End Class
End Namespace
