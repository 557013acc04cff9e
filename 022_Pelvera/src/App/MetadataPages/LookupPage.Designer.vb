Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LookupPage
    Inherits WizardViews.WizardPageBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LookupPage))
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ActionMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSampleMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.RootPanel = New System.Windows.Forms.Panel()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.FillInGroup = New System.Windows.Forms.GroupBox()
        Me.FillInNoneRadio = New System.Windows.Forms.RadioButton()
        Me.FillInAppendRadio = New System.Windows.Forms.RadioButton()
        Me.FillInReplaceRadio = New System.Windows.Forms.RadioButton()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.SourceGroup = New System.Windows.Forms.GroupBox()
        Me.SourceContentPanel = New System.Windows.Forms.Panel()
        Me.DateTimeRowPanel = New System.Windows.Forms.Panel()
        Me.DateTimePanel = New System.Windows.Forms.Panel()
        Me.TimeLabel = New System.Windows.Forms.Label()
        Me.TimeFormatBox = New System.Windows.Forms.ComboBox()
        Me.DateFormatBox = New System.Windows.Forms.ComboBox()
        Me.AttachmentPanel = New System.Windows.Forms.Panel()
        Me.AttachmentLabel = New System.Windows.Forms.Label()
        Me.AttachmentColumnBox = New System.Windows.Forms.ComboBox()
        Me.ActionColumnPanel = New System.Windows.Forms.Panel()
        Me.ActionLabel = New System.Windows.Forms.Label()
        Me.ActionColumnBox = New System.Windows.Forms.ComboBox()
        Me.ReferencePanel = New System.Windows.Forms.Panel()
        Me.ReferenceHintLabel = New System.Windows.Forms.Label()
        Me.ReferenceLabel = New System.Windows.Forms.Label()
        Me.ReferenceFieldLabel = New System.Windows.Forms.Label()
        Me.ReferenceColumnBox = New System.Windows.Forms.ComboBox()
        Me.FilePanel = New System.Windows.Forms.Panel()
        Me.MenuButton = New System.Windows.Forms.Button()
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.SheetSelectPanel = New System.Windows.Forms.Panel()
        Me.AddSheetButton = New System.Windows.Forms.Button()
        Me.SheetBox = New System.Windows.Forms.ComboBox()
        Me.SheetLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.PreviewButton = New System.Windows.Forms.Button()
        Me.FooterLine = New System.Windows.Forms.GroupBox()
        Me.FileLabel = New System.Windows.Forms.Label()
        Me.FilePathBox = New System.Windows.Forms.TextBox()
        Me.BrowseButton = New System.Windows.Forms.Button()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActionMenu.SuspendLayout()
        Me.RootPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.FillInGroup.SuspendLayout()
        Me.SourceGroup.SuspendLayout()
        Me.SourceContentPanel.SuspendLayout()
        Me.DateTimeRowPanel.SuspendLayout()
        Me.DateTimePanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        Me.ActionColumnPanel.SuspendLayout()
        Me.ReferencePanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FooterPanel.SuspendLayout()
        Me.SheetSelectPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileDialog
        '
        Me.FileDialog.Filter = MessageText.bim()
        Me.FileDialog.Title = MessageText.bin()
        '
        'ActionMenu
        '
        Me.ActionMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenSampleMenuItem, Me.SaveSampleMenuItem})
        Me.ActionMenu.Name = MessageText.bio()
        Me.ActionMenu.Size = New System.Drawing.Size(111, 48)
        '
        'OpenSampleMenuItem
        '
        Me.OpenSampleMenuItem.Name = MessageText.bip()
        Me.OpenSampleMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.OpenSampleMenuItem.Text = MessageText.biq()
        '
        'SaveSampleMenuItem
        '
        Me.SaveSampleMenuItem.Name = MessageText.bir()
        Me.SaveSampleMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.SaveSampleMenuItem.Text = MessageText.bis()
        '
        'RootPanel
        '
        Me.RootPanel.Controls.Add(Me.ContentPanel)
        Me.RootPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RootPanel.Location = New System.Drawing.Point(0, 0)
        Me.RootPanel.Name = MessageText.bit()
        Me.RootPanel.Size = New System.Drawing.Size(650, 360)
        Me.RootPanel.TabIndex = 64
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.MainPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = MessageText.biu()
        Me.ContentPanel.Size = New System.Drawing.Size(650, 360)
        Me.ContentPanel.TabIndex = 78
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.FillInGroup)
        Me.MainPanel.Controls.Add(Me.SpacerPanel)
        Me.MainPanel.Controls.Add(Me.SourceGroup)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = MessageText.biw()
        Me.MainPanel.Size = New System.Drawing.Size(650, 360)
        Me.MainPanel.TabIndex = 74
        '
        'FillInGroup
        '
        Me.FillInGroup.Controls.Add(Me.FillInNoneRadio)
        Me.FillInGroup.Controls.Add(Me.FillInAppendRadio)
        Me.FillInGroup.Controls.Add(Me.FillInReplaceRadio)
        Me.FillInGroup.Location = New System.Drawing.Point(5, 224)
        Me.FillInGroup.Name = MessageText.bml()
        Me.FillInGroup.Size = New System.Drawing.Size(630, 79)
        Me.FillInGroup.TabIndex = 88
        Me.FillInGroup.TabStop = False
        Me.FillInGroup.Text = MessageText.bmm()
        '
        'FillInNoneRadio
        '
        Me.FillInNoneRadio.AutoSize = True
        Me.FillInNoneRadio.Location = New System.Drawing.Point(13, 18)
        Me.FillInNoneRadio.Name = MessageText.bmn()
        Me.FillInNoneRadio.Size = New System.Drawing.Size(250, 17)
        Me.FillInNoneRadio.TabIndex = 54
        Me.FillInNoneRadio.Text = MessageText.bmo()
        Me.FillInNoneRadio.UseVisualStyleBackColor = True
        '
        'FillInAppendRadio
        '
        Me.FillInAppendRadio.AutoSize = True
        Me.FillInAppendRadio.Location = New System.Drawing.Point(13, 37)
        Me.FillInAppendRadio.Name = MessageText.bmp()
        Me.FillInAppendRadio.Size = New System.Drawing.Size(531, 17)
        Me.FillInAppendRadio.TabIndex = 55
        Me.FillInAppendRadio.Text = MessageText.bmq()
        Me.FillInAppendRadio.UseVisualStyleBackColor = True
        '
        'FillInReplaceRadio
        '
        Me.FillInReplaceRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.FillInReplaceRadio.Checked = True
        Me.FillInReplaceRadio.Location = New System.Drawing.Point(13, 55)
        Me.FillInReplaceRadio.Name = MessageText.bmr()
        Me.FillInReplaceRadio.Size = New System.Drawing.Size(605, 17)
        Me.FillInReplaceRadio.TabIndex = 56
        Me.FillInReplaceRadio.TabStop = True
        Me.FillInReplaceRadio.Text = MessageText.bms()
        Me.FillInReplaceRadio.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.FillInReplaceRadio.UseVisualStyleBackColor = True
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SpacerPanel.Location = New System.Drawing.Point(0, 178)
        Me.SpacerPanel.Name = MessageText.bix()
        Me.SpacerPanel.Size = New System.Drawing.Size(650, 14)
        Me.SpacerPanel.TabIndex = 53
        '
        'SourceGroup
        '
        Me.SourceGroup.Controls.Add(Me.SourceContentPanel)
        Me.SourceGroup.Controls.Add(Me.FilePanel)
        Me.SourceGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceGroup.Location = New System.Drawing.Point(0, 0)
        Me.SourceGroup.Name = MessageText.bmt()
        Me.SourceGroup.Size = New System.Drawing.Size(650, 178)
        Me.SourceGroup.TabIndex = 52
        Me.SourceGroup.TabStop = False
        Me.SourceGroup.Text = MessageText.bmu()
        '
        'SourceContentPanel
        '
        Me.SourceContentPanel.Controls.Add(Me.DateTimeRowPanel)
        Me.SourceContentPanel.Controls.Add(Me.AttachmentPanel)
        Me.SourceContentPanel.Controls.Add(Me.ActionColumnPanel)
        Me.SourceContentPanel.Controls.Add(Me.ReferencePanel)
        Me.SourceContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceContentPanel.Location = New System.Drawing.Point(3, 73)
        Me.SourceContentPanel.Name = MessageText.bmv()
        Me.SourceContentPanel.Size = New System.Drawing.Size(644, 102)
        Me.SourceContentPanel.TabIndex = 78
        '
        'DateTimeRowPanel
        '
        Me.DateTimeRowPanel.Controls.Add(Me.DateTimePanel)
        Me.DateTimeRowPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateTimeRowPanel.Location = New System.Drawing.Point(0, 78)
        Me.DateTimeRowPanel.Name = MessageText.bmw()
        Me.DateTimeRowPanel.Size = New System.Drawing.Size(644, 24)
        Me.DateTimeRowPanel.TabIndex = 82
        '
        'DateTimePanel
        '
        Me.DateTimePanel.Controls.Add(Me.TimeLabel)
        Me.DateTimePanel.Controls.Add(Me.TimeFormatBox)
        Me.DateTimePanel.Controls.Add(Me.DateFormatBox)
        Me.DateTimePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateTimePanel.Location = New System.Drawing.Point(0, 0)
        Me.DateTimePanel.Name = MessageText.bmx()
        Me.DateTimePanel.Size = New System.Drawing.Size(644, 24)
        Me.DateTimePanel.TabIndex = 78
        Me.DateTimePanel.Visible = False
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = True
        Me.TimeLabel.Location = New System.Drawing.Point(108, 3)
        Me.TimeLabel.Name = MessageText.bmy()
        Me.TimeLabel.Size = New System.Drawing.Size(115, 13)
        Me.TimeLabel.TabIndex = 0
        Me.TimeLabel.Text = MessageText.bmz()
        '
        'TimeFormatBox
        '
        Me.TimeFormatBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TimeFormatBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeFormatBox.FormattingEnabled = True
        Me.TimeFormatBox.Items.AddRange(New Object() {MessageText.bna(), MessageText.bnb(), MessageText.bnc(), MessageText.bnd(), MessageText.bne(), MessageText.bnf(), MessageText.bng(), MessageText.bnh(), MessageText.bni(), MessageText.bnj(), MessageText.bnk(), MessageText.bnl()})
        Me.TimeFormatBox.Location = New System.Drawing.Point(350, 0)
        Me.TimeFormatBox.Name = MessageText.bnm()
        Me.TimeFormatBox.Size = New System.Drawing.Size(90, 21)
        Me.TimeFormatBox.TabIndex = 2
        '
        'DateFormatBox
        '
        Me.DateFormatBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateFormatBox.FormattingEnabled = True
        Me.DateFormatBox.Items.AddRange(New Object() {MessageText.bnn(), MessageText.bno(), MessageText.bbx(), MessageText.bnp(), MessageText.bnq(), MessageText.bnr(), MessageText.bns(), MessageText.bnt(), MessageText.bnu(), MessageText.bnv(), MessageText.bnw(), MessageText.bnx(), MessageText.bny(), MessageText.bnz(), MessageText.boa(), MessageText.bob(), MessageText.boc(), MessageText.bod(), MessageText.boe(), MessageText.bof(), MessageText.bog(), MessageText.boh(), MessageText.boi()})
        Me.DateFormatBox.Location = New System.Drawing.Point(240, 0)
        Me.DateFormatBox.Name = MessageText.boj()
        Me.DateFormatBox.Size = New System.Drawing.Size(104, 21)
        Me.DateFormatBox.TabIndex = 1
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.AttachmentLabel)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentColumnBox)
        Me.AttachmentPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 52)
        Me.AttachmentPanel.Name = MessageText.bok()
        Me.AttachmentPanel.Size = New System.Drawing.Size(644, 26)
        Me.AttachmentPanel.TabIndex = 81
        Me.AttachmentPanel.Visible = False
        '
        'AttachmentLabel
        '
        Me.AttachmentLabel.AutoSize = True
        Me.AttachmentLabel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentLabel.Location = New System.Drawing.Point(108, 3)
        Me.AttachmentLabel.Name = MessageText.bol()
        Me.AttachmentLabel.Size = New System.Drawing.Size(132, 13)
        Me.AttachmentLabel.TabIndex = 0
        Me.AttachmentLabel.Text = MessageText.bom()
        '
        'AttachmentColumnBox
        '
        Me.AttachmentColumnBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AttachmentColumnBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AttachmentColumnBox.FormattingEnabled = True
        Me.AttachmentColumnBox.Items.AddRange(New Object() {MessageText.bie()})
        Me.AttachmentColumnBox.Location = New System.Drawing.Point(240, 0)
        Me.AttachmentColumnBox.Name = MessageText.bon()
        Me.AttachmentColumnBox.Size = New System.Drawing.Size(200, 21)
        Me.AttachmentColumnBox.TabIndex = 1
        '
        'ActionColumnPanel
        '
        Me.ActionColumnPanel.Controls.Add(Me.ActionLabel)
        Me.ActionColumnPanel.Controls.Add(Me.ActionColumnBox)
        Me.ActionColumnPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionColumnPanel.Location = New System.Drawing.Point(0, 26)
        Me.ActionColumnPanel.Name = MessageText.boo()
        Me.ActionColumnPanel.Size = New System.Drawing.Size(644, 26)
        Me.ActionColumnPanel.TabIndex = 80
        Me.ActionColumnPanel.Visible = False
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(108, 3)
        Me.ActionLabel.Name = MessageText.bop()
        Me.ActionLabel.Size = New System.Drawing.Size(106, 13)
        Me.ActionLabel.TabIndex = 0
        Me.ActionLabel.Text = MessageText.boq()
        '
        'ActionColumnBox
        '
        Me.ActionColumnBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionColumnBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionColumnBox.FormattingEnabled = True
        Me.ActionColumnBox.Location = New System.Drawing.Point(240, 0)
        Me.ActionColumnBox.Name = MessageText.bor()
        Me.ActionColumnBox.Size = New System.Drawing.Size(200, 21)
        Me.ActionColumnBox.TabIndex = 1
        '
        'ReferencePanel
        '
        Me.ReferencePanel.Controls.Add(Me.ReferenceHintLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceFieldLabel)
        Me.ReferencePanel.Controls.Add(Me.ReferenceColumnBox)
        Me.ReferencePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReferencePanel.Location = New System.Drawing.Point(0, 0)
        Me.ReferencePanel.Name = MessageText.bos()
        Me.ReferencePanel.Size = New System.Drawing.Size(644, 26)
        Me.ReferencePanel.TabIndex = 79
        Me.ReferencePanel.Visible = False
        '
        'ReferenceHintLabel
        '
        Me.ReferenceHintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceHintLabel.AutoSize = True
        Me.ReferenceHintLabel.Location = New System.Drawing.Point(446, 3)
        Me.ReferenceHintLabel.Name = MessageText.bgb()
        Me.ReferenceHintLabel.Size = New System.Drawing.Size(191, 13)
        Me.ReferenceHintLabel.TabIndex = 3
        Me.ReferenceHintLabel.Text = MessageText.bot()
        '
        'ReferenceLabel
        '
        Me.ReferenceLabel.AutoSize = True
        Me.ReferenceLabel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceLabel.Location = New System.Drawing.Point(3, 3)
        Me.ReferenceLabel.Name = MessageText.bgd()
        Me.ReferenceLabel.Size = New System.Drawing.Size(86, 13)
        Me.ReferenceLabel.TabIndex = 0
        Me.ReferenceLabel.Text = MessageText.bou()
        '
        'ReferenceFieldLabel
        '
        Me.ReferenceFieldLabel.AutoSize = True
        Me.ReferenceFieldLabel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReferenceFieldLabel.Location = New System.Drawing.Point(108, 3)
        Me.ReferenceFieldLabel.Name = MessageText.bov()
        Me.ReferenceFieldLabel.Size = New System.Drawing.Size(126, 13)
        Me.ReferenceFieldLabel.TabIndex = 1
        Me.ReferenceFieldLabel.Text = MessageText.bow()
        '
        'ReferenceColumnBox
        '
        Me.ReferenceColumnBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReferenceColumnBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReferenceColumnBox.FormattingEnabled = True
        Me.ReferenceColumnBox.Location = New System.Drawing.Point(240, 0)
        Me.ReferenceColumnBox.Name = MessageText.box()
        Me.ReferenceColumnBox.Size = New System.Drawing.Size(200, 21)
        Me.ReferenceColumnBox.TabIndex = 2
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.MenuButton)
        Me.FilePanel.Controls.Add(Me.FooterPanel)
        Me.FilePanel.Controls.Add(Me.FileLabel)
        Me.FilePanel.Controls.Add(Me.FilePathBox)
        Me.FilePanel.Controls.Add(Me.BrowseButton)
        Me.FilePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilePanel.Location = New System.Drawing.Point(3, 17)
        Me.FilePanel.Name = MessageText.boy()
        Me.FilePanel.Size = New System.Drawing.Size(644, 56)
        Me.FilePanel.TabIndex = 77
        '
        'MenuButton
        '
        Me.MenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuButton.Image = CType(resources.GetObject(MessageText.boz()), System.Drawing.Image)
        Me.MenuButton.Location = New System.Drawing.Point(601, 2)
        Me.MenuButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MenuButton.Name = MessageText.bpa()
        Me.MenuButton.Size = New System.Drawing.Size(35, 24)
        Me.MenuButton.TabIndex = 3
        Me.MenuButton.UseVisualStyleBackColor = True
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.SheetSelectPanel)
        Me.FooterPanel.Controls.Add(Me.ButtonPanel)
        Me.FooterPanel.Controls.Add(Me.FooterLine)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, 27)
        Me.FooterPanel.Name = MessageText.bpb()
        Me.FooterPanel.Size = New System.Drawing.Size(644, 29)
        Me.FooterPanel.TabIndex = 78
        '
        'SheetSelectPanel
        '
        Me.SheetSelectPanel.Controls.Add(Me.AddSheetButton)
        Me.SheetSelectPanel.Controls.Add(Me.SheetBox)
        Me.SheetSelectPanel.Controls.Add(Me.SheetLabel)
        Me.SheetSelectPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetSelectPanel.Enabled = False
        Me.SheetSelectPanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetSelectPanel.Name = MessageText.bpc()
        Me.SheetSelectPanel.Size = New System.Drawing.Size(478, 27)
        Me.SheetSelectPanel.TabIndex = 0
        '
        'AddSheetButton
        '
        Me.AddSheetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSheetButton.Enabled = False
        Me.AddSheetButton.Location = New System.Drawing.Point(446, 2)
        Me.AddSheetButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.AddSheetButton.Name = MessageText.bpd()
        Me.AddSheetButton.Size = New System.Drawing.Size(27, 24)
        Me.AddSheetButton.TabIndex = 2
        Me.AddSheetButton.Text = MessageText.ekh()
        Me.AddSheetButton.UseVisualStyleBackColor = True
        '
        'SheetBox
        '
        Me.SheetBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SheetBox.FormattingEnabled = True
        Me.SheetBox.Location = New System.Drawing.Point(111, 3)
        Me.SheetBox.Name = MessageText.bpe()
        Me.SheetBox.Size = New System.Drawing.Size(329, 21)
        Me.SheetBox.TabIndex = 1
        '
        'SheetLabel
        '
        Me.SheetLabel.AutoSize = True
        Me.SheetLabel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetLabel.Location = New System.Drawing.Point(3, 6)
        Me.SheetLabel.Name = MessageText.bpf()
        Me.SheetLabel.Size = New System.Drawing.Size(100, 13)
        Me.SheetLabel.TabIndex = 0
        Me.SheetLabel.Text = MessageText.bpg()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.StatusLabel)
        Me.ButtonPanel.Controls.Add(Me.ClearButton)
        Me.ButtonPanel.Controls.Add(Me.PreviewButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonPanel.Location = New System.Drawing.Point(478, 0)
        Me.ButtonPanel.Name = MessageText.bph()
        Me.ButtonPanel.Size = New System.Drawing.Size(166, 27)
        Me.ButtonPanel.TabIndex = 1
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(165, 8)
        Me.StatusLabel.Name = MessageText.bpi()
        Me.StatusLabel.Size = New System.Drawing.Size(0, 13)
        Me.StatusLabel.TabIndex = 6
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(84, 3)
        Me.ClearButton.Name = MessageText.bpj()
        Me.ClearButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearButton.TabIndex = 1
        Me.ClearButton.Text = MessageText.bpk()
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'PreviewButton
        '
        Me.PreviewButton.Enabled = False
        Me.PreviewButton.Location = New System.Drawing.Point(3, 3)
        Me.PreviewButton.Name = MessageText.bpl()
        Me.PreviewButton.Size = New System.Drawing.Size(75, 23)
        Me.PreviewButton.TabIndex = 0
        Me.PreviewButton.Text = MessageText.bpm()
        Me.PreviewButton.UseVisualStyleBackColor = True
        '
        'FooterLine
        '
        Me.FooterLine.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterLine.Location = New System.Drawing.Point(0, 27)
        Me.FooterLine.Name = MessageText.bpn()
        Me.FooterLine.Size = New System.Drawing.Size(644, 2)
        Me.FooterLine.TabIndex = 9
        Me.FooterLine.TabStop = False
        Me.FooterLine.Visible = False
        '
        'FileLabel
        '
        Me.FileLabel.AutoSize = True
        Me.FileLabel.Font = New System.Drawing.Font(MessageText.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileLabel.Location = New System.Drawing.Point(3, 6)
        Me.FileLabel.Name = MessageText.bpo()
        Me.FileLabel.Size = New System.Drawing.Size(90, 13)
        Me.FileLabel.TabIndex = 0
        Me.FileLabel.Text = MessageText.bpp()
        '
        'FilePathBox
        '
        Me.FilePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilePathBox.BackColor = System.Drawing.SystemColors.Window
        Me.FilePathBox.Location = New System.Drawing.Point(111, 3)
        Me.FilePathBox.Name = MessageText.bpq()
        Me.FilePathBox.ReadOnly = True
        Me.FilePathBox.Size = New System.Drawing.Size(452, 21)
        Me.FilePathBox.TabIndex = 1
        '
        'BrowseButton
        '
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.Location = New System.Drawing.Point(569, 3)
        Me.BrowseButton.Name = MessageText.bpr()
        Me.BrowseButton.Size = New System.Drawing.Size(27, 23)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = MessageText.ekh()
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'LookupPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RootPanel)
        Me.__n7fc9f99984959c3a45b80cfe(resources.GetString(MessageText.bps()))
        Me.Name = MessageText.bpt()
        Me.Size = New System.Drawing.Size(650, 360)
        Me.BYMBGZ(MessageText.bpu())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionMenu.ResumeLayout(False)
        Me.RootPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.FillInGroup.ResumeLayout(False)
        Me.FillInGroup.PerformLayout()
        Me.SourceGroup.ResumeLayout(False)
        Me.SourceContentPanel.ResumeLayout(False)
        Me.DateTimeRowPanel.ResumeLayout(False)
        Me.DateTimePanel.ResumeLayout(False)
        Me.DateTimePanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        Me.ActionColumnPanel.ResumeLayout(False)
        Me.ActionColumnPanel.PerformLayout()
        Me.ReferencePanel.ResumeLayout(False)
        Me.ReferencePanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FooterPanel.ResumeLayout(False)
        Me.SheetSelectPanel.ResumeLayout(False)
        Me.SheetSelectPanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ButtonPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ActionMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSampleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents RootPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents AttachmentLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentColumnBox As System.Windows.Forms.ComboBox
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents MenuButton As System.Windows.Forms.Button
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents SheetSelectPanel As System.Windows.Forms.Panel
    Friend WithEvents AddSheetButton As System.Windows.Forms.Button
    Friend WithEvents SheetBox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents FooterLine As System.Windows.Forms.GroupBox
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FilePathBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ActionColumnPanel As System.Windows.Forms.Panel
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents ActionColumnBox As System.Windows.Forms.ComboBox
    Friend WithEvents ReferencePanel As System.Windows.Forms.Panel
    Friend WithEvents ReferenceHintLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceFieldLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceColumnBox As System.Windows.Forms.ComboBox
    Friend WithEvents SourceContentPanel As System.Windows.Forms.Panel
    Friend WithEvents DateTimeRowPanel As System.Windows.Forms.Panel
    Friend WithEvents DateTimePanel As System.Windows.Forms.Panel
    Friend WithEvents TimeLabel As System.Windows.Forms.Label
    Friend WithEvents TimeFormatBox As System.Windows.Forms.ComboBox
    Friend WithEvents DateFormatBox As System.Windows.Forms.ComboBox
    Friend WithEvents FillInGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FillInNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FillInAppendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FillInReplaceRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SpacerPanel As System.Windows.Forms.Panel

End Class
End Namespace
