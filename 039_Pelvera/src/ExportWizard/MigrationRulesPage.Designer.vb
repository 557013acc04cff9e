Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationRulesPage
    Inherits WizardViews.WizardPageBase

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationRulesPage))
        Me.MetadataTabs = New System.Windows.Forms.TabControl()
        Me.WebTab = New System.Windows.Forms.TabPage()
        Me.WebStatusLabel = New System.Windows.Forms.Label()
        Me.WebAlwaysRadio = New System.Windows.Forms.RadioButton()
        Me.WebRulesBox = New System.Windows.Forms.ListBox()
        Me.WebConditionalRadio = New System.Windows.Forms.RadioButton()
        Me.WebEditButton = New System.Windows.Forms.Button()
        Me.WebHeaderLabel = New System.Windows.Forms.Label()
        Me.ListTab = New System.Windows.Forms.TabPage()
        Me.ListStatusLabel = New System.Windows.Forms.Label()
        Me.ListAlwaysRadio = New System.Windows.Forms.RadioButton()
        Me.ListRulesBox = New System.Windows.Forms.ListBox()
        Me.ListConditionalRadio = New System.Windows.Forms.RadioButton()
        Me.ListEditButton = New System.Windows.Forms.Button()
        Me.ListHeaderLabel = New System.Windows.Forms.Label()
        Me.FolderTab = New System.Windows.Forms.TabPage()
        Me.FolderStatusLabel = New System.Windows.Forms.Label()
        Me.FolderConditionalRadio = New System.Windows.Forms.RadioButton()
        Me.FolderAlwaysRadio = New System.Windows.Forms.RadioButton()
        Me.FolderEditButton = New System.Windows.Forms.Button()
        Me.FolderRulesBox = New System.Windows.Forms.ListBox()
        Me.FolderHeaderLabel = New System.Windows.Forms.Label()
        Me.ItemTab = New System.Windows.Forms.TabPage()
        Me.ItemStatusLabel = New System.Windows.Forms.Label()
        Me.ItemConditionalRadio = New System.Windows.Forms.RadioButton()
        Me.ItemAlwaysRadio = New System.Windows.Forms.RadioButton()
        Me.ItemEditButton = New System.Windows.Forms.Button()
        Me.ItemRulesBox = New System.Windows.Forms.ListBox()
        Me.ItemHeaderLabel = New System.Windows.Forms.Label()
        Me.TabIconList = New System.Windows.Forms.ImageList(Me.components)
        Me.HiddenTabOne = New System.Windows.Forms.TabPage()
        Me.HiddenTabOneLabel = New System.Windows.Forms.Label()
        Me.HiddenTabOneRadioChecked = New System.Windows.Forms.RadioButton()
        Me.HiddenTabOneList = New System.Windows.Forms.ListBox()
        Me.HiddenTabOneRadioOther = New System.Windows.Forms.RadioButton()
        Me.HiddenTabOneButton = New System.Windows.Forms.Button()
        Me.HiddenTabOneHeader = New System.Windows.Forms.Label()
        Me.HiddenTabTwo = New System.Windows.Forms.TabPage()
        Me.HiddenTabTwoLabel = New System.Windows.Forms.Label()
        Me.HiddenTabTwoRadioOther = New System.Windows.Forms.RadioButton()
        Me.HiddenTabTwoRadioChecked = New System.Windows.Forms.RadioButton()
        Me.HiddenTabTwoButton = New System.Windows.Forms.Button()
        Me.HiddenTabTwoList = New System.Windows.Forms.ListBox()
        Me.HiddenTabTwoHeader = New System.Windows.Forms.Label()
        Me.HiddenTabThree = New System.Windows.Forms.TabPage()
        Me.HiddenTabThreeLabel = New System.Windows.Forms.Label()
        Me.HiddenTabThreeRadioOther = New System.Windows.Forms.RadioButton()
        Me.HiddenTabThreeRadioChecked = New System.Windows.Forms.RadioButton()
        Me.HiddenTabThreeButton = New System.Windows.Forms.Button()
        Me.HiddenTabThreeList = New System.Windows.Forms.ListBox()
        Me.HiddenTabThreeHeader = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MetadataTabs.SuspendLayout()
        Me.WebTab.SuspendLayout()
        Me.ListTab.SuspendLayout()
        Me.FolderTab.SuspendLayout()
        Me.ItemTab.SuspendLayout()
        Me.HiddenTabOne.SuspendLayout()
        Me.HiddenTabTwo.SuspendLayout()
        Me.HiddenTabThree.SuspendLayout()
        Me.SuspendLayout()
        '
        'MetadataTabs
        '
        Me.MetadataTabs.Controls.Add(Me.WebTab)
        Me.MetadataTabs.Controls.Add(Me.ListTab)
        Me.MetadataTabs.Controls.Add(Me.FolderTab)
        Me.MetadataTabs.Controls.Add(Me.ItemTab)
        Me.MetadataTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetadataTabs.ImageList = Me.TabIconList
        Me.MetadataTabs.Location = New System.Drawing.Point(0, 0)
        Me.MetadataTabs.Multiline = True
        Me.MetadataTabs.Name = Global.ExportWizard.Strings2.gfc
        Me.MetadataTabs.SelectedIndex = 0
        Me.MetadataTabs.ShowToolTips = True
        Me.MetadataTabs.Size = New System.Drawing.Size(594, 284)
        Me.MetadataTabs.TabIndex = 22
        '
        'WebTab
        '
        Me.WebTab.Controls.Add(Me.WebStatusLabel)
        Me.WebTab.Controls.Add(Me.WebAlwaysRadio)
        Me.WebTab.Controls.Add(Me.WebRulesBox)
        Me.WebTab.Controls.Add(Me.WebConditionalRadio)
        Me.WebTab.Controls.Add(Me.WebEditButton)
        Me.WebTab.Controls.Add(Me.WebHeaderLabel)
        Me.WebTab.Location = New System.Drawing.Point(4, 23)
        Me.WebTab.Name = Global.ExportWizard.Strings2.gfd
        Me.WebTab.Size = New System.Drawing.Size(586, 257)
        Me.WebTab.TabIndex = 3
        Me.WebTab.Text = Global.ExportWizard.Strings2.gfa
        Me.WebTab.UseVisualStyleBackColor = True
        '
        'WebStatusLabel
        '
        Me.WebStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WebStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.WebStatusLabel.Name = Global.ExportWizard.Strings2.gfe
        Me.WebStatusLabel.Size = New System.Drawing.Size(462, 23)
        Me.WebStatusLabel.TabIndex = 29
        '
        'WebAlwaysRadio
        '
        Me.WebAlwaysRadio.AutoSize = True
        Me.WebAlwaysRadio.Checked = True
        Me.WebAlwaysRadio.Location = New System.Drawing.Point(6, 24)
        Me.WebAlwaysRadio.Name = Global.ExportWizard.Strings2.gff
        Me.WebAlwaysRadio.Size = New System.Drawing.Size(176, 17)
        Me.WebAlwaysRadio.TabIndex = 28
        Me.WebAlwaysRadio.TabStop = True
        Me.WebAlwaysRadio.Text = Global.ExportWizard.Strings2.gfg
        Me.WebAlwaysRadio.UseVisualStyleBackColor = True
        '
        'WebRulesBox
        '
        Me.WebRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebRulesBox.FormattingEnabled = True
        Me.WebRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.WebRulesBox.Name = Global.ExportWizard.Strings2.gfh
        Me.WebRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.WebRulesBox.TabIndex = 24
        '
        'WebConditionalRadio
        '
        Me.WebConditionalRadio.AutoSize = True
        Me.WebConditionalRadio.Location = New System.Drawing.Point(191, 24)
        Me.WebConditionalRadio.Name = Global.ExportWizard.Strings2.gfi
        Me.WebConditionalRadio.Size = New System.Drawing.Size(142, 17)
        Me.WebConditionalRadio.TabIndex = 27
        Me.WebConditionalRadio.Text = Global.ExportWizard.Strings2.gfj
        Me.WebConditionalRadio.UseVisualStyleBackColor = True
        '
        'WebEditButton
        '
        Me.WebEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebEditButton.Location = New System.Drawing.Point(505, 215)
        Me.WebEditButton.Name = Global.ExportWizard.Strings2.gfk
        Me.WebEditButton.Size = New System.Drawing.Size(75, 23)
        Me.WebEditButton.TabIndex = 26
        Me.WebEditButton.Text = Global.ExportWizard.Strings2.gfl
        Me.WebEditButton.UseVisualStyleBackColor = True
        '
        'WebHeaderLabel
        '
        Me.WebHeaderLabel.Location = New System.Drawing.Point(3, 3)
        Me.WebHeaderLabel.Name = Global.ExportWizard.Strings2.djx
        Me.WebHeaderLabel.Size = New System.Drawing.Size(546, 27)
        Me.WebHeaderLabel.TabIndex = 25
        Me.WebHeaderLabel.Text = Global.ExportWizard.Strings2.gfm
        '
        'ListTab
        '
        Me.ListTab.Controls.Add(Me.ListStatusLabel)
        Me.ListTab.Controls.Add(Me.ListAlwaysRadio)
        Me.ListTab.Controls.Add(Me.ListRulesBox)
        Me.ListTab.Controls.Add(Me.ListConditionalRadio)
        Me.ListTab.Controls.Add(Me.ListEditButton)
        Me.ListTab.Controls.Add(Me.ListHeaderLabel)
        Me.ListTab.ImageIndex = 2
        Me.ListTab.Location = New System.Drawing.Point(4, 23)
        Me.ListTab.Name = Global.ExportWizard.Strings2.gfn
        Me.ListTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ListTab.Size = New System.Drawing.Size(586, 257)
        Me.ListTab.TabIndex = 0
        Me.ListTab.Text = Global.ExportWizard.Strings2.gex
        Me.ListTab.UseVisualStyleBackColor = True
        '
        'ListStatusLabel
        '
        Me.ListStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.ListStatusLabel.Name = Global.ExportWizard.Strings2.gfo
        Me.ListStatusLabel.Size = New System.Drawing.Size(462, 23)
        Me.ListStatusLabel.TabIndex = 24
        '
        'ListAlwaysRadio
        '
        Me.ListAlwaysRadio.AutoSize = True
        Me.ListAlwaysRadio.Checked = True
        Me.ListAlwaysRadio.Location = New System.Drawing.Point(6, 24)
        Me.ListAlwaysRadio.Name = Global.ExportWizard.Strings2.gfp
        Me.ListAlwaysRadio.Size = New System.Drawing.Size(176, 17)
        Me.ListAlwaysRadio.TabIndex = 23
        Me.ListAlwaysRadio.TabStop = True
        Me.ListAlwaysRadio.Text = Global.ExportWizard.Strings2.gfg
        Me.ListAlwaysRadio.UseVisualStyleBackColor = True
        '
        'ListRulesBox
        '
        Me.ListRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListRulesBox.FormattingEnabled = True
        Me.ListRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.ListRulesBox.Name = Global.ExportWizard.Strings2.gfq
        Me.ListRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.ListRulesBox.TabIndex = 0
        '
        'ListConditionalRadio
        '
        Me.ListConditionalRadio.AutoSize = True
        Me.ListConditionalRadio.Location = New System.Drawing.Point(191, 24)
        Me.ListConditionalRadio.Name = Global.ExportWizard.Strings2.gfr
        Me.ListConditionalRadio.Size = New System.Drawing.Size(142, 17)
        Me.ListConditionalRadio.TabIndex = 22
        Me.ListConditionalRadio.Text = Global.ExportWizard.Strings2.gfj
        Me.ListConditionalRadio.UseVisualStyleBackColor = True
        '
        'ListEditButton
        '
        Me.ListEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListEditButton.Location = New System.Drawing.Point(505, 215)
        Me.ListEditButton.Name = Global.ExportWizard.Strings2.gfs
        Me.ListEditButton.Size = New System.Drawing.Size(75, 23)
        Me.ListEditButton.TabIndex = 11
        Me.ListEditButton.Text = Global.ExportWizard.Strings2.gfl
        Me.ListEditButton.UseVisualStyleBackColor = True
        '
        'ListHeaderLabel
        '
        Me.ListHeaderLabel.Location = New System.Drawing.Point(3, 3)
        Me.ListHeaderLabel.Name = Global.ExportWizard.Strings2.GetUrlLabelName
        Me.ListHeaderLabel.Size = New System.Drawing.Size(546, 27)
        Me.ListHeaderLabel.TabIndex = 7
        Me.ListHeaderLabel.Text = Global.ExportWizard.Strings2.gft
        '
        'FolderTab
        '
        Me.FolderTab.Controls.Add(Me.FolderStatusLabel)
        Me.FolderTab.Controls.Add(Me.FolderConditionalRadio)
        Me.FolderTab.Controls.Add(Me.FolderAlwaysRadio)
        Me.FolderTab.Controls.Add(Me.FolderEditButton)
        Me.FolderTab.Controls.Add(Me.FolderRulesBox)
        Me.FolderTab.Controls.Add(Me.FolderHeaderLabel)
        Me.FolderTab.ImageIndex = 1
        Me.FolderTab.Location = New System.Drawing.Point(4, 23)
        Me.FolderTab.Name = Global.ExportWizard.Strings2.jpp
        Me.FolderTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FolderTab.Size = New System.Drawing.Size(586, 257)
        Me.FolderTab.TabIndex = 1
        Me.FolderTab.Text = Global.ExportWizard.Strings2.geu
        Me.FolderTab.UseVisualStyleBackColor = True
        '
        'FolderStatusLabel
        '
        Me.FolderStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FolderStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.FolderStatusLabel.Name = Global.ExportWizard.Strings2.gfu
        Me.FolderStatusLabel.Size = New System.Drawing.Size(462, 24)
        Me.FolderStatusLabel.TabIndex = 5
        '
        'FolderConditionalRadio
        '
        Me.FolderConditionalRadio.AutoSize = True
        Me.FolderConditionalRadio.Location = New System.Drawing.Point(191, 24)
        Me.FolderConditionalRadio.Name = Global.ExportWizard.Strings2.gfv
        Me.FolderConditionalRadio.Size = New System.Drawing.Size(142, 17)
        Me.FolderConditionalRadio.TabIndex = 4
        Me.FolderConditionalRadio.Text = Global.ExportWizard.Strings2.gfj
        Me.FolderConditionalRadio.UseVisualStyleBackColor = True
        '
        'FolderAlwaysRadio
        '
        Me.FolderAlwaysRadio.AutoSize = True
        Me.FolderAlwaysRadio.Checked = True
        Me.FolderAlwaysRadio.Location = New System.Drawing.Point(6, 24)
        Me.FolderAlwaysRadio.Name = Global.ExportWizard.Strings2.gfw
        Me.FolderAlwaysRadio.Size = New System.Drawing.Size(176, 17)
        Me.FolderAlwaysRadio.TabIndex = 3
        Me.FolderAlwaysRadio.TabStop = True
        Me.FolderAlwaysRadio.Text = Global.ExportWizard.Strings2.gfx
        Me.FolderAlwaysRadio.UseVisualStyleBackColor = True
        '
        'FolderEditButton
        '
        Me.FolderEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderEditButton.Location = New System.Drawing.Point(505, 215)
        Me.FolderEditButton.Name = Global.ExportWizard.Strings2.gfy
        Me.FolderEditButton.Size = New System.Drawing.Size(75, 23)
        Me.FolderEditButton.TabIndex = 2
        Me.FolderEditButton.Text = Global.ExportWizard.Strings2.gfl
        Me.FolderEditButton.UseVisualStyleBackColor = True
        '
        'FolderRulesBox
        '
        Me.FolderRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderRulesBox.FormattingEnabled = True
        Me.FolderRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.FolderRulesBox.Name = Global.ExportWizard.Strings2.gfz
        Me.FolderRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.FolderRulesBox.TabIndex = 1
        '
        'FolderHeaderLabel
        '
        Me.FolderHeaderLabel.Location = New System.Drawing.Point(3, 3)
        Me.FolderHeaderLabel.Name = Global.ExportWizard.Strings2.GetTypeLabelName
        Me.FolderHeaderLabel.Size = New System.Drawing.Size(425, 23)
        Me.FolderHeaderLabel.TabIndex = 0
        Me.FolderHeaderLabel.Text = Global.ExportWizard.Strings2.gga
        '
        'ItemTab
        '
        Me.ItemTab.Controls.Add(Me.ItemStatusLabel)
        Me.ItemTab.Controls.Add(Me.ItemConditionalRadio)
        Me.ItemTab.Controls.Add(Me.ItemAlwaysRadio)
        Me.ItemTab.Controls.Add(Me.ItemEditButton)
        Me.ItemTab.Controls.Add(Me.ItemRulesBox)
        Me.ItemTab.Controls.Add(Me.ItemHeaderLabel)
        Me.ItemTab.ImageIndex = 0
        Me.ItemTab.Location = New System.Drawing.Point(4, 23)
        Me.ItemTab.Name = Global.ExportWizard.Strings2.ggb
        Me.ItemTab.Size = New System.Drawing.Size(586, 257)
        Me.ItemTab.TabIndex = 2
        Me.ItemTab.Text = Global.ExportWizard.Strings2.geq
        Me.ItemTab.UseVisualStyleBackColor = True
        '
        'ItemStatusLabel
        '
        Me.ItemStatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ItemStatusLabel.Location = New System.Drawing.Point(6, 215)
        Me.ItemStatusLabel.Name = Global.ExportWizard.Strings2.ggc
        Me.ItemStatusLabel.Size = New System.Drawing.Size(465, 26)
        Me.ItemStatusLabel.TabIndex = 5
        '
        'ItemConditionalRadio
        '
        Me.ItemConditionalRadio.AutoSize = True
        Me.ItemConditionalRadio.Location = New System.Drawing.Point(191, 24)
        Me.ItemConditionalRadio.Name = Global.ExportWizard.Strings2.ggd
        Me.ItemConditionalRadio.Size = New System.Drawing.Size(142, 17)
        Me.ItemConditionalRadio.TabIndex = 4
        Me.ItemConditionalRadio.Text = Global.ExportWizard.Strings2.gge
        Me.ItemConditionalRadio.UseVisualStyleBackColor = True
        '
        'ItemAlwaysRadio
        '
        Me.ItemAlwaysRadio.AutoSize = True
        Me.ItemAlwaysRadio.Checked = True
        Me.ItemAlwaysRadio.Location = New System.Drawing.Point(6, 24)
        Me.ItemAlwaysRadio.Name = Global.ExportWizard.Strings2.ggf
        Me.ItemAlwaysRadio.Size = New System.Drawing.Size(176, 17)
        Me.ItemAlwaysRadio.TabIndex = 3
        Me.ItemAlwaysRadio.TabStop = True
        Me.ItemAlwaysRadio.Text = Global.ExportWizard.Strings2.gfg
        Me.ItemAlwaysRadio.UseVisualStyleBackColor = True
        '
        'ItemEditButton
        '
        Me.ItemEditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemEditButton.Location = New System.Drawing.Point(505, 215)
        Me.ItemEditButton.Name = Global.ExportWizard.Strings2.ggg
        Me.ItemEditButton.Size = New System.Drawing.Size(75, 23)
        Me.ItemEditButton.TabIndex = 2
        Me.ItemEditButton.Text = Global.ExportWizard.Strings2.ggh
        Me.ItemEditButton.UseVisualStyleBackColor = True
        '
        'ItemRulesBox
        '
        Me.ItemRulesBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemRulesBox.FormattingEnabled = True
        Me.ItemRulesBox.Location = New System.Drawing.Point(6, 60)
        Me.ItemRulesBox.Name = Global.ExportWizard.Strings2.ggi
        Me.ItemRulesBox.Size = New System.Drawing.Size(574, 147)
        Me.ItemRulesBox.TabIndex = 1
        '
        'ItemHeaderLabel
        '
        Me.ItemHeaderLabel.Location = New System.Drawing.Point(3, 3)
        Me.ItemHeaderLabel.Name = Global.ExportWizard.Strings2.deu
        Me.ItemHeaderLabel.Size = New System.Drawing.Size(329, 23)
        Me.ItemHeaderLabel.TabIndex = 0
        Me.ItemHeaderLabel.Text = Global.ExportWizard.Strings2.ggj
        '
        'TabIconList
        '
        Me.TabIconList.ImageStream = CType(resources.GetObject(Global.ExportWizard.Strings2.evl), System.Windows.Forms.ImageListStreamer)
        Me.TabIconList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.TabIconList.Images.SetKeyName(0, Global.ExportWizard.Strings2.ggk)
        Me.TabIconList.Images.SetKeyName(1, Global.ExportWizard.Strings2.ggl)
        Me.TabIconList.Images.SetKeyName(2, Global.ExportWizard.Strings2.ggm)
        '
        'HiddenTabOne
        '
        Me.HiddenTabOne.Controls.Add(Me.HiddenTabOneLabel)
        Me.HiddenTabOne.Controls.Add(Me.HiddenTabOneRadioChecked)
        Me.HiddenTabOne.Controls.Add(Me.HiddenTabOneList)
        Me.HiddenTabOne.Controls.Add(Me.HiddenTabOneRadioOther)
        Me.HiddenTabOne.Controls.Add(Me.HiddenTabOneButton)
        Me.HiddenTabOne.Controls.Add(Me.HiddenTabOneHeader)
        Me.HiddenTabOne.ImageIndex = 2
        Me.HiddenTabOne.Location = New System.Drawing.Point(4, 22)
        Me.HiddenTabOne.Name = Global.ExportWizard.Strings2.ggn
        Me.HiddenTabOne.Padding = New System.Windows.Forms.Padding(3)
        Me.HiddenTabOne.Size = New System.Drawing.Size(586, 258)
        Me.HiddenTabOne.TabIndex = 0
        Me.HiddenTabOne.Text = Global.ExportWizard.Strings2.gex
        Me.HiddenTabOne.UseVisualStyleBackColor = True
        '
        'HiddenTabOneLabel
        '
        Me.HiddenTabOneLabel.Location = New System.Drawing.Point(6, 226)
        Me.HiddenTabOneLabel.Name = Global.ExportWizard.Strings2.ф
        Me.HiddenTabOneLabel.Size = New System.Drawing.Size(462, 23)
        Me.HiddenTabOneLabel.TabIndex = 24
        '
        'HiddenTabOneRadioChecked
        '
        Me.HiddenTabOneRadioChecked.AutoSize = True
        Me.HiddenTabOneRadioChecked.Checked = True
        Me.HiddenTabOneRadioChecked.Location = New System.Drawing.Point(6, 24)
        Me.HiddenTabOneRadioChecked.Name = Global.ExportWizard.Strings2.ggo
        Me.HiddenTabOneRadioChecked.Size = New System.Drawing.Size(163, 17)
        Me.HiddenTabOneRadioChecked.TabIndex = 23
        Me.HiddenTabOneRadioChecked.TabStop = True
        Me.HiddenTabOneRadioChecked.Text = Global.ExportWizard.Strings2.ggp
        Me.HiddenTabOneRadioChecked.UseVisualStyleBackColor = True
        '
        'HiddenTabOneList
        '
        Me.HiddenTabOneList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenTabOneList.FormattingEnabled = True
        Me.HiddenTabOneList.Location = New System.Drawing.Point(6, 60)
        Me.HiddenTabOneList.Name = Global.ExportWizard.Strings2.ggq
        Me.HiddenTabOneList.Size = New System.Drawing.Size(574, 160)
        Me.HiddenTabOneList.TabIndex = 0
        '
        'HiddenTabOneRadioOther
        '
        Me.HiddenTabOneRadioOther.AutoSize = True
        Me.HiddenTabOneRadioOther.Location = New System.Drawing.Point(179, 24)
        Me.HiddenTabOneRadioOther.Name = Global.ExportWizard.Strings2.ggr
        Me.HiddenTabOneRadioOther.Size = New System.Drawing.Size(129, 17)
        Me.HiddenTabOneRadioOther.TabIndex = 22
        Me.HiddenTabOneRadioOther.Text = Global.ExportWizard.Strings2.ggs
        Me.HiddenTabOneRadioOther.UseVisualStyleBackColor = True
        '
        'HiddenTabOneButton
        '
        Me.HiddenTabOneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenTabOneButton.Location = New System.Drawing.Point(505, 226)
        Me.HiddenTabOneButton.Name = Global.ExportWizard.Strings2.ggt
        Me.HiddenTabOneButton.Size = New System.Drawing.Size(75, 23)
        Me.HiddenTabOneButton.TabIndex = 11
        Me.HiddenTabOneButton.Text = Global.ExportWizard.Strings2.ggu
        Me.HiddenTabOneButton.UseVisualStyleBackColor = True
        '
        'HiddenTabOneHeader
        '
        Me.HiddenTabOneHeader.Location = New System.Drawing.Point(3, 3)
        Me.HiddenTabOneHeader.Name = Global.ExportWizard.Strings2.щ
        Me.HiddenTabOneHeader.Size = New System.Drawing.Size(546, 27)
        Me.HiddenTabOneHeader.TabIndex = 7
        Me.HiddenTabOneHeader.Text = Global.ExportWizard.Strings2.gft
        '
        'HiddenTabTwo
        '
        Me.HiddenTabTwo.Controls.Add(Me.HiddenTabTwoLabel)
        Me.HiddenTabTwo.Controls.Add(Me.HiddenTabTwoRadioOther)
        Me.HiddenTabTwo.Controls.Add(Me.HiddenTabTwoRadioChecked)
        Me.HiddenTabTwo.Controls.Add(Me.HiddenTabTwoButton)
        Me.HiddenTabTwo.Controls.Add(Me.HiddenTabTwoList)
        Me.HiddenTabTwo.Controls.Add(Me.HiddenTabTwoHeader)
        Me.HiddenTabTwo.ImageIndex = 1
        Me.HiddenTabTwo.Location = New System.Drawing.Point(4, 22)
        Me.HiddenTabTwo.Name = Global.ExportWizard.Strings2.ggv
        Me.HiddenTabTwo.Padding = New System.Windows.Forms.Padding(3)
        Me.HiddenTabTwo.Size = New System.Drawing.Size(552, 274)
        Me.HiddenTabTwo.TabIndex = 1
        Me.HiddenTabTwo.Text = Global.ExportWizard.Strings2.geu
        Me.HiddenTabTwo.UseVisualStyleBackColor = True
        '
        'HiddenTabTwoLabel
        '
        Me.HiddenTabTwoLabel.Location = New System.Drawing.Point(6, 226)
        Me.HiddenTabTwoLabel.Name = Global.ExportWizard.Strings2.dkb
        Me.HiddenTabTwoLabel.Size = New System.Drawing.Size(462, 24)
        Me.HiddenTabTwoLabel.TabIndex = 5
        '
        'HiddenTabTwoRadioOther
        '
        Me.HiddenTabTwoRadioOther.AutoSize = True
        Me.HiddenTabTwoRadioOther.Location = New System.Drawing.Point(179, 24)
        Me.HiddenTabTwoRadioOther.Name = Global.ExportWizard.Strings2.ggw
        Me.HiddenTabTwoRadioOther.Size = New System.Drawing.Size(129, 17)
        Me.HiddenTabTwoRadioOther.TabIndex = 4
        Me.HiddenTabTwoRadioOther.Text = Global.ExportWizard.Strings2.ggs
        Me.HiddenTabTwoRadioOther.UseVisualStyleBackColor = True
        '
        'HiddenTabTwoRadioChecked
        '
        Me.HiddenTabTwoRadioChecked.AutoSize = True
        Me.HiddenTabTwoRadioChecked.Checked = True
        Me.HiddenTabTwoRadioChecked.Location = New System.Drawing.Point(6, 24)
        Me.HiddenTabTwoRadioChecked.Name = Global.ExportWizard.Strings2.ggx
        Me.HiddenTabTwoRadioChecked.Size = New System.Drawing.Size(163, 17)
        Me.HiddenTabTwoRadioChecked.TabIndex = 3
        Me.HiddenTabTwoRadioChecked.TabStop = True
        Me.HiddenTabTwoRadioChecked.Text = Global.ExportWizard.Strings2.ggy
        Me.HiddenTabTwoRadioChecked.UseVisualStyleBackColor = True
        '
        'HiddenTabTwoButton
        '
        Me.HiddenTabTwoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenTabTwoButton.Location = New System.Drawing.Point(474, 226)
        Me.HiddenTabTwoButton.Name = Global.ExportWizard.Strings2.flo
        Me.HiddenTabTwoButton.Size = New System.Drawing.Size(75, 23)
        Me.HiddenTabTwoButton.TabIndex = 2
        Me.HiddenTabTwoButton.Text = Global.ExportWizard.Strings2.gfl
        Me.HiddenTabTwoButton.UseVisualStyleBackColor = True
        '
        'HiddenTabTwoList
        '
        Me.HiddenTabTwoList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenTabTwoList.FormattingEnabled = True
        Me.HiddenTabTwoList.Location = New System.Drawing.Point(6, 60)
        Me.HiddenTabTwoList.Name = Global.ExportWizard.Strings2.ggz
        Me.HiddenTabTwoList.Size = New System.Drawing.Size(543, 160)
        Me.HiddenTabTwoList.TabIndex = 1
        '
        'HiddenTabTwoHeader
        '
        Me.HiddenTabTwoHeader.Location = New System.Drawing.Point(3, 3)
        Me.HiddenTabTwoHeader.Name = Global.ExportWizard.Strings2.Ш
        Me.HiddenTabTwoHeader.Size = New System.Drawing.Size(425, 23)
        Me.HiddenTabTwoHeader.TabIndex = 0
        Me.HiddenTabTwoHeader.Text = Global.ExportWizard.Strings2.gga
        '
        'HiddenTabThree
        '
        Me.HiddenTabThree.Controls.Add(Me.HiddenTabThreeLabel)
        Me.HiddenTabThree.Controls.Add(Me.HiddenTabThreeRadioOther)
        Me.HiddenTabThree.Controls.Add(Me.HiddenTabThreeRadioChecked)
        Me.HiddenTabThree.Controls.Add(Me.HiddenTabThreeButton)
        Me.HiddenTabThree.Controls.Add(Me.HiddenTabThreeList)
        Me.HiddenTabThree.Controls.Add(Me.HiddenTabThreeHeader)
        Me.HiddenTabThree.ImageIndex = 0
        Me.HiddenTabThree.Location = New System.Drawing.Point(4, 22)
        Me.HiddenTabThree.Name = Global.ExportWizard.Strings2.gha
        Me.HiddenTabThree.Size = New System.Drawing.Size(552, 274)
        Me.HiddenTabThree.TabIndex = 2
        Me.HiddenTabThree.Text = Global.ExportWizard.Strings2.geq
        Me.HiddenTabThree.UseVisualStyleBackColor = True
        '
        'HiddenTabThreeLabel
        '
        Me.HiddenTabThreeLabel.Location = New System.Drawing.Point(6, 226)
        Me.HiddenTabThreeLabel.Name = Global.ExportWizard.Strings2.djr
        Me.HiddenTabThreeLabel.Size = New System.Drawing.Size(465, 26)
        Me.HiddenTabThreeLabel.TabIndex = 5
        '
        'HiddenTabThreeRadioOther
        '
        Me.HiddenTabThreeRadioOther.AutoSize = True
        Me.HiddenTabThreeRadioOther.Location = New System.Drawing.Point(179, 24)
        Me.HiddenTabThreeRadioOther.Name = Global.ExportWizard.Strings2.ghb
        Me.HiddenTabThreeRadioOther.Size = New System.Drawing.Size(129, 17)
        Me.HiddenTabThreeRadioOther.TabIndex = 4
        Me.HiddenTabThreeRadioOther.Text = Global.ExportWizard.Strings2.ghc
        Me.HiddenTabThreeRadioOther.UseVisualStyleBackColor = True
        '
        'HiddenTabThreeRadioChecked
        '
        Me.HiddenTabThreeRadioChecked.AutoSize = True
        Me.HiddenTabThreeRadioChecked.Checked = True
        Me.HiddenTabThreeRadioChecked.Location = New System.Drawing.Point(6, 24)
        Me.HiddenTabThreeRadioChecked.Name = Global.ExportWizard.Strings2.ghd
        Me.HiddenTabThreeRadioChecked.Size = New System.Drawing.Size(163, 17)
        Me.HiddenTabThreeRadioChecked.TabIndex = 3
        Me.HiddenTabThreeRadioChecked.TabStop = True
        Me.HiddenTabThreeRadioChecked.Text = Global.ExportWizard.Strings2.ggp
        Me.HiddenTabThreeRadioChecked.UseVisualStyleBackColor = True
        '
        'HiddenTabThreeButton
        '
        Me.HiddenTabThreeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenTabThreeButton.Location = New System.Drawing.Point(474, 226)
        Me.HiddenTabThreeButton.Name = Global.ExportWizard.Strings2.ghe
        Me.HiddenTabThreeButton.Size = New System.Drawing.Size(75, 23)
        Me.HiddenTabThreeButton.TabIndex = 2
        Me.HiddenTabThreeButton.Text = Global.ExportWizard.Strings2.ggh
        Me.HiddenTabThreeButton.UseVisualStyleBackColor = True
        '
        'HiddenTabThreeList
        '
        Me.HiddenTabThreeList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HiddenTabThreeList.FormattingEnabled = True
        Me.HiddenTabThreeList.Location = New System.Drawing.Point(6, 60)
        Me.HiddenTabThreeList.Name = Global.ExportWizard.Strings2.ghf
        Me.HiddenTabThreeList.Size = New System.Drawing.Size(543, 160)
        Me.HiddenTabThreeList.TabIndex = 1
        '
        'HiddenTabThreeHeader
        '
        Me.HiddenTabThreeHeader.Location = New System.Drawing.Point(3, 3)
        Me.HiddenTabThreeHeader.Name = Global.ExportWizard.Strings2.djs
        Me.HiddenTabThreeHeader.Size = New System.Drawing.Size(329, 23)
        Me.HiddenTabThreeHeader.TabIndex = 0
        Me.HiddenTabThreeHeader.Text = Global.ExportWizard.Strings2.ggj
        '
        'MigrationRulesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MetadataTabs)
        Me.__n7fc9f99984959c3a45b80cfe(Global.ExportWizard.Strings2.ghg)
        Me.Font = New System.Drawing.Font(Global.ExportWizard.Strings2.ffq, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = Global.ExportWizard.Strings2.geg
        Me.Size = New System.Drawing.Size(594, 284)
        Me.BYMBGZ(Global.ExportWizard.Strings2.ewq)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MetadataTabs.ResumeLayout(False)
        Me.WebTab.ResumeLayout(False)
        Me.WebTab.PerformLayout()
        Me.ListTab.ResumeLayout(False)
        Me.ListTab.PerformLayout()
        Me.FolderTab.ResumeLayout(False)
        Me.FolderTab.PerformLayout()
        Me.ItemTab.ResumeLayout(False)
        Me.ItemTab.PerformLayout()
        Me.HiddenTabOne.ResumeLayout(False)
        Me.HiddenTabOne.PerformLayout()
        Me.HiddenTabTwo.ResumeLayout(False)
        Me.HiddenTabTwo.PerformLayout()
        Me.HiddenTabThree.ResumeLayout(False)
        Me.HiddenTabThree.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MetadataTabs As System.Windows.Forms.TabControl
    Friend WithEvents ListTab As System.Windows.Forms.TabPage
    Friend WithEvents ListStatusLabel As System.Windows.Forms.Label
    Friend WithEvents ListAlwaysRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ListRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents ListConditionalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ListEditButton As System.Windows.Forms.Button
    Friend WithEvents ListHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderTab As System.Windows.Forms.TabPage
    Friend WithEvents FolderStatusLabel As System.Windows.Forms.Label
    Friend WithEvents FolderConditionalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderAlwaysRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FolderEditButton As System.Windows.Forms.Button
    Friend WithEvents FolderRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents FolderHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ItemTab As System.Windows.Forms.TabPage
    Friend WithEvents ItemStatusLabel As System.Windows.Forms.Label
    Friend WithEvents ItemConditionalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ItemAlwaysRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ItemEditButton As System.Windows.Forms.Button
    Friend WithEvents ItemRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents ItemHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents HiddenTabOne As System.Windows.Forms.TabPage
    Friend WithEvents HiddenTabOneLabel As System.Windows.Forms.Label
    Friend WithEvents HiddenTabOneRadioChecked As System.Windows.Forms.RadioButton
    Friend WithEvents HiddenTabOneList As System.Windows.Forms.ListBox
    Friend WithEvents HiddenTabOneRadioOther As System.Windows.Forms.RadioButton
    Friend WithEvents HiddenTabOneButton As System.Windows.Forms.Button
    Friend WithEvents HiddenTabOneHeader As System.Windows.Forms.Label
    Friend WithEvents HiddenTabTwo As System.Windows.Forms.TabPage
    Friend WithEvents HiddenTabTwoLabel As System.Windows.Forms.Label
    Friend WithEvents HiddenTabTwoRadioOther As System.Windows.Forms.RadioButton
    Friend WithEvents HiddenTabTwoRadioChecked As System.Windows.Forms.RadioButton
    Friend WithEvents HiddenTabTwoButton As System.Windows.Forms.Button
    Friend WithEvents HiddenTabTwoList As System.Windows.Forms.ListBox
    Friend WithEvents HiddenTabTwoHeader As System.Windows.Forms.Label
    Friend WithEvents HiddenTabThree As System.Windows.Forms.TabPage
    Friend WithEvents HiddenTabThreeLabel As System.Windows.Forms.Label
    Friend WithEvents HiddenTabThreeRadioOther As System.Windows.Forms.RadioButton
    Friend WithEvents HiddenTabThreeRadioChecked As System.Windows.Forms.RadioButton
    Friend WithEvents HiddenTabThreeButton As System.Windows.Forms.Button
    Friend WithEvents HiddenTabThreeList As System.Windows.Forms.ListBox
    Friend WithEvents HiddenTabThreeHeader As System.Windows.Forms.Label
    Friend WithEvents TabIconList As System.Windows.Forms.ImageList
    Friend WithEvents WebTab As System.Windows.Forms.TabPage
    Friend WithEvents WebAlwaysRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WebRulesBox As System.Windows.Forms.ListBox
    Friend WithEvents WebConditionalRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WebEditButton As System.Windows.Forms.Button
    Friend WithEvents WebHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents WebStatusLabel As System.Windows.Forms.Label

End Class
End Namespace
