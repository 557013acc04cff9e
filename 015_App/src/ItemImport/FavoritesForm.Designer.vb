Namespace ItemImport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FavoritesForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FavoritesForm))
        Me.FavoritesTreeView = New System.Windows.Forms.TreeView()
        Me.FavoritesNameLabel = New System.Windows.Forms.Label()
        Me.CreateFavoritesLabel = New System.Windows.Forms.Label()
        Me.FavoritesNameTextBox = New System.Windows.Forms.TextBox()
        Me.SelectFavoritesComboBox = New System.Windows.Forms.ComboBox()
        Me.SelectFavoritesContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.FavoritesRadioButton = New System.Windows.Forms.CheckBox()
        Me.AddFavoriteButton = New System.Windows.Forms.Button()
        Me.RemoveAllFavoritesButton = New System.Windows.Forms.Button()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.RemoveFavoriteButton = New System.Windows.Forms.Button()
        Me.DefaultFavoriteButton = New System.Windows.Forms.Button()
        Me.FavoritesToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SelectFavoritesContextMenuStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FavoritesTreeView
        '
        Me.FavoritesTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FavoritesTreeView.HideSelection = False
        Me.FavoritesTreeView.Location = New System.Drawing.Point(10, 155)
        Me.FavoritesTreeView.Name = "FavoritesTreeView"
        Me.FavoritesTreeView.Size = New System.Drawing.Size(371, 216)
        Me.FavoritesTreeView.TabIndex = 9
        '
        'FavoritesNameLabel
        '
        Me.FavoritesNameLabel.AutoSize = True
        Me.FavoritesNameLabel.Location = New System.Drawing.Point(7, 65)
        Me.FavoritesNameLabel.Name = "FavoritesNameLabel"
        Me.FavoritesNameLabel.Size = New System.Drawing.Size(38, 13)
        Me.FavoritesNameLabel.TabIndex = 1
        Me.FavoritesNameLabel.Text = "Name"
        '
        'CreateFavoritesLabel
        '
        Me.CreateFavoritesLabel.AutoSize = True
        Me.CreateFavoritesLabel.Location = New System.Drawing.Point(7, 92)
        Me.CreateFavoritesLabel.Name = "CreateFavoritesLabel"
        Me.CreateFavoritesLabel.Size = New System.Drawing.Size(55, 13)
        Me.CreateFavoritesLabel.TabIndex = 3
        Me.CreateFavoritesLabel.Text = "Favorites"
        '
        'FavoritesNameTextBox
        '
        Me.FavoritesNameTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FavoritesNameTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FavoritesNameTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.FavoritesNameTextBox.Location = New System.Drawing.Point(84, 62)
        Me.FavoritesNameTextBox.Name = "FavoritesNameTextBox"
        Me.FavoritesNameTextBox.Size = New System.Drawing.Size(297, 21)
        Me.FavoritesNameTextBox.TabIndex = 2
        '
        'SelectFavoritesComboBox
        '
        Me.SelectFavoritesComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectFavoritesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SelectFavoritesComboBox.FormattingEnabled = True
        Me.SelectFavoritesComboBox.Location = New System.Drawing.Point(84, 89)
        Me.SelectFavoritesComboBox.Name = "SelectFavoritesComboBox"
        Me.SelectFavoritesComboBox.Size = New System.Drawing.Size(212, 21)
        Me.SelectFavoritesComboBox.TabIndex = 4
        '
        'SelectFavoritesContextMenuStrip
        '
        Me.SelectFavoritesContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveToolStripMenuItem, Me.RenameToolStripMenuItem})
        Me.SelectFavoritesContextMenuStrip.Name = "SelectFavoritesContextMenuStrip"
        Me.SelectFavoritesContextMenuStrip.Size = New System.Drawing.Size(125, 48)
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Image = CType(resources.GetObject("RemoveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Image = Global.My.Resources.Resources.Edit_Icon
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        Me.RenameToolStripMenuItem.Visible = False
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(223, 413)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 11
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(304, 413)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.BannerLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(-17, -11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 63)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(22, 18)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(376, 39)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = resources.GetString("BannerLabel.Text")
        '
        'FavoritesRadioButton
        '
        Me.FavoritesRadioButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FavoritesRadioButton.AutoSize = True
        Me.FavoritesRadioButton.Location = New System.Drawing.Point(8, 377)
        Me.FavoritesRadioButton.Name = "FavoritesRadioButton"
        Me.FavoritesRadioButton.Size = New System.Drawing.Size(299, 17)
        Me.FavoritesRadioButton.TabIndex = 10
        Me.FavoritesRadioButton.Text = "Use only SPListX Favorites settings in Add/Browse dialog box"
        Me.FavoritesRadioButton.UseVisualStyleBackColor = True
        '
        'AddFavoriteButton
        '
        Me.AddFavoriteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddFavoriteButton.Image = Global.My.Resources.Resources.AddMetadata
        Me.AddFavoriteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddFavoriteButton.Location = New System.Drawing.Point(306, 89)
        Me.AddFavoriteButton.Name = "AddFavoriteButton"
        Me.AddFavoriteButton.Size = New System.Drawing.Size(75, 23)
        Me.AddFavoriteButton.TabIndex = 5
        Me.AddFavoriteButton.Text = "Add"
        Me.AddFavoriteButton.UseVisualStyleBackColor = True
        '
        'RemoveAllFavoritesButton
        '
        Me.RemoveAllFavoritesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveAllFavoritesButton.Enabled = False
        Me.RemoveAllFavoritesButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RemoveAllFavoritesButton.ImageKey = "RemoveFavoriteDisabled.gif"
        Me.RemoveAllFavoritesButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveAllFavoritesButton.Location = New System.Drawing.Point(298, 126)
        Me.RemoveAllFavoritesButton.Name = "RemoveAllFavoritesButton"
        Me.RemoveAllFavoritesButton.Size = New System.Drawing.Size(83, 23)
        Me.RemoveAllFavoritesButton.TabIndex = 8
        Me.RemoveAllFavoritesButton.Text = "Delete All"
        Me.RemoveAllFavoritesButton.UseVisualStyleBackColor = True
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "RemoveFavorite.gif")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "RemoveFavoriteDisabled.gif")
        '
        'RemoveFavoriteButton
        '
        Me.RemoveFavoriteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveFavoriteButton.Enabled = False
        Me.RemoveFavoriteButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RemoveFavoriteButton.ImageKey = "RemoveFavorite.gif"
        Me.RemoveFavoriteButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveFavoriteButton.Location = New System.Drawing.Point(217, 126)
        Me.RemoveFavoriteButton.Name = "RemoveFavoriteButton"
        Me.RemoveFavoriteButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveFavoriteButton.TabIndex = 7
        Me.RemoveFavoriteButton.Text = "Delete"
        Me.RemoveFavoriteButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.RemoveFavoriteButton.UseVisualStyleBackColor = True
        '
        'DefaultFavoriteButton
        '
        Me.DefaultFavoriteButton.Enabled = False
        Me.DefaultFavoriteButton.Location = New System.Drawing.Point(12, 126)
        Me.DefaultFavoriteButton.Name = "DefaultFavoriteButton"
        Me.DefaultFavoriteButton.Size = New System.Drawing.Size(106, 23)
        Me.DefaultFavoriteButton.TabIndex = 6
        Me.DefaultFavoriteButton.Text = "Set as Default"
        Me.DefaultFavoriteButton.UseVisualStyleBackColor = True
        '
        'ManageFavoritesForm
        '
        Me.AcceptButton = Me.AddFavoriteButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(390, 446)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.AddFavoriteButton)
        Me.Controls.Add(Me.RemoveAllFavoritesButton)
        Me.Controls.Add(Me.FavoritesTreeView)
        Me.Controls.Add(Me.FavoritesNameTextBox)
        Me.Controls.Add(Me.FavoritesRadioButton)
        Me.Controls.Add(Me.DefaultFavoriteButton)
        Me.Controls.Add(Me.SelectFavoritesComboBox)
        Me.Controls.Add(Me.RemoveFavoriteButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.FavoritesNameLabel)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.CreateFavoritesLabel)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(398, 473)
        Me.Name = "ManageFavoritesForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Favorites"
        Me.SelectFavoritesContextMenuStrip.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FavoritesTreeView As System.Windows.Forms.TreeView
    Friend WithEvents FavoritesNameLabel As System.Windows.Forms.Label
    Friend WithEvents CreateFavoritesLabel As System.Windows.Forms.Label
    Friend WithEvents FavoritesNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectFavoritesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SelectFavoritesContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents FavoritesRadioButton As System.Windows.Forms.CheckBox
    Friend WithEvents AddFavoriteButton As System.Windows.Forms.Button
    Friend WithEvents RemoveAllFavoritesButton As System.Windows.Forms.Button
    Friend WithEvents RemoveFavoriteButton As System.Windows.Forms.Button
    Friend WithEvents DefaultFavoriteButton As System.Windows.Forms.Button
    Friend WithEvents FavoritesToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
End Class
End Namespace
