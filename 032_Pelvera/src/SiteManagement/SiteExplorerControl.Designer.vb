Namespace SiteManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteExplorerControl
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiteExplorerControl))
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.TreePanel = New System.Windows.Forms.Panel()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.TreeTabPage = New System.Windows.Forms.TabPage()
        Me.TreeTabContentPanel = New System.Windows.Forms.Panel()
        Me.TreeContentPanel = New System.Windows.Forms.Panel()
        Me.ExplorerTreeView = New System.Windows.Forms.TreeView()
        Me.TreeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.SourceCancelLink = New System.Windows.Forms.LinkLabel()
        Me.SourcePictureBox = New System.Windows.Forms.PictureBox()
        Me.TreeStatusPanel = New System.Windows.Forms.Panel()
        Me.TreeCancelLink = New System.Windows.Forms.LinkLabel()
        Me.TreeStatusLabel = New System.Windows.Forms.Label()
        Me.TreeProgressBar = New System.Windows.Forms.ProgressBar()
        Me.ListTabPage = New System.Windows.Forms.TabPage()
        Me.ListContentPanel = New System.Windows.Forms.Panel()
        Me.ListPanel = New System.Windows.Forms.Panel()
        Me.ListViewPanel = New System.Windows.Forms.Panel()
        Me.ItemListView = New App.Lists.FilterListView()
        Me.ListStatusPanel = New System.Windows.Forms.Panel()
        Me.ListCancelLink = New System.Windows.Forms.LinkLabel()
        Me.ListStatusLabel = New System.Windows.Forms.Label()
        Me.ListProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SearchPanel = New System.Windows.Forms.Panel()
        Me.ItemsLabel = New System.Windows.Forms.Label()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.SearchTextBox = New System.Windows.Forms.TextBox()
        Me.PathPanel = New System.Windows.Forms.Panel()
        Me.PathGroupBox = New System.Windows.Forms.GroupBox()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.PathTextBox = New System.Windows.Forms.TextBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.InfoToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainPanel.SuspendLayout()
        Me.TreePanel.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.TreeTabPage.SuspendLayout()
        Me.TreeTabContentPanel.SuspendLayout()
        Me.TreeContentPanel.SuspendLayout()
        Me.InfoPanel.SuspendLayout()
        CType(Me.SourcePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TreeStatusPanel.SuspendLayout()
        Me.ListTabPage.SuspendLayout()
        Me.ListContentPanel.SuspendLayout()
        Me.ListPanel.SuspendLayout()
        Me.ListViewPanel.SuspendLayout()
        Me.ListStatusPanel.SuspendLayout()
        Me.SearchPanel.SuspendLayout()
        Me.PathPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.TreePanel)
        Me.MainPanel.Controls.Add(Me.PathPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "Panel1"
        Me.MainPanel.Size = New System.Drawing.Size(423, 396)
        Me.MainPanel.TabIndex = 0
        '
        'TreePanel
        '
        Me.TreePanel.Controls.Add(Me.MainTabControl)
        Me.TreePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreePanel.Location = New System.Drawing.Point(0, 46)
        Me.TreePanel.Name = "Panel4"
        Me.TreePanel.Size = New System.Drawing.Size(423, 350)
        Me.TreePanel.TabIndex = 4
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.TreeTabPage)
        Me.MainTabControl.Controls.Add(Me.ListTabPage)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(0, 0)
        Me.MainTabControl.Name = "TabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(423, 350)
        Me.MainTabControl.TabIndex = 2
        '
        'TreeTabPage
        '
        Me.TreeTabPage.Controls.Add(Me.TreeTabContentPanel)
        Me.TreeTabPage.Controls.Add(Me.TreeStatusPanel)
        Me.TreeTabPage.Location = New System.Drawing.Point(4, 22)
        Me.TreeTabPage.Name = "TabPage1"
        Me.TreeTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.TreeTabPage.Size = New System.Drawing.Size(415, 324)
        Me.TreeTabPage.TabIndex = 0
        Me.TreeTabPage.Text = "Explorer"
        Me.TreeTabPage.UseVisualStyleBackColor = True
        '
        'TreeTabContentPanel
        '
        Me.TreeTabContentPanel.Controls.Add(Me.TreeContentPanel)
        Me.TreeTabContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeTabContentPanel.Location = New System.Drawing.Point(3, 3)
        Me.TreeTabContentPanel.Name = "Panel10"
        Me.TreeTabContentPanel.Size = New System.Drawing.Size(409, 288)
        Me.TreeTabContentPanel.TabIndex = 5
        '
        'TreeContentPanel
        '
        Me.TreeContentPanel.Controls.Add(Me.ExplorerTreeView)
        Me.TreeContentPanel.Controls.Add(Me.InfoPanel)
        Me.TreeContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.TreeContentPanel.Name = "Panel3"
        Me.TreeContentPanel.Size = New System.Drawing.Size(409, 288)
        Me.TreeContentPanel.TabIndex = 2
        '
        'ExplorerTreeView
        '
        Me.ExplorerTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExplorerTreeView.HideSelection = False
        Me.ExplorerTreeView.ImageIndex = 0
        Me.ExplorerTreeView.ImageList = Me.TreeImageList
        Me.ExplorerTreeView.Location = New System.Drawing.Point(0, 0)
        Me.ExplorerTreeView.Name = "ExplorerTreeView"
        Me.ExplorerTreeView.SelectedImageIndex = 0
        Me.ExplorerTreeView.Size = New System.Drawing.Size(409, 288)
        Me.ExplorerTreeView.TabIndex = 0
        '
        'TreeImageList
        '
        Me.TreeImageList.ImageStream = CType(resources.GetObject("SPTreeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImageList.Images.SetKeyName(0, "")
        Me.TreeImageList.Images.SetKeyName(1, "")
        Me.TreeImageList.Images.SetKeyName(2, "")
        Me.TreeImageList.Images.SetKeyName(3, "")
        Me.TreeImageList.Images.SetKeyName(4, "")
        Me.TreeImageList.Images.SetKeyName(5, "")
        Me.TreeImageList.Images.SetKeyName(6, "")
        Me.TreeImageList.Images.SetKeyName(7, "")
        Me.TreeImageList.Images.SetKeyName(8, "")
        Me.TreeImageList.Images.SetKeyName(9, "")
        Me.TreeImageList.Images.SetKeyName(10, "")
        Me.TreeImageList.Images.SetKeyName(11, "")
        Me.TreeImageList.Images.SetKeyName(12, "")
        Me.TreeImageList.Images.SetKeyName(13, "")
        Me.TreeImageList.Images.SetKeyName(14, "")
        Me.TreeImageList.Images.SetKeyName(15, "")
        Me.TreeImageList.Images.SetKeyName(16, "")
        Me.TreeImageList.Images.SetKeyName(17, "")
        Me.TreeImageList.Images.SetKeyName(18, "")
        Me.TreeImageList.Images.SetKeyName(19, "")
        Me.TreeImageList.Images.SetKeyName(20, "")
        Me.TreeImageList.Images.SetKeyName(21, "")
        Me.TreeImageList.Images.SetKeyName(22, "")
        Me.TreeImageList.Images.SetKeyName(23, "")
        Me.TreeImageList.Images.SetKeyName(24, "")
        Me.TreeImageList.Images.SetKeyName(25, "")
        Me.TreeImageList.Images.SetKeyName(26, "")
        Me.TreeImageList.Images.SetKeyName(27, "")
        Me.TreeImageList.Images.SetKeyName(28, "")
        Me.TreeImageList.Images.SetKeyName(29, "")
        Me.TreeImageList.Images.SetKeyName(30, "")
        Me.TreeImageList.Images.SetKeyName(31, "")
        Me.TreeImageList.Images.SetKeyName(32, "")
        Me.TreeImageList.Images.SetKeyName(33, "")
        Me.TreeImageList.Images.SetKeyName(34, "imgCheckBoxIcon_StateImageSelected.png")
        Me.TreeImageList.Images.SetKeyName(35, "imgCheckBoxIcon_StateImageSelected.png")
        '
        'InfoPanel
        '
        Me.InfoPanel.BackColor = System.Drawing.Color.White
        Me.InfoPanel.Controls.Add(Me.SourceCancelLink)
        Me.InfoPanel.Controls.Add(Me.SourcePictureBox)
        Me.InfoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InfoPanel.Location = New System.Drawing.Point(0, 0)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(409, 288)
        Me.InfoPanel.TabIndex = 1
        '
        'SourceCancelLink
        '
        Me.SourceCancelLink.AutoSize = True
        Me.SourceCancelLink.Location = New System.Drawing.Point(230, 230)
        Me.SourceCancelLink.Name = "SourceCancelLinkLabel"
        Me.SourceCancelLink.Size = New System.Drawing.Size(40, 13)
        Me.SourceCancelLink.TabIndex = 3
        Me.SourceCancelLink.TabStop = True
        Me.SourceCancelLink.Text = "Cancel"
        '
        'SourcePictureBox
        '
        Me.SourcePictureBox.Image = My.Resources.Resources.spinner
        Me.SourcePictureBox.Location = New System.Drawing.Point(140, 79)
        Me.SourcePictureBox.Name = "SourcePictureBox"
        Me.SourcePictureBox.Size = New System.Drawing.Size(129, 132)
        Me.SourcePictureBox.TabIndex = 2
        Me.SourcePictureBox.TabStop = False
        '
        'TreeStatusPanel
        '
        Me.TreeStatusPanel.Controls.Add(Me.TreeCancelLink)
        Me.TreeStatusPanel.Controls.Add(Me.TreeStatusLabel)
        Me.TreeStatusPanel.Controls.Add(Me.TreeProgressBar)
        Me.TreeStatusPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TreeStatusPanel.Location = New System.Drawing.Point(3, 291)
        Me.TreeStatusPanel.Name = "StatusPanel"
        Me.TreeStatusPanel.Size = New System.Drawing.Size(409, 30)
        Me.TreeStatusPanel.TabIndex = 4
        '
        'TreeCancelLink
        '
        Me.TreeCancelLink.AutoSize = True
        Me.TreeCancelLink.Location = New System.Drawing.Point(364, 10)
        Me.TreeCancelLink.Name = "CancelButton"
        Me.TreeCancelLink.Size = New System.Drawing.Size(40, 13)
        Me.TreeCancelLink.TabIndex = 4
        Me.TreeCancelLink.TabStop = True
        Me.TreeCancelLink.Text = "Cancel"
        '
        'TreeStatusLabel
        '
        Me.TreeStatusLabel.AutoSize = True
        Me.TreeStatusLabel.Location = New System.Drawing.Point(3, 10)
        Me.TreeStatusLabel.Name = "StatusLabel"
        Me.TreeStatusLabel.Size = New System.Drawing.Size(54, 13)
        Me.TreeStatusLabel.TabIndex = 2
        Me.TreeStatusLabel.Text = "Loading..."
        '
        'TreeProgressBar
        '
        Me.TreeProgressBar.Location = New System.Drawing.Point(205, 10)
        Me.TreeProgressBar.Maximum = 0
        Me.TreeProgressBar.Name = "ProgressBar"
        Me.TreeProgressBar.Size = New System.Drawing.Size(155, 15)
        Me.TreeProgressBar.Step = 1
        Me.TreeProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.TreeProgressBar.TabIndex = 0
        '
        'ListTabPage
        '
        Me.ListTabPage.Controls.Add(Me.ListContentPanel)
        Me.ListTabPage.Location = New System.Drawing.Point(4, 22)
        Me.ListTabPage.Name = "TabPage2"
        Me.ListTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ListTabPage.Size = New System.Drawing.Size(415, 324)
        Me.ListTabPage.TabIndex = 1
        Me.ListTabPage.Text = "Files"
        Me.ListTabPage.UseVisualStyleBackColor = True
        '
        'ListContentPanel
        '
        Me.ListContentPanel.Controls.Add(Me.ListPanel)
        Me.ListContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListContentPanel.Location = New System.Drawing.Point(3, 3)
        Me.ListContentPanel.Name = "Panel9"
        Me.ListContentPanel.Size = New System.Drawing.Size(409, 318)
        Me.ListContentPanel.TabIndex = 2
        '
        'ListPanel
        '
        Me.ListPanel.Controls.Add(Me.ListViewPanel)
        Me.ListPanel.Controls.Add(Me.ListStatusPanel)
        Me.ListPanel.Controls.Add(Me.SearchPanel)
        Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListPanel.Location = New System.Drawing.Point(0, 0)
        Me.ListPanel.Name = "Panel5"
        Me.ListPanel.Size = New System.Drawing.Size(409, 318)
        Me.ListPanel.TabIndex = 0
        '
        'ListViewPanel
        '
        Me.ListViewPanel.Controls.Add(Me.ItemListView)
        Me.ListViewPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewPanel.Location = New System.Drawing.Point(0, 34)
        Me.ListViewPanel.Name = "Panel6"
        Me.ListViewPanel.Size = New System.Drawing.Size(409, 254)
        Me.ListViewPanel.TabIndex = 5
        '
        'ItemListView
        '
        Me.ItemListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemListView.FilterMode = -1
        Me.ItemListView.FilterText = ""
        Me.ItemListView.HideSelection = False
        Me.ItemListView.Location = New System.Drawing.Point(0, 0)
        Me.ItemListView.Name = "SpListView"
        Me.ItemListView.ShowFolders = True
        Me.ItemListView.Size = New System.Drawing.Size(409, 254)
        Me.ItemListView.SmallImageList = Me.TreeImageList
        Me.ItemListView.TabIndex = 0
        Me.ItemListView.UseCompatibleStateImageBehavior = False
        Me.ItemListView.View = System.Windows.Forms.View.Details
        '
        'ListStatusPanel
        '
        Me.ListStatusPanel.Controls.Add(Me.ListCancelLink)
        Me.ListStatusPanel.Controls.Add(Me.ListStatusLabel)
        Me.ListStatusPanel.Controls.Add(Me.ListProgressBar)
        Me.ListStatusPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ListStatusPanel.Location = New System.Drawing.Point(0, 288)
        Me.ListStatusPanel.Name = "IStatusPanel"
        Me.ListStatusPanel.Size = New System.Drawing.Size(409, 30)
        Me.ListStatusPanel.TabIndex = 4
        '
        'ListCancelLink
        '
        Me.ListCancelLink.AutoSize = True
        Me.ListCancelLink.Location = New System.Drawing.Point(363, 10)
        Me.ListCancelLink.Name = "ICancelButton"
        Me.ListCancelLink.Size = New System.Drawing.Size(40, 13)
        Me.ListCancelLink.TabIndex = 4
        Me.ListCancelLink.TabStop = True
        Me.ListCancelLink.Text = "Cancel"
        '
        'ListStatusLabel
        '
        Me.ListStatusLabel.AutoSize = True
        Me.ListStatusLabel.Location = New System.Drawing.Point(3, 10)
        Me.ListStatusLabel.Name = "IStatusLabel"
        Me.ListStatusLabel.Size = New System.Drawing.Size(54, 13)
        Me.ListStatusLabel.TabIndex = 2
        Me.ListStatusLabel.Text = "Loading..."
        '
        'ListProgressBar
        '
        Me.ListProgressBar.Location = New System.Drawing.Point(199, 10)
        Me.ListProgressBar.Name = "IProgressBar"
        Me.ListProgressBar.Size = New System.Drawing.Size(155, 15)
        Me.ListProgressBar.Step = 0
        Me.ListProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ListProgressBar.TabIndex = 1
        '
        'SearchPanel
        '
        Me.SearchPanel.Controls.Add(Me.ItemsLabel)
        Me.SearchPanel.Controls.Add(Me.SearchButton)
        Me.SearchPanel.Controls.Add(Me.SearchTextBox)
        Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SearchPanel.Location = New System.Drawing.Point(0, 0)
        Me.SearchPanel.Name = "Panel7"
        Me.SearchPanel.Size = New System.Drawing.Size(409, 34)
        Me.SearchPanel.TabIndex = 2
        '
        'ItemsLabel
        '
        Me.ItemsLabel.AutoSize = True
        Me.ItemsLabel.Location = New System.Drawing.Point(156, 10)
        Me.ItemsLabel.Name = "ItemsLabel"
        Me.ItemsLabel.Size = New System.Drawing.Size(0, 13)
        Me.ItemsLabel.TabIndex = 79
        Me.ItemsLabel.Visible = False
        '
        'SearchButton
        '
        Me.SearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchButton.Enabled = False
        Me.SearchButton.Image = CType(resources.GetObject("IRefreshButton.Image"), System.Drawing.Image)
        Me.SearchButton.Location = New System.Drawing.Point(375, 4)
        Me.SearchButton.Name = "IRefreshButton"
        Me.SearchButton.Size = New System.Drawing.Size(28, 25)
        Me.SearchButton.TabIndex = 78
        Me.SearchButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'SearchTextBox
        '
        Me.SearchTextBox.Location = New System.Drawing.Point(3, 7)
        Me.SearchTextBox.Name = "SearchTextBox"
        Me.SearchTextBox.Size = New System.Drawing.Size(147, 20)
        Me.SearchTextBox.TabIndex = 1
        '
        'PathPanel
        '
        Me.PathPanel.Controls.Add(Me.PathGroupBox)
        Me.PathPanel.Controls.Add(Me.RefreshButton)
        Me.PathPanel.Controls.Add(Me.PathTextBox)
        Me.PathPanel.Controls.Add(Me.TitleLabel)
        Me.PathPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PathPanel.Location = New System.Drawing.Point(0, 0)
        Me.PathPanel.Name = "Panel2"
        Me.PathPanel.Size = New System.Drawing.Size(423, 46)
        Me.PathPanel.TabIndex = 2
        '
        'PathGroupBox
        '
        Me.PathGroupBox.Location = New System.Drawing.Point(3, 35)
        Me.PathGroupBox.Name = "GroupBox1"
        Me.PathGroupBox.Size = New System.Drawing.Size(600, 2)
        Me.PathGroupBox.TabIndex = 77
        Me.PathGroupBox.TabStop = False
        '
        'RefreshButton
        '
        Me.RefreshButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefreshButton.Image = CType(resources.GetObject("RefreshButton.Image"), System.Drawing.Image)
        Me.RefreshButton.Location = New System.Drawing.Point(392, 4)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(27, 23)
        Me.RefreshButton.TabIndex = 76
        Me.RefreshButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'PathTextBox
        '
        Me.PathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PathTextBox.Location = New System.Drawing.Point(58, 5)
        Me.PathTextBox.Name = "PathTextBox"
        Me.PathTextBox.Size = New System.Drawing.Size(329, 20)
        Me.PathTextBox.TabIndex = 3
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(3, 8)
        Me.TitleLabel.Name = "TitleLabel"
        Me.TitleLabel.Size = New System.Drawing.Size(49, 13)
        Me.TitleLabel.TabIndex = 2
        Me.TitleLabel.Text = "Source:"
        '
        'SiteExplorerControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.Name = "SiteExplorerControl"
        Me.Size = New System.Drawing.Size(423, 396)
        Me.MainPanel.ResumeLayout(False)
        Me.TreePanel.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.TreeTabPage.ResumeLayout(False)
        Me.TreeTabContentPanel.ResumeLayout(False)
        Me.TreeContentPanel.ResumeLayout(False)
        Me.InfoPanel.ResumeLayout(False)
        Me.InfoPanel.PerformLayout()
        CType(Me.SourcePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TreeStatusPanel.ResumeLayout(False)
        Me.TreeStatusPanel.PerformLayout()
        Me.ListTabPage.ResumeLayout(False)
        Me.ListContentPanel.ResumeLayout(False)
        Me.ListPanel.ResumeLayout(False)
        Me.ListViewPanel.ResumeLayout(False)
        Me.ListStatusPanel.ResumeLayout(False)
        Me.ListStatusPanel.PerformLayout()
        Me.SearchPanel.ResumeLayout(False)
        Me.SearchPanel.PerformLayout()
        Me.PathPanel.ResumeLayout(False)
        Me.PathPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceCancelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents SourcePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ExplorerTreeView As System.Windows.Forms.TreeView
    Friend WithEvents TreePanel As System.Windows.Forms.Panel
    Friend WithEvents PathPanel As System.Windows.Forms.Panel
    Friend WithEvents PathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TreeTabPage As System.Windows.Forms.TabPage
    Friend WithEvents ListTabPage As System.Windows.Forms.TabPage
    Friend WithEvents TreeContentPanel As System.Windows.Forms.Panel
    Friend WithEvents PathGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents SearchPanel As System.Windows.Forms.Panel
    Friend WithEvents SearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents ItemsLabel As System.Windows.Forms.Label
    Friend WithEvents InfoToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ItemListView As App.Lists.FilterListView
    Friend WithEvents TreeImageList As System.Windows.Forms.ImageList
    Friend WithEvents ListContentPanel As System.Windows.Forms.Panel
    Friend WithEvents ListStatusPanel As System.Windows.Forms.Panel
    Friend WithEvents ListCancelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ListStatusLabel As System.Windows.Forms.Label
    Friend WithEvents ListProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TreeTabContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TreeStatusPanel As System.Windows.Forms.Panel
    Friend WithEvents TreeCancelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents TreeStatusLabel As System.Windows.Forms.Label
    Friend WithEvents TreeProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ListViewPanel As System.Windows.Forms.Panel
End Class
End Namespace
