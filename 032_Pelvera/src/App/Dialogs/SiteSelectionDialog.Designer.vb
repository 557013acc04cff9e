Namespace App.Dialogs
    Partial Class SiteSelectionDialog
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
        Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Private WithEvents lblBanner As System.Windows.Forms.Label
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
        Friend WithEvents ShowByNameRadio As System.Windows.Forms.RadioButton
        Friend WithEvents ShowByTitleRadio As System.Windows.Forms.RadioButton
        Friend WithEvents Explorer As ExplorerTreeView
        Friend WithEvents ShowSitesByLabel As System.Windows.Forms.Label
        Friend WithEvents BannerPanel As System.Windows.Forms.Panel
        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiteSelectionDialog))
            Me.BannerPanel = New System.Windows.Forms.Panel
            Me.lblBanner = New System.Windows.Forms.Label
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.OkButton = New System.Windows.Forms.Button
            Me.CancelButton = New System.Windows.Forms.Button
            Me.Explorer = New ExplorerTreeView
            Me.ShowByNameRadio = New System.Windows.Forms.RadioButton
            Me.ShowByTitleRadio = New System.Windows.Forms.RadioButton
            Me.ShowSitesByLabel = New System.Windows.Forms.Label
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
            Me.lblBanner.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lblBanner.BackColor = System.Drawing.SystemColors.Control
            Me.lblBanner.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblBanner.Location = New System.Drawing.Point(5, 4)
            Me.lblBanner.Name = "lblBanner"
            Me.lblBanner.Size = New System.Drawing.Size(286, 40)
            Me.lblBanner.TabIndex = 0
            Me.lblBanner.Text = "Select the Sites from the list where the Library would be exported/Imported."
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
            'OkButton
            '
            Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.OkButton.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.OkButton.Location = New System.Drawing.Point(129, 314)
            Me.OkButton.Name = "OKButton"
            Me.OkButton.Size = New System.Drawing.Size(75, 23)
            Me.OkButton.TabIndex = 5
            Me.OkButton.Text = "OK"
            '
            'CancelButton
            '
            Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.CancelButton.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.CancelButton.Location = New System.Drawing.Point(209, 314)
            Me.CancelButton.Name = "CancelButton"
            Me.CancelButton.Size = New System.Drawing.Size(75, 23)
            Me.CancelButton.TabIndex = 6
            Me.CancelButton.Text = "Cancel"
            '
            'Explorer
            '
            Me.Explorer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Explorer.Filter = Pelvera.SharePoint.Remoting.UI.SPTreeNodeType.File
            Me.Explorer.HideSelection = False
            Me.Explorer.ImageIndex = 0
            Me.Explorer.Location = New System.Drawing.Point(4, 72)
            Me.Explorer.Name = "ExplorerView"
            Me.Explorer.Callback = Nothing
            Me.Explorer.SiteUrl = Nothing
            Me.Explorer.SelectedImageIndex = 0
            Me.Explorer.ShowByTitle = True
            Me.Explorer.ShowLines = False
            Me.Explorer.Size = New System.Drawing.Size(288, 236)
            Me.Explorer.Sorted = True
            Me.Explorer.SPTreeNodeContextMenuLookup = Nothing
            Me.Explorer.TabIndex = 4
            Me.Explorer.UpdaterId = New System.Guid("51d39414-4c17-4618-8ccf-2d0f87d89f73")
            Me.Explorer.UpdaterLookup = Nothing
            '
            'ShowByNameRadio
            '
            Me.ShowByNameRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ShowByNameRadio.Location = New System.Drawing.Point(188, 52)
            Me.ShowByNameRadio.Name = "OptShowByName"
            Me.ShowByNameRadio.Size = New System.Drawing.Size(56, 16)
            Me.ShowByNameRadio.TabIndex = 3
            Me.ShowByNameRadio.Text = "Name"
            '
            'ShowByTitleRadio
            '
            Me.ShowByTitleRadio.Checked = True
            Me.ShowByTitleRadio.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ShowByTitleRadio.Location = New System.Drawing.Point(128, 52)
            Me.ShowByTitleRadio.Name = "OptShowByTitle"
            Me.ShowByTitleRadio.Size = New System.Drawing.Size(52, 16)
            Me.ShowByTitleRadio.TabIndex = 2
            Me.ShowByTitleRadio.TabStop = True
            Me.ShowByTitleRadio.Text = "Title"
            '
            'ShowSitesByLabel
            '
            Me.ShowSitesByLabel.AutoSize = True
            Me.ShowSitesByLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.ShowSitesByLabel.Location = New System.Drawing.Point(8, 52)
            Me.ShowSitesByLabel.Name = "Label2"
            Me.ShowSitesByLabel.Size = New System.Drawing.Size(105, 13)
            Me.ShowSitesByLabel.TabIndex = 0
            Me.ShowSitesByLabel.Text = "Show Site names By:"
            '
            'SiteSelectionDialog
            '
            Me.AcceptButton = Me.OkButton
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            MyBase.CancelButton = Me.CancelButton
            Me.ClientSize = New System.Drawing.Size(296, 349)
            Me.Controls.Add(Me.BannerPanel)
            Me.Controls.Add(Me.ShowSitesByLabel)
            Me.Controls.Add(Me.ShowByTitleRadio)
            Me.Controls.Add(Me.ShowByNameRadio)
            Me.Controls.Add(Me.Explorer)
            Me.Controls.Add(Me.CancelButton)
            Me.Controls.Add(Me.OkButton)
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.MinimumSize = New System.Drawing.Size(304, 376)
            Me.Name = "MessageBoxPreferences"
            Me.ShowInTaskbar = False
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Select Options"
            Me.BannerPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

    End Class

End Namespace
