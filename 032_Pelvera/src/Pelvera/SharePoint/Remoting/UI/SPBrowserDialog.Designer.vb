Namespace Pelvera.SharePoint.Remoting.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SPBrowserDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents lblBanner As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents optShowByName As System.Windows.Forms.RadioButton
    Friend WithEvents optShowByTitle As System.Windows.Forms.RadioButton
    Friend WithEvents ExplorerView As Pelvera.SharePoint.Remoting.UI.SPTreeView
    Friend WithEvents lblShowSitesBy As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SPBrowserDialog))
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.lblBanner = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ExplorerView = New Pelvera.SharePoint.Remoting.UI.SPTreeView
        Me.optShowByName = New System.Windows.Forms.RadioButton
        Me.optShowByTitle = New System.Windows.Forms.RadioButton
        Me.lblShowSitesBy = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.lblBanner)
        Me.BannerPanel.Controls.Add(Me.GroupBox1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(296, 48)
        Me.BannerPanel.TabIndex = 0
        '
        'lblBanner
        '
        Me.lblBanner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblBanner.BackColor = System.Drawing.SystemColors.Control
        Me.lblBanner.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBanner.Location = New System.Drawing.Point(5, 4)
        Me.lblBanner.Name = "lblBanner"
        Me.lblBanner.Size = New System.Drawing.Size(286, 40)
        Me.lblBanner.TabIndex = 0
        Me.lblBanner.Text = "Banner"
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(0, 45)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 3)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(129, 314)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(209, 314)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        '
        'ExplorerView
        '
        Me.ExplorerView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ExplorerView.EnumerationLevel = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.File
        Me.ExplorerView.HideSelection = False
        Me.ExplorerView.ImageIndex = 0
        Me.ExplorerView.Location = New System.Drawing.Point(4, 72)
        Me.ExplorerView.Name = "ExplorerView"
        Me.ExplorerView.RequestManager = Nothing
        Me.ExplorerView.RootUrl = Nothing
        Me.ExplorerView.SelectedImageIndex = 0
        Me.ExplorerView.ShowByTitle = True
        Me.ExplorerView.ShowLines = False
        Me.ExplorerView.Size = New System.Drawing.Size(288, 236)
        Me.ExplorerView.Sorted = True
        Me.ExplorerView.SubView = Nothing
        Me.ExplorerView.TabIndex = 4
        Me.ExplorerView.ViewID = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.ExplorerView.ViewQuery = Nothing
        '
        'optShowByName
        '
        Me.optShowByName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optShowByName.Location = New System.Drawing.Point(188, 52)
        Me.optShowByName.Name = "optShowByName"
        Me.optShowByName.Size = New System.Drawing.Size(56, 16)
        Me.optShowByName.TabIndex = 3
        Me.optShowByName.Text = "&Name"
        '
        'optShowByTitle
        '
        Me.optShowByTitle.Checked = True
        Me.optShowByTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optShowByTitle.Location = New System.Drawing.Point(128, 52)
        Me.optShowByTitle.Name = "optShowByTitle"
        Me.optShowByTitle.Size = New System.Drawing.Size(52, 16)
        Me.optShowByTitle.TabIndex = 2
        Me.optShowByTitle.TabStop = True
        Me.optShowByTitle.Text = "&Title"
        '
        'lblShowSitesBy
        '
        Me.lblShowSitesBy.AutoSize = True
        Me.lblShowSitesBy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShowSitesBy.Location = New System.Drawing.Point(8, 52)
        Me.lblShowSitesBy.Name = "lblShowSitesBy"
        Me.lblShowSitesBy.Size = New System.Drawing.Size(105, 13)
        Me.lblShowSitesBy.TabIndex = 0
        Me.lblShowSitesBy.Text = "Show Sites/Area by:"
        '
        'SPBrowserDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(296, 349)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.lblShowSitesBy)
        Me.Controls.Add(Me.optShowByTitle)
        Me.Controls.Add(Me.optShowByName)
        Me.Controls.Add(Me.ExplorerView)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(304, 376)
        Me.Name = "SPBrowserDialog"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SharePoint Browser Dialog"
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
