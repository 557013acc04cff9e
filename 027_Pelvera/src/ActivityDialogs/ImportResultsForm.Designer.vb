Imports TaskWizard

Namespace ActivityDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportResultsForm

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportResultsForm))
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.ViewTabControl = New System.Windows.Forms.TabControl()
        Me.SummaryTabPage = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.SummaryGridView = New System.Windows.Forms.DataGridView()
        Me.DetailsTabPage = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.DetailsGridView = New System.Windows.Forms.DataGridView()
        Me.ErrorsTabPage = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ErrorGridView = New System.Windows.Forms.DataGridView()
        Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuToolStrip = New System.Windows.Forms.ToolStrip()
        Me.SummaryToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DetailsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ErrorsToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.StatusLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ErrorsLabel = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MoveNextButton = New System.Windows.Forms.Button()
        Me.MoveBackButton = New System.Windows.Forms.Button()
        Me.TaskNameLbl = New System.Windows.Forms.Label()
        Me.TaskNameLabel = New System.Windows.Forms.Label()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.TimeStamp = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SummaryLabel = New System.Windows.Forms.Label()
        Me.BodyPanel.SuspendLayout()
        Me.ViewTabControl.SuspendLayout()
        Me.SummaryTabPage.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.SummaryGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailsTabPage.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.DetailsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ErrorsTabPage.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ErrorGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuToolStrip.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.ViewTabControl)
        Me.BodyPanel.Controls.Add(Me.MenuToolStrip)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Location = New System.Drawing.Point(0, 32)
        Me.BodyPanel.Name = ResourceStrings.μ()
        Me.BodyPanel.Padding = New System.Windows.Forms.Padding(10, 3, 10, 4)
        Me.BodyPanel.Size = New System.Drawing.Size(742, 511)
        Me.BodyPanel.TabIndex = 1
        '
        'ViewTabControl
        '
        Me.ViewTabControl.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.ViewTabControl.Controls.Add(Me.SummaryTabPage)
        Me.ViewTabControl.Controls.Add(Me.DetailsTabPage)
        Me.ViewTabControl.Controls.Add(Me.ErrorsTabPage)
        Me.ViewTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewTabControl.ImageList = Me.ButtonImageList
        Me.ViewTabControl.ItemSize = New System.Drawing.Size(0, 1)
        Me.ViewTabControl.Location = New System.Drawing.Point(10, 28)
        Me.ViewTabControl.Margin = New System.Windows.Forms.Padding(0)
        Me.ViewTabControl.Name = ResourceStrings.eig()
        Me.ViewTabControl.SelectedIndex = 0
        Me.ViewTabControl.Size = New System.Drawing.Size(722, 479)
        Me.ViewTabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.ViewTabControl.TabIndex = 69
        '
        'SummaryTabPage
        '
        Me.SummaryTabPage.Controls.Add(Me.Panel3)
        Me.SummaryTabPage.Location = New System.Drawing.Point(4, 5)
        Me.SummaryTabPage.Name = ResourceStrings.eih()
        Me.SummaryTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SummaryTabPage.Size = New System.Drawing.Size(714, 470)
        Me.SummaryTabPage.TabIndex = 0
        Me.SummaryTabPage.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.SummaryGridView)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = ResourceStrings.eii()
        Me.Panel3.Size = New System.Drawing.Size(708, 464)
        Me.Panel3.TabIndex = 29
        '
        'SummaryGridView
        '
        Me.SummaryGridView.AllowUserToAddRows = False
        Me.SummaryGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SummaryGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.SummaryGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.SummaryGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SummaryGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.SummaryGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SummaryGridView.DefaultCellStyle = DataGridViewCellStyle3
        Me.SummaryGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SummaryGridView.GridColor = System.Drawing.SystemColors.Control
        Me.SummaryGridView.Location = New System.Drawing.Point(0, 0)
        Me.SummaryGridView.MultiSelect = False
        Me.SummaryGridView.Name = ResourceStrings.eij()
        Me.SummaryGridView.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SummaryGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.SummaryGridView.RowHeadersVisible = False
        Me.SummaryGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SummaryGridView.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.SummaryGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SummaryGridView.Size = New System.Drawing.Size(708, 464)
        Me.SummaryGridView.TabIndex = 27
        '
        'DetailsTabPage
        '
        Me.DetailsTabPage.BackColor = System.Drawing.SystemColors.Control
        Me.DetailsTabPage.Controls.Add(Me.Panel4)
        Me.DetailsTabPage.Location = New System.Drawing.Point(4, 5)
        Me.DetailsTabPage.Name = ResourceStrings.eik()
        Me.DetailsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DetailsTabPage.Size = New System.Drawing.Size(714, 470)
        Me.DetailsTabPage.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.DetailsGridView)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = ResourceStrings.eil()
        Me.Panel4.Size = New System.Drawing.Size(708, 464)
        Me.Panel4.TabIndex = 29
        '
        'DetailsGridView
        '
        Me.DetailsGridView.AllowUserToAddRows = False
        Me.DetailsGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DetailsGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DetailsGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DetailsGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetailsGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DetailsGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetailsGridView.DefaultCellStyle = DataGridViewCellStyle8
        Me.DetailsGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsGridView.GridColor = System.Drawing.SystemColors.Control
        Me.DetailsGridView.Location = New System.Drawing.Point(0, 0)
        Me.DetailsGridView.MultiSelect = False
        Me.DetailsGridView.Name = ResourceStrings.eim()
        Me.DetailsGridView.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetailsGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DetailsGridView.RowHeadersVisible = False
        Me.DetailsGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DetailsGridView.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.DetailsGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DetailsGridView.Size = New System.Drawing.Size(708, 464)
        Me.DetailsGridView.StandardTab = True
        Me.DetailsGridView.TabIndex = 27
        '
        'ErrorsTabPage
        '
        Me.ErrorsTabPage.Controls.Add(Me.Panel2)
        Me.ErrorsTabPage.Location = New System.Drawing.Point(4, 5)
        Me.ErrorsTabPage.Name = ResourceStrings.ein()
        Me.ErrorsTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ErrorsTabPage.Size = New System.Drawing.Size(714, 470)
        Me.ErrorsTabPage.TabIndex = 2
        Me.ErrorsTabPage.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ErrorGridView)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = ResourceStrings.eio()
        Me.Panel2.Size = New System.Drawing.Size(708, 464)
        Me.Panel2.TabIndex = 28
        '
        'ErrorGridView
        '
        Me.ErrorGridView.AllowUserToAddRows = False
        Me.ErrorGridView.AllowUserToDeleteRows = False
        Me.ErrorGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        Me.ErrorGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ErrorGridView.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.ErrorGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ErrorGridView.DefaultCellStyle = DataGridViewCellStyle12
        Me.ErrorGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ErrorGridView.GridColor = System.Drawing.SystemColors.Control
        Me.ErrorGridView.Location = New System.Drawing.Point(0, 0)
        Me.ErrorGridView.MultiSelect = False
        Me.ErrorGridView.Name = ResourceStrings.eip()
        Me.ErrorGridView.ReadOnly = True
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ErrorGridView.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.ErrorGridView.RowHeadersVisible = False
        Me.ErrorGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ErrorGridView.RowsDefaultCellStyle = DataGridViewCellStyle14
        Me.ErrorGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ErrorGridView.Size = New System.Drawing.Size(708, 464)
        Me.ErrorGridView.TabIndex = 21
        '
        'ButtonImageList
        '
        Me.ButtonImageList.ImageStream = CType(resources.GetObject(ResourceStrings.π()), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImageList.TransparentColor = System.Drawing.Color.White
        Me.ButtonImageList.Images.SetKeyName(0, ResourceStrings.ρ())
        Me.ButtonImageList.Images.SetKeyName(1, ResourceStrings.ς())
        Me.ButtonImageList.Images.SetKeyName(2, ResourceStrings.eiq())
        Me.ButtonImageList.Images.SetKeyName(3, ResourceStrings.eir())
        Me.ButtonImageList.Images.SetKeyName(4, ResourceStrings.eis())
        Me.ButtonImageList.Images.SetKeyName(5, ResourceStrings.eit())
        Me.ButtonImageList.Images.SetKeyName(6, ResourceStrings.eiu())
        '
        'MenuToolStrip
        '
        Me.MenuToolStrip.BackColor = System.Drawing.Color.SteelBlue
        Me.MenuToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MenuToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SummaryToolStripButton, Me.DetailsToolStripButton, Me.ErrorsToolStripButton, Me.StatusLabel})
        Me.MenuToolStrip.Location = New System.Drawing.Point(10, 3)
        Me.MenuToolStrip.Margin = New System.Windows.Forms.Padding(3)
        Me.MenuToolStrip.Name = ResourceStrings.eiv()
        Me.MenuToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuToolStrip.ShowItemToolTips = False
        Me.MenuToolStrip.Size = New System.Drawing.Size(722, 25)
        Me.MenuToolStrip.TabIndex = 68
        '
        'SummaryToolStripButton
        '
        Me.SummaryToolStripButton.BackColor = System.Drawing.Color.SteelBlue
        Me.SummaryToolStripButton.Checked = True
        Me.SummaryToolStripButton.CheckOnClick = True
        Me.SummaryToolStripButton.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SummaryToolStripButton.ForeColor = System.Drawing.Color.White
        Me.SummaryToolStripButton.Image = My.Resources.new_icon1
        Me.SummaryToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SummaryToolStripButton.Margin = New System.Windows.Forms.Padding(7, 1, 0, 2)
        Me.SummaryToolStripButton.Name = ResourceStrings.eiw()
        Me.SummaryToolStripButton.Size = New System.Drawing.Size(78, 22)
        Me.SummaryToolStripButton.Text = ResourceStrings.eix()
        '
        'DetailsToolStripButton
        '
        Me.DetailsToolStripButton.BackColor = System.Drawing.Color.SteelBlue
        Me.DetailsToolStripButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.DetailsToolStripButton.CheckOnClick = True
        Me.DetailsToolStripButton.ForeColor = System.Drawing.Color.White
        Me.DetailsToolStripButton.Image = My.Resources.properties_doc_32
        Me.DetailsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DetailsToolStripButton.Name = ResourceStrings.eiy()
        Me.DetailsToolStripButton.Size = New System.Drawing.Size(91, 22)
        Me.DetailsToolStripButton.Text = ResourceStrings.eiz()
        '
        'ErrorsToolStripButton
        '
        Me.ErrorsToolStripButton.BackColor = System.Drawing.Color.SteelBlue
        Me.ErrorsToolStripButton.CheckOnClick = True
        Me.ErrorsToolStripButton.ForeColor = System.Drawing.Color.White
        Me.ErrorsToolStripButton.Image = My.Resources.delete_x_16_h
        Me.ErrorsToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ErrorsToolStripButton.Name = ResourceStrings.eja()
        Me.ErrorsToolStripButton.Size = New System.Drawing.Size(57, 22)
        Me.ErrorsToolStripButton.Text = ResourceStrings.ejb()
        '
        'StatusLabel
        '
        Me.StatusLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.StatusLabel.ForeColor = System.Drawing.Color.White
        Me.StatusLabel.Name = ResourceStrings.χ()
        Me.StatusLabel.Size = New System.Drawing.Size(73, 22)
        Me.StatusLabel.Text = ResourceStrings.ejc()
        '
        'ErrorsLabel
        '
        Me.ErrorsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ErrorsLabel.BackColor = System.Drawing.Color.DarkOrange
        Me.ErrorsLabel.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!, System.Drawing.FontStyle.Bold)
        Me.ErrorsLabel.ForeColor = System.Drawing.Color.White
        Me.ErrorsLabel.Location = New System.Drawing.Point(60, 552)
        Me.ErrorsLabel.Name = ResourceStrings.ejd()
        Me.ErrorsLabel.Size = New System.Drawing.Size(295, 20)
        Me.ErrorsLabel.TabIndex = 69
        Me.ErrorsLabel.Text = ResourceStrings.ehp()
        Me.ErrorsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ErrorsLabel.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(662, 552)
        Me.cmdCancel.Name = ResourceStrings.dow()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = ResourceStrings.φ()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(240, 8)
        Me.Label1.Name = ResourceStrings.dpm()
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = ResourceStrings.eje()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.MoveNextButton)
        Me.Panel1.Controls.Add(Me.MoveBackButton)
        Me.Panel1.Controls.Add(Me.TaskNameLbl)
        Me.Panel1.Controls.Add(Me.TaskNameLabel)
        Me.Panel1.Controls.Add(Me.BackButton)
        Me.Panel1.Controls.Add(Me.NextButton)
        Me.Panel1.Controls.Add(Me.TimeStamp)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = ResourceStrings.м()
        Me.Panel1.Size = New System.Drawing.Size(742, 32)
        Me.Panel1.TabIndex = 3
        '
        'MoveNextButton
        '
        Me.MoveNextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoveNextButton.Enabled = False
        Me.MoveNextButton.Image = My.Resources.A1
        Me.MoveNextButton.Location = New System.Drawing.Point(673, 6)
        Me.MoveNextButton.Name = ResourceStrings.ejf()
        Me.MoveNextButton.Size = New System.Drawing.Size(24, 24)
        Me.MoveNextButton.TabIndex = 13
        Me.MoveNextButton.UseVisualStyleBackColor = True
        '
        'MoveBackButton
        '
        Me.MoveBackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MoveBackButton.Enabled = False
        Me.MoveBackButton.Image = My.Resources.A2
        Me.MoveBackButton.Location = New System.Drawing.Point(643, 6)
        Me.MoveBackButton.Name = ResourceStrings.ejg()
        Me.MoveBackButton.Size = New System.Drawing.Size(24, 24)
        Me.MoveBackButton.TabIndex = 12
        Me.MoveBackButton.UseVisualStyleBackColor = True
        '
        'TaskNameLbl
        '
        Me.TaskNameLbl.AutoEllipsis = True
        Me.TaskNameLbl.Location = New System.Drawing.Point(73, 8)
        Me.TaskNameLbl.Name = ResourceStrings.ejh()
        Me.TaskNameLbl.Size = New System.Drawing.Size(161, 13)
        Me.TaskNameLbl.TabIndex = 11
        Me.TaskNameLbl.Text = ResourceStrings.eji()
        '
        'TaskNameLabel
        '
        Me.TaskNameLabel.AutoSize = True
        Me.TaskNameLabel.Location = New System.Drawing.Point(10, 8)
        Me.TaskNameLabel.Name = ResourceStrings.ejj()
        Me.TaskNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.TaskNameLabel.TabIndex = 10
        Me.TaskNameLabel.Text = ResourceStrings.ejk()
        '
        'BackButton
        '
        Me.BackButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BackButton.ImageIndex = 1
        Me.BackButton.ImageList = Me.ButtonImageList
        Me.BackButton.Location = New System.Drawing.Point(616, 6)
        Me.BackButton.Name = ResourceStrings.σ()
        Me.BackButton.Size = New System.Drawing.Size(24, 24)
        Me.BackButton.TabIndex = 8
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NextButton.ImageIndex = 0
        Me.NextButton.ImageList = Me.ButtonImageList
        Me.NextButton.Location = New System.Drawing.Point(700, 6)
        Me.NextButton.Name = ResourceStrings.ξ()
        Me.NextButton.Size = New System.Drawing.Size(24, 24)
        Me.NextButton.TabIndex = 9
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'TimeStamp
        '
        Me.TimeStamp.AutoSize = True
        Me.TimeStamp.Location = New System.Drawing.Point(310, 8)
        Me.TimeStamp.Name = ResourceStrings.ejl()
        Me.TimeStamp.Size = New System.Drawing.Size(118, 13)
        Me.TimeStamp.TabIndex = 7
        Me.TimeStamp.Text = ResourceStrings.ejm()
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.BackColor = System.Drawing.Color.DarkOrange
        Me.Label3.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(9, 552)
        Me.Label3.Name = ResourceStrings.dpo()
        Me.Label3.Size = New System.Drawing.Size(51, 20)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = ResourceStrings.ejn()
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Visible = False
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.BackColor = System.Drawing.Color.DarkOrange
        Me.lblTotal.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTotal.ForeColor = System.Drawing.Color.White
        Me.lblTotal.Location = New System.Drawing.Point(60, 552)
        Me.lblTotal.Name = ResourceStrings.ejo()
        Me.lblTotal.Size = New System.Drawing.Size(295, 20)
        Me.lblTotal.TabIndex = 67
        Me.lblTotal.Text = ResourceStrings.ehp()
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTotal.Visible = False
        '
        'SummaryLabel
        '
        Me.SummaryLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SummaryLabel.BackColor = System.Drawing.Color.DarkOrange
        Me.SummaryLabel.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!, System.Drawing.FontStyle.Bold)
        Me.SummaryLabel.ForeColor = System.Drawing.Color.White
        Me.SummaryLabel.Location = New System.Drawing.Point(60, 552)
        Me.SummaryLabel.Name = ResourceStrings.ejp()
        Me.SummaryLabel.Size = New System.Drawing.Size(295, 20)
        Me.SummaryLabel.TabIndex = 68
        Me.SummaryLabel.Text = ResourceStrings.ehp()
        Me.SummaryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SummaryLabel.Visible = False
        '
        'ImportResultsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(742, 578)
        Me.Controls.Add(Me.ErrorsLabel)
        Me.Controls.Add(Me.SummaryLabel)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Font = New System.Drawing.Font(ResourceStrings.Έ(), 8.25!)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(758, 611)
        Me.Name = ResourceStrings.ejq()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.ejr()
        Me.BodyPanel.ResumeLayout(False)
        Me.BodyPanel.PerformLayout()
        Me.ViewTabControl.ResumeLayout(False)
        Me.SummaryTabPage.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.SummaryGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailsTabPage.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.DetailsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ErrorsTabPage.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.ErrorGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuToolStrip.ResumeLayout(False)
        Me.MenuToolStrip.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TimeStamp As System.Windows.Forms.Label
    Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents TaskNameLbl As System.Windows.Forms.Label
    Friend WithEvents TaskNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents MoveNextButton As System.Windows.Forms.Button
    Friend WithEvents MoveBackButton As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SummaryToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DetailsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ErrorsToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewTabControl As System.Windows.Forms.TabControl
    Friend WithEvents SummaryTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DetailsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ErrorsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ErrorGridView As System.Windows.Forms.DataGridView
    Friend WithEvents SummaryGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DetailsGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ErrorsLabel As System.Windows.Forms.Label
    Friend WithEvents SummaryLabel As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
End Namespace
