Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Diagnostics
Namespace ExportTemplateWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataMigrationPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataMigrationPage))
        Me.RuleTabs = New System.Windows.Forms.TabControl()
        Me.ListTab = New System.Windows.Forms.TabPage()
        Me.ListStatusLabel = New System.Windows.Forms.Label()
        Me.ListNoneRadio = New System.Windows.Forms.RadioButton()
        Me.ListRulesBox = New System.Windows.Forms.ListBox()
        Me.ListApplyRadio = New System.Windows.Forms.RadioButton()
        Me.ListEditButton = New System.Windows.Forms.Button()
        Me.ListHintLabel = New System.Windows.Forms.Label()
        Me.FolderTab = New System.Windows.Forms.TabPage()
        Me.FolderStatusLabel = New System.Windows.Forms.Label()
        Me.FolderApplyRadio = New System.Windows.Forms.RadioButton()
        Me.FolderNoneRadio = New System.Windows.Forms.RadioButton()
        Me.FolderEditButton = New System.Windows.Forms.Button()
        Me.FolderRulesBox = New System.Windows.Forms.ListBox()
        Me.FolderHintLabel = New System.Windows.Forms.Label()
        Me.ItemTab = New System.Windows.Forms.TabPage()
        Me.ItemStatusLabel = New System.Windows.Forms.Label()
        Me.ItemApplyRadio = New System.Windows.Forms.RadioButton()
        Me.ItemNoneRadio = New System.Windows.Forms.RadioButton()
        Me.ItemEditButton = New System.Windows.Forms.Button()
        Me.ItemRulesBox = New System.Windows.Forms.ListBox()
        Me.ItemHintLabel = New System.Windows.Forms.Label()
        Me.TabImages = New System.Windows.Forms.ImageList(Me.components)
        Me.LegacyListTab = New System.Windows.Forms.TabPage()
        Me.LegacyListStatusLabel = New System.Windows.Forms.Label()
        Me.LegacyListApplyRadio = New System.Windows.Forms.RadioButton()
        Me.LegacyListRulesBox = New System.Windows.Forms.ListBox()
        Me.LegacyListNoneRadio = New System.Windows.Forms.RadioButton()
        Me.LegacyListEditButton = New System.Windows.Forms.Button()
        Me.LegacyListHintLabel = New System.Windows.Forms.Label()
        Me.LegacyFolderTab = New System.Windows.Forms.TabPage()
        Me.LegacyFolderStatusLabel = New System.Windows.Forms.Label()
        Me.LegacyFolderApplyRadio = New System.Windows.Forms.RadioButton()
        Me.LegacyFolderNoneRadio = New System.Windows.Forms.RadioButton()
        Me.LegacyFolderEditButton = New System.Windows.Forms.Button()
        Me.LegacyFolderRulesBox = New System.Windows.Forms.ListBox()
        Me.LegacyFolderHintLabel = New System.Windows.Forms.Label()
        Me.LegacyItemTab = New System.Windows.Forms.TabPage()
        Me.LegacyItemStatusLabel = New System.Windows.Forms.Label()
        Me.LegacyItemApplyRadio = New System.Windows.Forms.RadioButton()
        Me.LegacyItemNoneRadio = New System.Windows.Forms.RadioButton()
        Me.LegacyItemEditButton = New System.Windows.Forms.Button()
        Me.LegacyItemRulesBox = New System.Windows.Forms.ListBox()
        Me.LegacyItemHintLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RuleTabs.SuspendLayout()
        Me.ListTab.SuspendLayout()
        Me.FolderTab.SuspendLayout()
        Me.ItemTab.SuspendLayout()
        Me.LegacyListTab.SuspendLayout()
        Me.LegacyFolderTab.SuspendLayout()
        Me.LegacyItemTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'RuleTabs
        '
        Me.RuleTabs.Controls.Add(Me.ListTab)
        Me.RuleTabs.Controls.Add(Me.FolderTab)
        Me.RuleTabs.Controls.Add(Me.ItemTab)
        Me.RuleTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RuleTabs.ImageList = Me.TabImages
        Me.RuleTabs.Location = New System.Drawing.Point(0, 0)
        Me.RuleTabs.Multiline = True
        Me.RuleTabs.Name = ReportStrings.fqv()
        Me.RuleTabs.SelectedIndex = 0
        Me.RuleTabs.ShowToolTips = True
        Me.RuleTabs.Size = New System.Drawing.Size(594, 284)
        Me.RuleTabs.TabIndex = 22
        '
        'ListTab
        '
        Me.ListTab.Controls.Add(Me.ListStatusLabel)
        Me.ListTab.Controls.Add(Me.ListNoneRadio)
        Me.ListTab.Controls.Add(Me.ListRulesBox)
        Me.ListTab.Controls.Add(Me.ListApplyRadio)
        Me.ListTab.Controls.Add(Me.ListEditButton)
        Me.ListTab.Controls.Add(Me.ListHintLabel)
        Me.ListTab.ImageIndex = 2
        Me.ListTab.Location = New System.Drawing.Point(4, 23)
        Me.ListTab.Name = ReportStrings.fqw()
        Me.ListTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ListTab.Size = New System.Drawing.Size(586, 257)
        Me.ListTab.TabIndex = 0
        Me.ListTab.Text = ReportStrings.fqt()
        Me.ListTab.UseVisualStyleBackColor = True
        '
        'ListStatusLabel
        '
        Me.ListStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.ListStatusLabel.Name = ReportStrings.fqx()
        Me.ListStatusLabel.Size = New System.Drawing.Size(462, 23)
        Me.ListStatusLabel.TabIndex = 24
        '
        'ListNoneRadio
        '
        Me.ListNoneRadio.AutoSize = True
        Me.ListNoneRadio.Checked = True
        Me.ListNoneRadio.Location = New System.Drawing.Point(6, 24)
        Me.ListNoneRadio.Name = ReportStrings.fqy()
        Me.ListNoneRadio.Size = New System.Drawing.Size(176, 17)
        Me.ListNoneRadio.TabIndex = 23
        Me.ListNoneRadio.TabStop = True
        Me.ListNoneRadio.Text = ReportStrings.fqz()
        Me.ListNoneRadio.UseVisualStyleBackColor = True
        '
        'ListRulesBox
        '
        Me.ListRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListRulesBox.FormattingEnabled = True
        Me.ListRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.ListRulesBox.Name = ReportStrings.fra()
        Me.ListRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.ListRulesBox.TabIndex = 0
        '
        'ListApplyRadio
        '
        Me.ListApplyRadio.AutoSize = True
        Me.ListApplyRadio.Location = New System.Drawing.Point(191, 24)
        Me.ListApplyRadio.Name = ReportStrings.frb()
        Me.ListApplyRadio.Size = New System.Drawing.Size(142, 17)
        Me.ListApplyRadio.TabIndex = 22
        Me.ListApplyRadio.Text = ReportStrings.frc()
        Me.ListApplyRadio.UseVisualStyleBackColor = True
        '
        'ListEditButton
        '
        Me.ListEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListEditButton.Location = New System.Drawing.Point(505, 215)
        Me.ListEditButton.Name = ReportStrings.frd()
        Me.ListEditButton.Size = New System.Drawing.Size(75, 23)
        Me.ListEditButton.TabIndex = 11
        Me.ListEditButton.Text = ReportStrings.fre()
        Me.ListEditButton.UseVisualStyleBackColor = True
        '
        'ListHintLabel
        '
        Me.ListHintLabel.Location = New System.Drawing.Point(3, 3)
        Me.ListHintLabel.Name = ReportStrings.cxi()
        Me.ListHintLabel.Size = New System.Drawing.Size(546, 27)
        Me.ListHintLabel.TabIndex = 7
        Me.ListHintLabel.Text = ReportStrings.frf()
        '
        'FolderTab
        '
        Me.FolderTab.Controls.Add(Me.FolderStatusLabel)
        Me.FolderTab.Controls.Add(Me.FolderApplyRadio)
        Me.FolderTab.Controls.Add(Me.FolderNoneRadio)
        Me.FolderTab.Controls.Add(Me.FolderEditButton)
        Me.FolderTab.Controls.Add(Me.FolderRulesBox)
        Me.FolderTab.Controls.Add(Me.FolderHintLabel)
        Me.FolderTab.ImageIndex = 1
        Me.FolderTab.Location = New System.Drawing.Point(4, 23)
        Me.FolderTab.Name = ReportStrings.frg()
        Me.FolderTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FolderTab.Size = New System.Drawing.Size(586, 257)
        Me.FolderTab.TabIndex = 1
        Me.FolderTab.Text = ReportStrings.fqq()
        Me.FolderTab.UseVisualStyleBackColor = True
        '
        'FolderStatusLabel
        '
        Me.FolderStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FolderStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.FolderStatusLabel.Name = ReportStrings.frh()
        Me.FolderStatusLabel.Size = New System.Drawing.Size(462, 24)
        Me.FolderStatusLabel.TabIndex = 5
        '
        'FolderApplyRadio
        '
        Me.FolderApplyRadio.AutoSize = True
        Me.FolderApplyRadio.Location = New System.Drawing.Point(191, 24)
        Me.FolderApplyRadio.Name = ReportStrings.fri()
        Me.FolderApplyRadio.Size = New System.Drawing.Size(142, 17)
        Me.FolderApplyRadio.TabIndex = 4
        Me.FolderApplyRadio.Text = ReportStrings.frc()
        Me.FolderApplyRadio.UseVisualStyleBackColor = True
        '
        'FolderNoneRadio
        '
        Me.FolderNoneRadio.AutoSize = True
        Me.FolderNoneRadio.Checked = True
        Me.FolderNoneRadio.Location = New System.Drawing.Point(6, 24)
        Me.FolderNoneRadio.Name = ReportStrings.frj()
        Me.FolderNoneRadio.Size = New System.Drawing.Size(176, 17)
        Me.FolderNoneRadio.TabIndex = 3
        Me.FolderNoneRadio.TabStop = True
        Me.FolderNoneRadio.Text = ReportStrings.frk()
        Me.FolderNoneRadio.UseVisualStyleBackColor = True
        '
        'FolderEditButton
        '
        Me.FolderEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderEditButton.Location = New System.Drawing.Point(505, 215)
        Me.FolderEditButton.Name = ReportStrings.frl()
        Me.FolderEditButton.Size = New System.Drawing.Size(75, 23)
        Me.FolderEditButton.TabIndex = 2
        Me.FolderEditButton.Text = ReportStrings.fre()
        Me.FolderEditButton.UseVisualStyleBackColor = True
        '
        'FolderRulesBox
        '
        Me.FolderRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderRulesBox.FormattingEnabled = True
        Me.FolderRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.FolderRulesBox.Name = ReportStrings.frm()
        Me.FolderRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.FolderRulesBox.TabIndex = 1
        '
        'FolderHintLabel
        '
        Me.FolderHintLabel.Location = New System.Drawing.Point(3, 3)
        Me.FolderHintLabel.Name = ReportStrings.dby()
        Me.FolderHintLabel.Size = New System.Drawing.Size(425, 23)
        Me.FolderHintLabel.TabIndex = 0
        Me.FolderHintLabel.Text = ReportStrings.frn()
        '
        'ItemTab
        '
        Me.ItemTab.Controls.Add(Me.ItemStatusLabel)
        Me.ItemTab.Controls.Add(Me.ItemApplyRadio)
        Me.ItemTab.Controls.Add(Me.ItemNoneRadio)
        Me.ItemTab.Controls.Add(Me.ItemEditButton)
        Me.ItemTab.Controls.Add(Me.ItemRulesBox)
        Me.ItemTab.Controls.Add(Me.ItemHintLabel)
        Me.ItemTab.ImageIndex = 0
        Me.ItemTab.Location = New System.Drawing.Point(4, 23)
        Me.ItemTab.Name = ReportStrings.fro()
        Me.ItemTab.Size = New System.Drawing.Size(586, 257)
        Me.ItemTab.TabIndex = 2
        Me.ItemTab.Text = ReportStrings.fqo()
        Me.ItemTab.UseVisualStyleBackColor = True
        '
        'ItemStatusLabel
        '
        Me.ItemStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ItemStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.ItemStatusLabel.Name = ReportStrings.frp()
        Me.ItemStatusLabel.Size = New System.Drawing.Size(465, 26)
        Me.ItemStatusLabel.TabIndex = 5
        '
        'ItemApplyRadio
        '
        Me.ItemApplyRadio.AutoSize = True
        Me.ItemApplyRadio.Location = New System.Drawing.Point(191, 24)
        Me.ItemApplyRadio.Name = ReportStrings.frq()
        Me.ItemApplyRadio.Size = New System.Drawing.Size(142, 17)
        Me.ItemApplyRadio.TabIndex = 4
        Me.ItemApplyRadio.Text = ReportStrings.frr()
        Me.ItemApplyRadio.UseVisualStyleBackColor = True
        '
        'ItemNoneRadio
        '
        Me.ItemNoneRadio.AutoSize = True
        Me.ItemNoneRadio.Checked = True
        Me.ItemNoneRadio.Location = New System.Drawing.Point(6, 24)
        Me.ItemNoneRadio.Name = ReportStrings.frs()
        Me.ItemNoneRadio.Size = New System.Drawing.Size(176, 17)
        Me.ItemNoneRadio.TabIndex = 3
        Me.ItemNoneRadio.TabStop = True
        Me.ItemNoneRadio.Text = ReportStrings.fqz()
        Me.ItemNoneRadio.UseVisualStyleBackColor = True
        '
        'ItemEditButton
        '
        Me.ItemEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemEditButton.Location = New System.Drawing.Point(505, 215)
        Me.ItemEditButton.Name = ReportStrings.frt()
        Me.ItemEditButton.Size = New System.Drawing.Size(75, 23)
        Me.ItemEditButton.TabIndex = 2
        Me.ItemEditButton.Text = ReportStrings.fru()
        Me.ItemEditButton.UseVisualStyleBackColor = True
        '
        'ItemRulesBox
        '
        Me.ItemRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemRulesBox.FormattingEnabled = True
        Me.ItemRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.ItemRulesBox.Name = ReportStrings.frv()
        Me.ItemRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.ItemRulesBox.TabIndex = 1
        '
        'ItemHintLabel
        '
        Me.ItemHintLabel.Location = New System.Drawing.Point(3, 3)
        Me.ItemHintLabel.Name = ReportStrings.cxm()
        Me.ItemHintLabel.Size = New System.Drawing.Size(329, 23)
        Me.ItemHintLabel.TabIndex = 0
        Me.ItemHintLabel.Text = ReportStrings.frw()
        '
        'TabImages
        '
        Me.TabImages.ImageStream = CType(resources.GetObject(ReportStrings.emb()), System.Windows.Forms.ImageListStreamer)
        Me.TabImages.TransparentColor = System.Drawing.Color.Fuchsia
        Me.TabImages.Images.SetKeyName(0, ReportStrings.frx())
        Me.TabImages.Images.SetKeyName(1, ReportStrings.fry())
        Me.TabImages.Images.SetKeyName(2, ReportStrings.frz())
        '
        'LegacyListTab
        '
        Me.LegacyListTab.Controls.Add(Me.LegacyListStatusLabel)
        Me.LegacyListTab.Controls.Add(Me.LegacyListApplyRadio)
        Me.LegacyListTab.Controls.Add(Me.LegacyListRulesBox)
        Me.LegacyListTab.Controls.Add(Me.LegacyListNoneRadio)
        Me.LegacyListTab.Controls.Add(Me.LegacyListEditButton)
        Me.LegacyListTab.Controls.Add(Me.LegacyListHintLabel)
        Me.LegacyListTab.ImageIndex = 2
        Me.LegacyListTab.Location = New System.Drawing.Point(4, 22)
        Me.LegacyListTab.Name = ReportStrings.fsa()
        Me.LegacyListTab.Padding = New System.Windows.Forms.Padding(3)
        Me.LegacyListTab.Size = New System.Drawing.Size(586, 258)
        Me.LegacyListTab.TabIndex = 0
        Me.LegacyListTab.Text = ReportStrings.fqt()
        Me.LegacyListTab.UseVisualStyleBackColor = True
        '
        'LegacyListStatusLabel
        '
        Me.LegacyListStatusLabel.Location = New System.Drawing.Point(6, 226)
        Me.LegacyListStatusLabel.Name = ReportStrings.п()
        Me.LegacyListStatusLabel.Size = New System.Drawing.Size(462, 23)
        Me.LegacyListStatusLabel.TabIndex = 24
        '
        'LegacyListApplyRadio
        '
        Me.LegacyListApplyRadio.AutoSize = True
        Me.LegacyListApplyRadio.Checked = True
        Me.LegacyListApplyRadio.Location = New System.Drawing.Point(6, 24)
        Me.LegacyListApplyRadio.Name = ReportStrings.fsb()
        Me.LegacyListApplyRadio.Size = New System.Drawing.Size(163, 17)
        Me.LegacyListApplyRadio.TabIndex = 23
        Me.LegacyListApplyRadio.TabStop = True
        Me.LegacyListApplyRadio.Text = ReportStrings.fsc()
        Me.LegacyListApplyRadio.UseVisualStyleBackColor = True
        '
        'LegacyListRulesBox
        '
        Me.LegacyListRulesBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegacyListRulesBox.FormattingEnabled = True
        Me.LegacyListRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.LegacyListRulesBox.Name = ReportStrings.fsd()
        Me.LegacyListRulesBox.Size = New System.Drawing.Size(574, 160)
        Me.LegacyListRulesBox.TabIndex = 0
        '
        'LegacyListNoneRadio
        '
        Me.LegacyListNoneRadio.AutoSize = True
        Me.LegacyListNoneRadio.Location = New System.Drawing.Point(179, 24)
        Me.LegacyListNoneRadio.Name = ReportStrings.fse()
        Me.LegacyListNoneRadio.Size = New System.Drawing.Size(129, 17)
        Me.LegacyListNoneRadio.TabIndex = 22
        Me.LegacyListNoneRadio.Text = ReportStrings.fsf()
        Me.LegacyListNoneRadio.UseVisualStyleBackColor = True
        '
        'LegacyListEditButton
        '
        Me.LegacyListEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegacyListEditButton.Location = New System.Drawing.Point(505, 226)
        Me.LegacyListEditButton.Name = ReportStrings.fsg()
        Me.LegacyListEditButton.Size = New System.Drawing.Size(75, 23)
        Me.LegacyListEditButton.TabIndex = 11
        Me.LegacyListEditButton.Text = ReportStrings.fsh()
        Me.LegacyListEditButton.UseVisualStyleBackColor = True
        '
        'LegacyListHintLabel
        '
        Me.LegacyListHintLabel.Location = New System.Drawing.Point(3, 3)
        Me.LegacyListHintLabel.Name = ReportStrings.ф()
        Me.LegacyListHintLabel.Size = New System.Drawing.Size(546, 27)
        Me.LegacyListHintLabel.TabIndex = 7
        Me.LegacyListHintLabel.Text = ReportStrings.frf()
        '
        'LegacyFolderTab
        '
        Me.LegacyFolderTab.Controls.Add(Me.LegacyFolderStatusLabel)
        Me.LegacyFolderTab.Controls.Add(Me.LegacyFolderApplyRadio)
        Me.LegacyFolderTab.Controls.Add(Me.LegacyFolderNoneRadio)
        Me.LegacyFolderTab.Controls.Add(Me.LegacyFolderEditButton)
        Me.LegacyFolderTab.Controls.Add(Me.LegacyFolderRulesBox)
        Me.LegacyFolderTab.Controls.Add(Me.LegacyFolderHintLabel)
        Me.LegacyFolderTab.ImageIndex = 1
        Me.LegacyFolderTab.Location = New System.Drawing.Point(4, 22)
        Me.LegacyFolderTab.Name = ReportStrings.fsi()
        Me.LegacyFolderTab.Padding = New System.Windows.Forms.Padding(3)
        Me.LegacyFolderTab.Size = New System.Drawing.Size(552, 274)
        Me.LegacyFolderTab.TabIndex = 1
        Me.LegacyFolderTab.Text = ReportStrings.fqq()
        Me.LegacyFolderTab.UseVisualStyleBackColor = True
        '
        'LegacyFolderStatusLabel
        '
        Me.LegacyFolderStatusLabel.Location = New System.Drawing.Point(6, 226)
        Me.LegacyFolderStatusLabel.Name = ReportStrings.dct()
        Me.LegacyFolderStatusLabel.Size = New System.Drawing.Size(462, 24)
        Me.LegacyFolderStatusLabel.TabIndex = 5
        '
        'LegacyFolderApplyRadio
        '
        Me.LegacyFolderApplyRadio.AutoSize = True
        Me.LegacyFolderApplyRadio.Location = New System.Drawing.Point(179, 24)
        Me.LegacyFolderApplyRadio.Name = ReportStrings.fsj()
        Me.LegacyFolderApplyRadio.Size = New System.Drawing.Size(129, 17)
        Me.LegacyFolderApplyRadio.TabIndex = 4
        Me.LegacyFolderApplyRadio.Text = ReportStrings.fsf()
        Me.LegacyFolderApplyRadio.UseVisualStyleBackColor = True
        '
        'LegacyFolderNoneRadio
        '
        Me.LegacyFolderNoneRadio.AutoSize = True
        Me.LegacyFolderNoneRadio.Checked = True
        Me.LegacyFolderNoneRadio.Location = New System.Drawing.Point(6, 24)
        Me.LegacyFolderNoneRadio.Name = ReportStrings.fsk()
        Me.LegacyFolderNoneRadio.Size = New System.Drawing.Size(163, 17)
        Me.LegacyFolderNoneRadio.TabIndex = 3
        Me.LegacyFolderNoneRadio.TabStop = True
        Me.LegacyFolderNoneRadio.Text = ReportStrings.fsl()
        Me.LegacyFolderNoneRadio.UseVisualStyleBackColor = True
        '
        'LegacyFolderEditButton
        '
        Me.LegacyFolderEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegacyFolderEditButton.Location = New System.Drawing.Point(474, 226)
        Me.LegacyFolderEditButton.Name = ReportStrings.fsm()
        Me.LegacyFolderEditButton.Size = New System.Drawing.Size(75, 23)
        Me.LegacyFolderEditButton.TabIndex = 2
        Me.LegacyFolderEditButton.Text = ReportStrings.fre()
        Me.LegacyFolderEditButton.UseVisualStyleBackColor = True
        '
        'LegacyFolderRulesBox
        '
        Me.LegacyFolderRulesBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegacyFolderRulesBox.FormattingEnabled = True
        Me.LegacyFolderRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.LegacyFolderRulesBox.Name = ReportStrings.fsn()
        Me.LegacyFolderRulesBox.Size = New System.Drawing.Size(543, 160)
        Me.LegacyFolderRulesBox.TabIndex = 1
        '
        'LegacyFolderHintLabel
        '
        Me.LegacyFolderHintLabel.Location = New System.Drawing.Point(3, 3)
        Me.LegacyFolderHintLabel.Name = ReportStrings.У()
        Me.LegacyFolderHintLabel.Size = New System.Drawing.Size(425, 23)
        Me.LegacyFolderHintLabel.TabIndex = 0
        Me.LegacyFolderHintLabel.Text = ReportStrings.frn()
        '
        'LegacyItemTab
        '
        Me.LegacyItemTab.Controls.Add(Me.LegacyItemStatusLabel)
        Me.LegacyItemTab.Controls.Add(Me.LegacyItemApplyRadio)
        Me.LegacyItemTab.Controls.Add(Me.LegacyItemNoneRadio)
        Me.LegacyItemTab.Controls.Add(Me.LegacyItemEditButton)
        Me.LegacyItemTab.Controls.Add(Me.LegacyItemRulesBox)
        Me.LegacyItemTab.Controls.Add(Me.LegacyItemHintLabel)
        Me.LegacyItemTab.ImageIndex = 0
        Me.LegacyItemTab.Location = New System.Drawing.Point(4, 22)
        Me.LegacyItemTab.Name = ReportStrings.fso()
        Me.LegacyItemTab.Size = New System.Drawing.Size(552, 274)
        Me.LegacyItemTab.TabIndex = 2
        Me.LegacyItemTab.Text = ReportStrings.fqo()
        Me.LegacyItemTab.UseVisualStyleBackColor = True
        '
        'LegacyItemStatusLabel
        '
        Me.LegacyItemStatusLabel.Location = New System.Drawing.Point(6, 226)
        Me.LegacyItemStatusLabel.Name = ReportStrings.dcj()
        Me.LegacyItemStatusLabel.Size = New System.Drawing.Size(465, 26)
        Me.LegacyItemStatusLabel.TabIndex = 5
        '
        'LegacyItemApplyRadio
        '
        Me.LegacyItemApplyRadio.AutoSize = True
        Me.LegacyItemApplyRadio.Location = New System.Drawing.Point(179, 24)
        Me.LegacyItemApplyRadio.Name = ReportStrings.fsp()
        Me.LegacyItemApplyRadio.Size = New System.Drawing.Size(129, 17)
        Me.LegacyItemApplyRadio.TabIndex = 4
        Me.LegacyItemApplyRadio.Text = ReportStrings.fsq()
        Me.LegacyItemApplyRadio.UseVisualStyleBackColor = True
        '
        'LegacyItemNoneRadio
        '
        Me.LegacyItemNoneRadio.AutoSize = True
        Me.LegacyItemNoneRadio.Checked = True
        Me.LegacyItemNoneRadio.Location = New System.Drawing.Point(6, 24)
        Me.LegacyItemNoneRadio.Name = ReportStrings.fsr()
        Me.LegacyItemNoneRadio.Size = New System.Drawing.Size(163, 17)
        Me.LegacyItemNoneRadio.TabIndex = 3
        Me.LegacyItemNoneRadio.TabStop = True
        Me.LegacyItemNoneRadio.Text = ReportStrings.fsc()
        Me.LegacyItemNoneRadio.UseVisualStyleBackColor = True
        '
        'LegacyItemEditButton
        '
        Me.LegacyItemEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegacyItemEditButton.Location = New System.Drawing.Point(474, 226)
        Me.LegacyItemEditButton.Name = ReportStrings.fss()
        Me.LegacyItemEditButton.Size = New System.Drawing.Size(75, 23)
        Me.LegacyItemEditButton.TabIndex = 2
        Me.LegacyItemEditButton.Text = ReportStrings.fru()
        Me.LegacyItemEditButton.UseVisualStyleBackColor = True
        '
        'LegacyItemRulesBox
        '
        Me.LegacyItemRulesBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LegacyItemRulesBox.FormattingEnabled = True
        Me.LegacyItemRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.LegacyItemRulesBox.Name = ReportStrings.fst()
        Me.LegacyItemRulesBox.Size = New System.Drawing.Size(543, 160)
        Me.LegacyItemRulesBox.TabIndex = 1
        '
        'LegacyItemHintLabel
        '
        Me.LegacyItemHintLabel.Location = New System.Drawing.Point(3, 3)
        Me.LegacyItemHintLabel.Name = ReportStrings.dcl()
        Me.LegacyItemHintLabel.Size = New System.Drawing.Size(329, 23)
        Me.LegacyItemHintLabel.TabIndex = 0
        Me.LegacyItemHintLabel.Text = ReportStrings.frw()
        '
        'MetadataMigrationPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RuleTabs)
        Me.__n7fc9f99984959c3a45b80cfe(ReportStrings.fsu())
        Me.Font = New System.Drawing.Font(ReportStrings.evv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = ReportStrings.fqi()
        Me.Size = New System.Drawing.Size(594, 284)
        Me.BYMBGZ(ReportStrings.eng())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RuleTabs.ResumeLayout(False)
        Me.ListTab.ResumeLayout(False)
        Me.ListTab.PerformLayout()
        Me.FolderTab.ResumeLayout(False)
        Me.FolderTab.PerformLayout()
        Me.ItemTab.ResumeLayout(False)
        Me.ItemTab.PerformLayout()
        Me.LegacyListTab.ResumeLayout(False)
        Me.LegacyListTab.PerformLayout()
        Me.LegacyFolderTab.ResumeLayout(False)
        Me.LegacyFolderTab.PerformLayout()
        Me.LegacyItemTab.ResumeLayout(False)
        Me.LegacyItemTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RuleTabs As System.Windows.Forms.TabControl
    Friend WithEvents ListTab As System.Windows.Forms.TabPage
    Friend WithEvents ListStatusLabel As System.Windows.Forms.Label
    Friend WithEvents ListNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ListRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents ListApplyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ListEditButton As System.Windows.Forms.Button
    Friend WithEvents ListHintLabel As System.Windows.Forms.Label
    Friend WithEvents FolderTab As System.Windows.Forms.TabPage
    Friend WithEvents FolderStatusLabel As System.Windows.Forms.Label
    Friend WithEvents FolderApplyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderEditButton As System.Windows.Forms.Button
    Friend WithEvents FolderRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents FolderHintLabel As System.Windows.Forms.Label
    Friend WithEvents ItemTab As System.Windows.Forms.TabPage
    Friend WithEvents ItemStatusLabel As System.Windows.Forms.Label
    Friend WithEvents ItemApplyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ItemNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ItemEditButton As System.Windows.Forms.Button
    Friend WithEvents ItemRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents ItemHintLabel As System.Windows.Forms.Label
    Friend WithEvents LegacyListTab As System.Windows.Forms.TabPage
    Friend WithEvents LegacyListStatusLabel As System.Windows.Forms.Label
    Friend WithEvents LegacyListApplyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LegacyListRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents LegacyListNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LegacyListEditButton As System.Windows.Forms.Button
    Friend WithEvents LegacyListHintLabel As System.Windows.Forms.Label
    Friend WithEvents LegacyFolderTab As System.Windows.Forms.TabPage
    Friend WithEvents LegacyFolderStatusLabel As System.Windows.Forms.Label
    Friend WithEvents LegacyFolderApplyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LegacyFolderNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LegacyFolderEditButton As System.Windows.Forms.Button
    Friend WithEvents LegacyFolderRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents LegacyFolderHintLabel As System.Windows.Forms.Label
    Friend WithEvents LegacyItemTab As System.Windows.Forms.TabPage
    Friend WithEvents LegacyItemStatusLabel As System.Windows.Forms.Label
    Friend WithEvents LegacyItemApplyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LegacyItemNoneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LegacyItemEditButton As System.Windows.Forms.Button
    Friend WithEvents LegacyItemRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents LegacyItemHintLabel As System.Windows.Forms.Label
    Friend WithEvents TabImages As System.Windows.Forms.ImageList
End Class
End Namespace
