Imports App.Wizard

Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FillInFieldPage
    Inherits ReportData.WizardPageBase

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FillInFieldPage))
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.OuterPanel = New System.Windows.Forms.Panel()
        Me.InnerPanel = New System.Windows.Forms.Panel()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.SectionPanel = New System.Windows.Forms.Panel()
        Me.RowPanel = New System.Windows.Forms.Panel()
        Me.GroupPanel = New System.Windows.Forms.Panel()
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.FramePanel = New System.Windows.Forms.Panel()
        Me.ScrollPanel = New System.Windows.Forms.Panel()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.ModePanel = New System.Windows.Forms.Panel()
        Me.ModeGroupPanel = New System.Windows.Forms.Panel()
        Me.AppendRadio = New System.Windows.Forms.RadioButton()
        Me.ReplaceRadio = New System.Windows.Forms.RadioButton()
        Me.NoAppendRadio = New System.Windows.Forms.RadioButton()
        Me.TitleBarPanel = New System.Windows.Forms.Panel()
        Me.HeadingLabel = New System.Windows.Forms.Label()
        Me.HeadingRule = New System.Windows.Forms.GroupBox()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.AllowEmptyCheck = New System.Windows.Forms.CheckBox()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.HeaderContentPanel = New System.Windows.Forms.Panel()
        Me.FieldRowPanel = New System.Windows.Forms.Panel()
        Me.SourceRowPanel = New System.Windows.Forms.Panel()
        Me.ValueTypeLabel = New System.Windows.Forms.Label()
        Me.CategoryBox = New System.Windows.Forms.ComboBox()
        Me.SubcategoryBox = New System.Windows.Forms.ComboBox()
        Me.CategoryLabel = New System.Windows.Forms.Label()
        Me.ValueRowPanel = New System.Windows.Forms.Panel()
        Me.ValueInputPanel = New System.Windows.Forms.Panel()
        Me.AddValueButton = New System.Windows.Forms.Button()
        Me.ValueBox = New System.Windows.Forms.ComboBox()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.EditTemplateButton = New System.Windows.Forms.Button()
        Me.OptionPanel = New System.Windows.Forms.Panel()
        Me.UseDefaultCheck = New System.Windows.Forms.CheckBox()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.MoreOptionsButton = New System.Windows.Forms.Button()
        Me.DesignButton = New System.Windows.Forms.Button()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.SourcePathBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.TitleRule = New System.Windows.Forms.GroupBox()
        Me.BottomBar = New System.Windows.Forms.Panel()
        Me.ViewSamplesIcon = New System.Windows.Forms.PictureBox()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.RFFRadiobtnAudit = New System.Windows.Forms.RadioButton()
        Me.SubtitleLabel = New System.Windows.Forms.Label()
        Me.RFFRadiobtnCSV = New System.Windows.Forms.RadioButton()
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ExportTextItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportBinaryItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MainPanel.SuspendLayout()
        Me.OuterPanel.SuspendLayout()
        Me.InnerPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.SectionPanel.SuspendLayout()
        Me.RowPanel.SuspendLayout()
        Me.GroupPanel.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.FramePanel.SuspendLayout()
        Me.ScrollPanel.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.ModePanel.SuspendLayout()
        Me.ModeGroupPanel.SuspendLayout()
        Me.TitleBarPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.HeaderPanel.SuspendLayout()
        Me.HeaderContentPanel.SuspendLayout()
        Me.FieldRowPanel.SuspendLayout()
        Me.SourceRowPanel.SuspendLayout()
        Me.ValueRowPanel.SuspendLayout()
        Me.ValueInputPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.OptionPanel.SuspendLayout()
        Me.SourcePanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        CType(Me.ViewSamplesIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExportMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileDialog
        '
        Me.FileDialog.Filter = Global.My.Resources.Resources.CSVFILTER
        Me.FileDialog.Title = Global.My.Resources.Resources.SELECTCSV
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.OuterPanel)
        Me.MainPanel.Controls.Add(Me.ViewSamplesIcon)
        Me.MainPanel.Controls.Add(Me.HintLabel)
        Me.MainPanel.Controls.Add(Me.DescriptionLabel)
        Me.MainPanel.Controls.Add(Me.RFFRadiobtnAudit)
        Me.MainPanel.Controls.Add(Me.SubtitleLabel)
        Me.MainPanel.Controls.Add(Me.RFFRadiobtnCSV)
        Me.MainPanel.Controls.Add(Me.CaptionLabel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "PNLFieldNamcontrol"
        Me.MainPanel.Size = New System.Drawing.Size(636, 324)
        Me.MainPanel.TabIndex = 20
        Me.MainPanel.Visible = False
        '
        'OuterPanel
        '
        Me.OuterPanel.Controls.Add(Me.InnerPanel)
        Me.OuterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OuterPanel.Location = New System.Drawing.Point(0, 0)
        Me.OuterPanel.Name = "Panel67"
        Me.OuterPanel.Size = New System.Drawing.Size(636, 324)
        Me.OuterPanel.TabIndex = 59
        '
        'InnerPanel
        '
        Me.InnerPanel.Controls.Add(Me.ContentPanel)
        Me.InnerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InnerPanel.Location = New System.Drawing.Point(0, 0)
        Me.InnerPanel.Name = "Panel26"
        Me.InnerPanel.Size = New System.Drawing.Size(636, 324)
        Me.InnerPanel.TabIndex = 59
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.SectionPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ContentPanel.Name = "Panel14"
        Me.ContentPanel.Size = New System.Drawing.Size(636, 324)
        Me.ContentPanel.TabIndex = 7
        '
        'SectionPanel
        '
        Me.SectionPanel.Controls.Add(Me.RowPanel)
        Me.SectionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionPanel.Location = New System.Drawing.Point(0, 0)
        Me.SectionPanel.Name = "Panel15"
        Me.SectionPanel.Size = New System.Drawing.Size(636, 324)
        Me.SectionPanel.TabIndex = 0
        '
        'RowPanel
        '
        Me.RowPanel.Controls.Add(Me.GroupPanel)
        Me.RowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RowPanel.Location = New System.Drawing.Point(0, 0)
        Me.RowPanel.Name = "Panel18"
        Me.RowPanel.Size = New System.Drawing.Size(636, 324)
        Me.RowPanel.TabIndex = 0
        '
        'GroupPanel
        '
        Me.GroupPanel.Controls.Add(Me.BodyPanel)
        Me.GroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel.Location = New System.Drawing.Point(0, 0)
        Me.GroupPanel.Name = "Panel19"
        Me.GroupPanel.Size = New System.Drawing.Size(636, 324)
        Me.GroupPanel.TabIndex = 0
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.FramePanel)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 0)
        Me.BodyPanel.Name = "Panel22"
        Me.BodyPanel.Size = New System.Drawing.Size(636, 324)
        Me.BodyPanel.TabIndex = 0
        '
        'FramePanel
        '
        Me.FramePanel.Controls.Add(Me.ScrollPanel)
        Me.FramePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FramePanel.Location = New System.Drawing.Point(0, 0)
        Me.FramePanel.Name = "Panel23"
        Me.FramePanel.Size = New System.Drawing.Size(636, 324)
        Me.FramePanel.TabIndex = 0
        '
        'ScrollPanel
        '
        Me.ScrollPanel.Controls.Add(Me.FooterPanel)
        Me.ScrollPanel.Controls.Add(Me.BottomBar)
        Me.ScrollPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScrollPanel.Location = New System.Drawing.Point(0, 0)
        Me.ScrollPanel.Name = "Panel25"
        Me.ScrollPanel.Size = New System.Drawing.Size(636, 324)
        Me.ScrollPanel.TabIndex = 0
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.OptionsPanel)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FooterPanel.Location = New System.Drawing.Point(0, 0)
        Me.FooterPanel.Name = "Panel27"
        Me.FooterPanel.Size = New System.Drawing.Size(636, 319)
        Me.FooterPanel.TabIndex = 0
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.ModePanel)
        Me.OptionsPanel.Controls.Add(Me.DetailPanel)
        Me.OptionsPanel.Controls.Add(Me.HeaderPanel)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 0)
        Me.OptionsPanel.Name = "Panel28"
        Me.OptionsPanel.Size = New System.Drawing.Size(636, 319)
        Me.OptionsPanel.TabIndex = 0
        '
        'ModePanel
        '
        Me.ModePanel.Controls.Add(Me.ModeGroupPanel)
        Me.ModePanel.Controls.Add(Me.TitleBarPanel)
        Me.ModePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ModePanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModePanel.Location = New System.Drawing.Point(0, 123)
        Me.ModePanel.Name = "ModePanel"
        Me.ModePanel.Size = New System.Drawing.Size(636, 109)
        Me.ModePanel.TabIndex = 26
        '
        'ModeGroupPanel
        '
        Me.ModeGroupPanel.Controls.Add(Me.AppendRadio)
        Me.ModeGroupPanel.Controls.Add(Me.ReplaceRadio)
        Me.ModeGroupPanel.Controls.Add(Me.NoAppendRadio)
        Me.ModeGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ModeGroupPanel.Location = New System.Drawing.Point(0, 26)
        Me.ModeGroupPanel.Name = "pnlFillInValuesFrom"
        Me.ModeGroupPanel.Size = New System.Drawing.Size(636, 83)
        Me.ModeGroupPanel.TabIndex = 23
        '
        'AppendRadio
        '
        Me.AppendRadio.AutoSize = True
        Me.AppendRadio.Location = New System.Drawing.Point(4, 3)
        Me.AppendRadio.Name = "rbDynValues"
        Me.AppendRadio.Size = New System.Drawing.Size(250, 17)
        Me.AppendRadio.TabIndex = 24
        Me.AppendRadio.Text = "Get FillIn fields' data from Object Collector plugin"
        Me.AppendRadio.UseVisualStyleBackColor = True
        '
        'ReplaceRadio
        '
        Me.ReplaceRadio.AutoSize = True
        Me.ReplaceRadio.Location = New System.Drawing.Point(4, 22)
        Me.ReplaceRadio.Name = "RadioCSVFile"
        Me.ReplaceRadio.Size = New System.Drawing.Size(531, 17)
        Me.ReplaceRadio.TabIndex = 58
        Me.ReplaceRadio.Text = "Read FillIn field values from a table and insert 1 row of values into this topic" &
    " (tables are not supported for Read/Write type templates)"
        Me.ReplaceRadio.UseVisualStyleBackColor = True
        '
        'NoAppendRadio
        '
        Me.NoAppendRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.NoAppendRadio.Checked = True
        Me.NoAppendRadio.Location = New System.Drawing.Point(4, 40)
        Me.NoAppendRadio.Name = "cbBoundDataValues"
        Me.NoAppendRadio.Size = New System.Drawing.Size(605, 30)
        Me.NoAppendRadio.TabIndex = 59
        Me.NoAppendRadio.TabStop = True
        Me.NoAppendRadio.Text = "This template is bound to data and getting values directly from related tables."
        Me.NoAppendRadio.UseVisualStyleBackColor = True
        '
        'TitleBarPanel
        '
        Me.TitleBarPanel.Controls.Add(Me.HeadingLabel)
        Me.TitleBarPanel.Controls.Add(Me.HeadingRule)
        Me.TitleBarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleBarPanel.Location = New System.Drawing.Point(0, 0)
        Me.TitleBarPanel.Name = "Panel1"
        Me.TitleBarPanel.Size = New System.Drawing.Size(636, 26)
        Me.TitleBarPanel.TabIndex = 30
        '
        'HeadingLabel
        '
        Me.HeadingLabel.AutoSize = True
        Me.HeadingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadingLabel.Location = New System.Drawing.Point(3, 8)
        Me.HeadingLabel.Name = "lblDataValuesFrom"
        Me.HeadingLabel.Size = New System.Drawing.Size(456, 13)
        Me.HeadingLabel.TabIndex = 1
        Me.HeadingLabel.Text = "Data values for this template are..."
        '
        'HeadingRule
        '
        Me.HeadingRule.Location = New System.Drawing.Point(109, 14)
        Me.HeadingRule.Name = "GroupBox1"
        Me.HeadingRule.Size = New System.Drawing.Size(525, 3)
        Me.HeadingRule.TabIndex = 0
        Me.HeadingRule.TabStop = False
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.OptionsGroup)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 123)
        Me.DetailPanel.Name = "pnlDisableDynamicValueFill"
        Me.DetailPanel.Size = New System.Drawing.Size(636, 196)
        Me.DetailPanel.TabIndex = 24
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.AllowEmptyCheck)
        Me.OptionsGroup.Location = New System.Drawing.Point(10, 114)
        Me.OptionsGroup.Name = "chkDisableDynamicValueFill"
        Me.OptionsGroup.Size = New System.Drawing.Size(615, 65)
        Me.OptionsGroup.TabIndex = 26
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Show values on Open/Create"
        '
        'AllowEmptyCheck
        '
        Me.AllowEmptyCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AllowEmptyCheck.Location = New System.Drawing.Point(16, 26)
        Me.AllowEmptyCheck.Name = "chkData"
        Me.AllowEmptyCheck.Size = New System.Drawing.Size(593, 31)
        Me.AllowEmptyCheck.TabIndex = 1
        Me.AllowEmptyCheck.Text = resources.GetString("chkData.Text")
        Me.AllowEmptyCheck.UseVisualStyleBackColor = True
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.HeaderContentPanel)
        Me.HeaderPanel.Controls.Add(Me.TitlePanel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "Panel3"
        Me.HeaderPanel.Size = New System.Drawing.Size(636, 123)
        Me.HeaderPanel.TabIndex = 0
        '
        'HeaderContentPanel
        '
        Me.HeaderContentPanel.Controls.Add(Me.FieldRowPanel)
        Me.HeaderContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderContentPanel.Location = New System.Drawing.Point(0, 19)
        Me.HeaderContentPanel.Name = "Panel39"
        Me.HeaderContentPanel.Size = New System.Drawing.Size(636, 104)
        Me.HeaderContentPanel.TabIndex = 4
        '
        'FieldRowPanel
        '
        Me.FieldRowPanel.Controls.Add(Me.SourceRowPanel)
        Me.FieldRowPanel.Controls.Add(Me.ValueRowPanel)
        Me.FieldRowPanel.Controls.Add(Me.OptionPanel)
        Me.FieldRowPanel.Controls.Add(Me.SourcePanel)
        Me.FieldRowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldRowPanel.Location = New System.Drawing.Point(0, 0)
        Me.FieldRowPanel.Name = "FieldRowPanel"
        Me.FieldRowPanel.Size = New System.Drawing.Size(636, 104)
        Me.FieldRowPanel.TabIndex = 0
        '
        'SourceRowPanel
        '
        Me.SourceRowPanel.Controls.Add(Me.ValueTypeLabel)
        Me.SourceRowPanel.Controls.Add(Me.CategoryBox)
        Me.SourceRowPanel.Controls.Add(Me.SubcategoryBox)
        Me.SourceRowPanel.Controls.Add(Me.CategoryLabel)
        Me.SourceRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceRowPanel.Enabled = False
        Me.SourceRowPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceRowPanel.Location = New System.Drawing.Point(0, 72)
        Me.SourceRowPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SourceRowPanel.Name = "Panel41"
        Me.SourceRowPanel.Size = New System.Drawing.Size(636, 27)
        Me.SourceRowPanel.TabIndex = 12
        '
        'ValueTypeLabel
        '
        Me.ValueTypeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ValueTypeLabel.AutoSize = True
        Me.ValueTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueTypeLabel.Location = New System.Drawing.Point(230, 7)
        Me.ValueTypeLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ValueTypeLabel.Name = "Label9"
        Me.ValueTypeLabel.Size = New System.Drawing.Size(71, 13)
        Me.ValueTypeLabel.TabIndex = 70
        Me.ValueTypeLabel.Text = "name column"
        '
        'CategoryBox
        '
        Me.CategoryBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoryBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CategoryBox.FormattingEnabled = True
        Me.CategoryBox.Items.AddRange(New Object() {Global.My.Resources.Resources.SELECTCOLUMNDEFAULT02, Global.My.Resources.Resources.COLNA, Global.My.Resources.Resources.COLNB, Global.My.Resources.Resources.COLNC, Global.My.Resources.Resources.COLND, Global.My.Resources.Resources.COLNE, Global.My.Resources.Resources.COLNF, Global.My.Resources.Resources.COLNG, Global.My.Resources.Resources.COLNH, Global.My.Resources.Resources.COLNI, Global.My.Resources.Resources.COLNJ, Global.My.Resources.Resources.COLNK, Global.My.Resources.Resources.COLNL, Global.My.Resources.Resources.COLNM, Global.My.Resources.Resources.COLNN})
        Me.CategoryBox.Location = New System.Drawing.Point(305, 4)
        Me.CategoryBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CategoryBox.Name = "cbDisplaycolumn"
        Me.CategoryBox.Size = New System.Drawing.Size(118, 21)
        Me.CategoryBox.TabIndex = 14
        '
        'SubcategoryBox
        '
        Me.SubcategoryBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SubcategoryBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SubcategoryBox.FormattingEnabled = True
        Me.SubcategoryBox.Items.AddRange(New Object() {Global.My.Resources.Resources.SELECTCOLUMNDEFAULT01, Global.My.Resources.Resources.COLA, Global.My.Resources.Resources.COLB, Global.My.Resources.Resources.COLC, Global.My.Resources.Resources.COLD, Global.My.Resources.Resources.COLE, Global.My.Resources.Resources.COLF, Global.My.Resources.Resources.COLG, Global.My.Resources.Resources.COLH, Global.My.Resources.Resources.COLI, Global.My.Resources.Resources.COLJ, Global.My.Resources.Resources.COLK, Global.My.Resources.Resources.COLL, Global.My.Resources.Resources.COLM, Global.My.Resources.Resources.COLN, Global.My.Resources.Resources.COLO, Global.My.Resources.Resources.COLP, Global.My.Resources.Resources.COLQ, Global.My.Resources.Resources.COLR, Global.My.Resources.Resources.COLS, Global.My.Resources.Resources.COLT, Global.My.Resources.Resources.COLU, Global.My.Resources.Resources.COLV, Global.My.Resources.Resources.COLW})
        Me.SubcategoryBox.Location = New System.Drawing.Point(74, 4)
        Me.SubcategoryBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SubcategoryBox.Name = "cboValueColumn"
        Me.SubcategoryBox.Size = New System.Drawing.Size(131, 21)
        Me.SubcategoryBox.TabIndex = 13
        '
        'CategoryLabel
        '
        Me.CategoryLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoryLabel.AutoSize = True
        Me.CategoryLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CategoryLabel.Location = New System.Drawing.Point(2, 7)
        Me.CategoryLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.CategoryLabel.Name = "Label7"
        Me.CategoryLabel.Size = New System.Drawing.Size(72, 13)
        Me.CategoryLabel.TabIndex = 69
        Me.CategoryLabel.Text = "Value column"
        '
        'ValueRowPanel
        '
        Me.ValueRowPanel.Controls.Add(Me.ValueInputPanel)
        Me.ValueRowPanel.Controls.Add(Me.ActionPanel)
        Me.ValueRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ValueRowPanel.Location = New System.Drawing.Point(0, 45)
        Me.ValueRowPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ValueRowPanel.Name = "Panel40"
        Me.ValueRowPanel.Size = New System.Drawing.Size(636, 27)
        Me.ValueRowPanel.TabIndex = 6
        '
        'ValueInputPanel
        '
        Me.ValueInputPanel.Controls.Add(Me.AddValueButton)
        Me.ValueInputPanel.Controls.Add(Me.ValueBox)
        Me.ValueInputPanel.Controls.Add(Me.ValueLabel)
        Me.ValueInputPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueInputPanel.Enabled = False
        Me.ValueInputPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueInputPanel.Location = New System.Drawing.Point(0, 0)
        Me.ValueInputPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ValueInputPanel.Name = "Panel42"
        Me.ValueInputPanel.Size = New System.Drawing.Size(470, 27)
        Me.ValueInputPanel.TabIndex = 6
        '
        'AddValueButton
        '
        Me.AddValueButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddValueButton.Location = New System.Drawing.Point(439, 1)
        Me.AddValueButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddValueButton.Name = "AddValueButton"
        Me.AddValueButton.Size = New System.Drawing.Size(27, 24)
        Me.AddValueButton.TabIndex = 8
        Me.AddValueButton.Text = "...."
        Me.AddValueButton.UseVisualStyleBackColor = True
        '
        'ValueBox
        '
        Me.ValueBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValueBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ValueBox.FormattingEnabled = True
        Me.ValueBox.Location = New System.Drawing.Point(74, 3)
        Me.ValueBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ValueBox.Name = "cboMicrosoftListNames"
        Me.ValueBox.Size = New System.Drawing.Size(361, 21)
        Me.ValueBox.TabIndex = 7
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(2, 6)
        Me.ValueLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ValueLabel.Name = "lblListName"
        Me.ValueLabel.Size = New System.Drawing.Size(72, 13)
        Me.ValueLabel.TabIndex = 0
        Me.ValueLabel.Text = "MS List name:"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.StatusLabel)
        Me.ActionPanel.Controls.Add(Me.ClearButton)
        Me.ActionPanel.Controls.Add(Me.EditTemplateButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ActionPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionPanel.Location = New System.Drawing.Point(470, 0)
        Me.ActionPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ActionPanel.Name = "Panel43"
        Me.ActionPanel.Size = New System.Drawing.Size(166, 27)
        Me.ActionPanel.TabIndex = 9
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
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(86, 3)
        Me.ClearButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(77, 23)
        Me.ClearButton.TabIndex = 11
        Me.ClearButton.Text = Strings2.ClearSourceText
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'EditTemplateButton
        '
        Me.EditTemplateButton.Enabled = False
        Me.EditTemplateButton.Location = New System.Drawing.Point(5, 3)
        Me.EditTemplateButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.EditTemplateButton.Name = "EditTemplateButton"
        Me.EditTemplateButton.Size = New System.Drawing.Size(77, 23)
        Me.EditTemplateButton.TabIndex = 10
        Me.EditTemplateButton.Text = Strings2.EditTemplateText
        Me.EditTemplateButton.UseVisualStyleBackColor = True
        '
        'OptionPanel
        '
        Me.OptionPanel.Controls.Add(Me.UseDefaultCheck)
        Me.OptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionPanel.Location = New System.Drawing.Point(0, 27)
        Me.OptionPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.OptionPanel.Name = "OptionPanel"
        Me.OptionPanel.Size = New System.Drawing.Size(636, 18)
        Me.OptionPanel.TabIndex = 4
        '
        'UseDefaultCheck
        '
        Me.UseDefaultCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseDefaultCheck.AutoSize = True
        Me.UseDefaultCheck.Location = New System.Drawing.Point(74, 0)
        Me.UseDefaultCheck.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UseDefaultCheck.Name = "UseDefaultCheck"
        Me.UseDefaultCheck.Size = New System.Drawing.Size(214, 17)
        Me.UseDefaultCheck.TabIndex = 5
        Me.UseDefaultCheck.Text = Strings2.UseDefaultFileText
        Me.UseDefaultCheck.UseVisualStyleBackColor = True
        '
        'SourcePanel
        '
        Me.SourcePanel.Controls.Add(Me.MoreOptionsButton)
        Me.SourcePanel.Controls.Add(Me.DesignButton)
        Me.SourcePanel.Controls.Add(Me.PathLabel)
        Me.SourcePanel.Controls.Add(Me.SourcePathBox)
        Me.SourcePanel.Controls.Add(Me.BrowseButton)
        Me.SourcePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourcePanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourcePanel.Location = New System.Drawing.Point(0, 0)
        Me.SourcePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SourcePanel.Name = "Panel47"
        Me.SourcePanel.Size = New System.Drawing.Size(636, 27)
        Me.SourcePanel.TabIndex = 0
        '
        'MoreOptionsButton
        '
        Me.MoreOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoreOptionsButton.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.MoreOptionsButton.Location = New System.Drawing.Point(501, 2)
        Me.MoreOptionsButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MoreOptionsButton.Name = "Button2"
        Me.MoreOptionsButton.Size = New System.Drawing.Size(35, 24)
        Me.MoreOptionsButton.TabIndex = 3
        Me.MoreOptionsButton.UseVisualStyleBackColor = True
        '
        'DesignButton
        '
        Me.DesignButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DesignButton.Enabled = False
        Me.DesignButton.Location = New System.Drawing.Point(540, 2)
        Me.DesignButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DesignButton.Name = "btnClearReadTable"
        Me.DesignButton.Size = New System.Drawing.Size(95, 24)
        Me.DesignButton.TabIndex = 4
        Me.DesignButton.Text = "Clear form data"
        Me.DesignButton.UseVisualStyleBackColor = True
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Location = New System.Drawing.Point(2, 6)
        Me.PathLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(60, 13)
        Me.PathLabel.TabIndex = 0
        Me.PathLabel.Text = Strings2.FileLabelText
        '
        'SourcePathBox
        '
        Me.SourcePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourcePathBox.BackColor = System.Drawing.SystemColors.Window
        Me.SourcePathBox.Location = New System.Drawing.Point(74, 3)
        Me.SourcePathBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SourcePathBox.Name = "txtFilePath"
        Me.SourcePathBox.ReadOnly = True
        Me.SourcePathBox.Size = New System.Drawing.Size(392, 21)
        Me.SourcePathBox.TabIndex = 1
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(470, 2)
        Me.BrowseButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BrowseButton.Name = "btnBrowseCSV"
        Me.BrowseButton.Size = New System.Drawing.Size(27, 24)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "...."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'TitlePanel
        '
        Me.TitlePanel.Controls.Add(Me.TitleLabel)
        Me.TitlePanel.Controls.Add(Me.TitleRule)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "Panel51"
        Me.TitlePanel.Size = New System.Drawing.Size(636, 19)
        Me.TitlePanel.TabIndex = 30
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(3, 2)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(87, 13)
        Me.TitleLabel.TabIndex = 1
        Me.TitleLabel.Text = Strings2.SourceTitleText
        '
        'TitleRule
        '
        Me.TitleRule.Location = New System.Drawing.Point(96, 8)
        Me.TitleRule.Name = "TitleRule"
        Me.TitleRule.Size = New System.Drawing.Size(538, 3)
        Me.TitleRule.TabIndex = 0
        Me.TitleRule.TabStop = False
        '
        'BottomBar
        '
        Me.BottomBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BottomBar.Location = New System.Drawing.Point(0, 319)
        Me.BottomBar.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.BottomBar.Name = "BottomBar"
        Me.BottomBar.Size = New System.Drawing.Size(636, 5)
        Me.BottomBar.TabIndex = 83
        '
        'ViewSamplesIcon
        '
        Me.ViewSamplesIcon.Image = Global.My.Resources.Resources.ViewSampleFilesIcon
        Me.ViewSamplesIcon.Location = New System.Drawing.Point(300, 114)
        Me.ViewSamplesIcon.Name = "imageBox"
        Me.ViewSamplesIcon.Size = New System.Drawing.Size(18, 17)
        Me.ViewSamplesIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ViewSamplesIcon.TabIndex = 46
        Me.ViewSamplesIcon.TabStop = False
        Me.ViewSamplesIcon.Visible = False
        '
        'HintLabel
        '
        Me.HintLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HintLabel.Location = New System.Drawing.Point(22, 206)
        Me.HintLabel.Name = "lblTitle"
        Me.HintLabel.Size = New System.Drawing.Size(612, 26)
        Me.HintLabel.TabIndex = 50
        Me.HintLabel.Text = "Change FillIn Control Name"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DescriptionLabel.Location = New System.Drawing.Point(22, 88)
        Me.DescriptionLabel.Name = "Label3"
        Me.DescriptionLabel.Size = New System.Drawing.Size(603, 45)
        Me.DescriptionLabel.TabIndex = 48
        Me.DescriptionLabel.Text = resources.GetString("Label3.Text")
        '
        'RFFRadiobtnAudit
        '
        Me.RFFRadiobtnAudit.AutoSize = True
        Me.RFFRadiobtnAudit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RFFRadiobtnAudit.Location = New System.Drawing.Point(5, 67)
        Me.RFFRadiobtnAudit.Name = "RFFRadiobtnAudit"
        Me.RFFRadiobtnAudit.Size = New System.Drawing.Size(324, 17)
        Me.RFFRadiobtnAudit.TabIndex = 47
        Me.RFFRadiobtnAudit.Text = "Pause "
        Me.RFFRadiobtnAudit.UseVisualStyleBackColor = True
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.AutoSize = True
        Me.SubtitleLabel.Location = New System.Drawing.Point(22, 44)
        Me.SubtitleLabel.Name = "Label2"
        Me.SubtitleLabel.Size = New System.Drawing.Size(313, 13)
        Me.SubtitleLabel.TabIndex = 46
        Me.SubtitleLabel.Text = "FillIn field values are read from an external CSV file when initiating Read."
        '
        'RFFRadiobtnCSV
        '
        Me.RFFRadiobtnCSV.AutoSize = True
        Me.RFFRadiobtnCSV.Checked = True
        Me.RFFRadiobtnCSV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RFFRadiobtnCSV.Location = New System.Drawing.Point(5, 24)
        Me.RFFRadiobtnCSV.Name = "RFFRadiobtnCSV"
        Me.RFFRadiobtnCSV.Size = New System.Drawing.Size(377, 17)
        Me.RFFRadiobtnCSV.TabIndex = 45
        Me.RFFRadiobtnCSV.TabStop = True
        Me.RFFRadiobtnCSV.Text = "Import FillIn field data from a CSV file into this template."
        Me.RFFRadiobtnCSV.UseVisualStyleBackColor = True
        '
        'CaptionLabel
        '
        Me.CaptionLabel.AutoSize = True
        Me.CaptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabel.Location = New System.Drawing.Point(2, 3)
        Me.CaptionLabel.Name = "Label4"
        Me.CaptionLabel.Size = New System.Drawing.Size(140, 13)
        Me.CaptionLabel.TabIndex = 5
        Me.CaptionLabel.Text = "What are you going to do?"
        '
        'HintToolTip
        '
        Me.HintToolTip.IsBalloon = True
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'ExportTextItem
        '
        Me.ExportTextItem.Name = "OpenToolStripMenuItem"
        Me.ExportTextItem.Size = New System.Drawing.Size(110, 22)
        Me.ExportTextItem.Text = "Open in Excel"
        '
        'ExportBinaryItem
        '
        Me.ExportBinaryItem.Name = "SaveToolStripMenuItem"
        Me.ExportBinaryItem.Size = New System.Drawing.Size(110, 22)
        Me.ExportBinaryItem.Text = "Save as ..."
        '
        'ExportMenu
        '
        Me.ExportMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportTextItem, Me.ExportBinaryItem})
        Me.ExportMenu.Name = "MenuBoxContextMenuStrip"
        Me.ExportMenu.Size = New System.Drawing.Size(111, 48)
        '
        'FillInFieldPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.MainPanel)
        Me.SetResourceKey(Strings2.PageResourceKey)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "ctlFillInFields"
        Me.Size = New System.Drawing.Size(636, 324)
        Me.SetPageTitle(Strings2.PageTitle)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.OuterPanel.ResumeLayout(False)
        Me.InnerPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.SectionPanel.ResumeLayout(False)
        Me.RowPanel.ResumeLayout(False)
        Me.GroupPanel.ResumeLayout(False)
        Me.BodyPanel.ResumeLayout(False)
        Me.FramePanel.ResumeLayout(False)
        Me.ScrollPanel.ResumeLayout(False)
        Me.FooterPanel.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.ModePanel.ResumeLayout(False)
        Me.ModeGroupPanel.ResumeLayout(False)
        Me.ModeGroupPanel.PerformLayout()
        Me.TitleBarPanel.ResumeLayout(False)
        Me.TitleBarPanel.PerformLayout()
        Me.DetailPanel.ResumeLayout(False)
        Me.OptionsGroup.ResumeLayout(False)
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderContentPanel.ResumeLayout(False)
        Me.FieldRowPanel.ResumeLayout(False)
        Me.SourceRowPanel.ResumeLayout(False)
        Me.SourceRowPanel.PerformLayout()
        Me.ValueRowPanel.ResumeLayout(False)
        Me.ValueInputPanel.ResumeLayout(False)
        Me.ValueInputPanel.PerformLayout()
        Me.ActionPanel.ResumeLayout(False)
        Me.ActionPanel.PerformLayout()
        Me.OptionPanel.ResumeLayout(False)
        Me.OptionPanel.PerformLayout()
        Me.SourcePanel.ResumeLayout(False)
        Me.SourcePanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.TitlePanel.PerformLayout()
        CType(Me.ViewSamplesIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExportMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents ViewSamplesIcon As System.Windows.Forms.PictureBox
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Private WithEvents RFFRadiobtnAudit As System.Windows.Forms.RadioButton
    Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
    Private WithEvents RFFRadiobtnCSV As System.Windows.Forms.RadioButton
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents OuterPanel As System.Windows.Forms.Panel
    Friend WithEvents InnerPanel As System.Windows.Forms.Panel
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
    Friend WithEvents ExportTextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportBinaryItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SectionPanel As System.Windows.Forms.Panel
    Friend WithEvents RowPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupPanel As System.Windows.Forms.Panel
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents FramePanel As System.Windows.Forms.Panel
    Friend WithEvents ScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomBar As System.Windows.Forms.Panel
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldRowPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceRowPanel As System.Windows.Forms.Panel
    Friend WithEvents ValueTypeLabel As System.Windows.Forms.Label
    Friend WithEvents CategoryBox As System.Windows.Forms.ComboBox
    Friend WithEvents SubcategoryBox As System.Windows.Forms.ComboBox
    Friend WithEvents CategoryLabel As System.Windows.Forms.Label
    Friend WithEvents ValueRowPanel As System.Windows.Forms.Panel
    Friend WithEvents ValueInputPanel As System.Windows.Forms.Panel
    Friend WithEvents AddValueButton As System.Windows.Forms.Button
    Friend WithEvents ValueBox As System.Windows.Forms.ComboBox
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents EditTemplateButton As System.Windows.Forms.Button
    Friend WithEvents OptionPanel As System.Windows.Forms.Panel
    Friend WithEvents UseDefaultCheck As System.Windows.Forms.CheckBox
    Friend WithEvents SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents MoreOptionsButton As System.Windows.Forms.Button
    Friend WithEvents DesignButton As System.Windows.Forms.Button
    Friend WithEvents PathLabel As System.Windows.Forms.Label
    Friend WithEvents SourcePathBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents TitleRule As System.Windows.Forms.GroupBox
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ModePanel As System.Windows.Forms.Panel
    Friend WithEvents ModeGroupPanel As System.Windows.Forms.Panel
    Friend WithEvents AppendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ReplaceRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NoAppendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TitleBarPanel As System.Windows.Forms.Panel
    Friend WithEvents HeadingLabel As System.Windows.Forms.Label
    Friend WithEvents HeadingRule As System.Windows.Forms.GroupBox
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AllowEmptyCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
