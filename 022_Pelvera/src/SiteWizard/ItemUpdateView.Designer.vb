Namespace SiteWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemUpdateView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.UserContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SignInAsDifferentUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AddItemsToUpdateButton = New System.Windows.Forms.Button()
        Me.UpdateDetailsTab = New System.Windows.Forms.TabControl()
        Me.ItemsToUpdateTab = New System.Windows.Forms.TabPage()
        Me.ApplyMetadataButton = New System.Windows.Forms.Button()
        Me.ApplyUpdateConditionsButton = New System.Windows.Forms.Button()
        Me.ItemsToDeleteTab = New System.Windows.Forms.TabPage()
        Me.DeleteItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ApplyDeleteConditionsButton = New System.Windows.Forms.Button()
        Me.AddItemsToDeleteButton = New System.Windows.Forms.Button()
        Me.BaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UserContextMenu.SuspendLayout()
        CType(Me.UpdateItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UpdateDetailsTab.SuspendLayout()
        Me.ItemsToUpdateTab.SuspendLayout()
        Me.ItemsToDeleteTab.SuspendLayout()
        CType(Me.DeleteItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserContextMenu
        '
        Me.UserContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SignInAsDifferentUserToolStripMenuItem, Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem})
        Me.UserContextMenu.Name = "UserContextMenu"
        Me.UserContextMenu.Size = New System.Drawing.Size(248, 48)
        '
        'SignInAsDifferentUserToolStripMenuItem
        '
        Me.SignInAsDifferentUserToolStripMenuItem.Name = "SignInAsDifferentUserToolStripMenuItem"
        Me.SignInAsDifferentUserToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.SignInAsDifferentUserToolStripMenuItem.Text = "Sign in as &different user"
        '
        'SignInAsCurrentlyLoggedOnUserToolStripMenuItem
        '
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Name = "SignInAsCurrentlyLoggedOnUserToolStripMenuItem"
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Text = "Sign in as &currently logged on user"
        '
        'UpdateItemsDataGridView
        '
        Me.UpdateItemsDataGridView.AllowUserToAddRows = False
        Me.UpdateItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.UpdateItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.UpdateItemsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.UpdateItemsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.UpdateItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.UpdateItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UpdateItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Destination, Me.Column1})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UpdateItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle1
        Me.UpdateItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.UpdateItemsDataGridView.Location = New System.Drawing.Point(6, 6)
        Me.UpdateItemsDataGridView.MultiSelect = False
        Me.UpdateItemsDataGridView.Name = "UpdateItemsDataGridView"
        Me.UpdateItemsDataGridView.ReadOnly = True
        Me.UpdateItemsDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.UpdateItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.UpdateItemsDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.UpdateItemsDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.UpdateItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.UpdateItemsDataGridView.Size = New System.Drawing.Size(623, 243)
        Me.UpdateItemsDataGridView.StandardTab = True
        Me.UpdateItemsDataGridView.TabIndex = 17
        '
        'Destination
        '
        Me.Destination.DataPropertyName = "QA5Y2SZ"
        Me.Destination.FillWeight = 152.2843!
        Me.Destination.HeaderText = "Library"
        Me.Destination.Name = "Destination"
        Me.Destination.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.DataPropertyName = "List"
        Me.Column1.FillWeight = 47.71573!
        Me.Column1.HeaderText = "List"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'AddItemsToUpdateButton
        '
        Me.AddItemsToUpdateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddItemsToUpdateButton.Location = New System.Drawing.Point(533, 253)
        Me.AddItemsToUpdateButton.Name = "AddItemsToUpdateButton"
        Me.AddItemsToUpdateButton.Size = New System.Drawing.Size(96, 23)
        Me.AddItemsToUpdateButton.TabIndex = 1
        Me.AddItemsToUpdateButton.Text = "&Items..."
        Me.AddItemsToUpdateButton.UseVisualStyleBackColor = True
        '
        'UpdateDetailsTab
        '
        Me.UpdateDetailsTab.Controls.Add(Me.ItemsToUpdateTab)
        Me.UpdateDetailsTab.Controls.Add(Me.ItemsToDeleteTab)
        Me.UpdateDetailsTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UpdateDetailsTab.Location = New System.Drawing.Point(0, 0)
        Me.UpdateDetailsTab.Multiline = True
        Me.UpdateDetailsTab.Name = "UpdateDetailsTab"
        Me.UpdateDetailsTab.SelectedIndex = 0
        Me.UpdateDetailsTab.Size = New System.Drawing.Size(643, 308)
        Me.UpdateDetailsTab.TabIndex = 2
        '
        'ItemsToUpdateTab
        '
        Me.ItemsToUpdateTab.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsToUpdateTab.Controls.Add(Me.ApplyMetadataButton)
        Me.ItemsToUpdateTab.Controls.Add(Me.ApplyUpdateConditionsButton)
        Me.ItemsToUpdateTab.Controls.Add(Me.AddItemsToUpdateButton)
        Me.ItemsToUpdateTab.Controls.Add(Me.UpdateItemsDataGridView)
        Me.ItemsToUpdateTab.Location = New System.Drawing.Point(4, 22)
        Me.ItemsToUpdateTab.Name = "ItemsToUpdateTab"
        Me.ItemsToUpdateTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ItemsToUpdateTab.Size = New System.Drawing.Size(635, 282)
        Me.ItemsToUpdateTab.TabIndex = 0
        Me.ItemsToUpdateTab.Text = "Items to be Updated"
        '
        'ApplyMetadataButton
        '
        Me.ApplyMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyMetadataButton.Location = New System.Drawing.Point(6, 253)
        Me.ApplyMetadataButton.Name = "ApplyMetadataButton"
        Me.ApplyMetadataButton.Size = New System.Drawing.Size(138, 23)
        Me.ApplyMetadataButton.TabIndex = 3
        Me.ApplyMetadataButton.Text = "Import &Metadata..."
        Me.ApplyMetadataButton.UseVisualStyleBackColor = True
        '
        'ApplyUpdateConditionsButton
        '
        Me.ApplyUpdateConditionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyUpdateConditionsButton.Location = New System.Drawing.Point(149, 253)
        Me.ApplyUpdateConditionsButton.Name = "ApplyUpdateConditionsButton"
        Me.ApplyUpdateConditionsButton.Size = New System.Drawing.Size(96, 23)
        Me.ApplyUpdateConditionsButton.TabIndex = 2
        Me.ApplyUpdateConditionsButton.Text = "&Conditions..."
        Me.ApplyUpdateConditionsButton.UseVisualStyleBackColor = True
        '
        'ItemsToDeleteTab
        '
        Me.ItemsToDeleteTab.BackColor = System.Drawing.SystemColors.Control
        Me.ItemsToDeleteTab.Controls.Add(Me.DeleteItemsDataGridView)
        Me.ItemsToDeleteTab.Controls.Add(Me.ApplyDeleteConditionsButton)
        Me.ItemsToDeleteTab.Controls.Add(Me.AddItemsToDeleteButton)
        Me.ItemsToDeleteTab.Location = New System.Drawing.Point(4, 22)
        Me.ItemsToDeleteTab.Name = "ItemsToDeleteTab"
        Me.ItemsToDeleteTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ItemsToDeleteTab.Size = New System.Drawing.Size(635, 282)
        Me.ItemsToDeleteTab.TabIndex = 1
        Me.ItemsToDeleteTab.Text = "Items to be Deleted"
        '
        'DeleteItemsDataGridView
        '
        Me.DeleteItemsDataGridView.AllowUserToAddRows = False
        Me.DeleteItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DeleteItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.DeleteItemsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteItemsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DeleteItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.DeleteItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DeleteItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle6
        Me.DeleteItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.DeleteItemsDataGridView.Location = New System.Drawing.Point(6, 6)
        Me.DeleteItemsDataGridView.MultiSelect = False
        Me.DeleteItemsDataGridView.Name = "DeleteItemsDataGridView"
        Me.DeleteItemsDataGridView.ReadOnly = True
        Me.DeleteItemsDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DeleteItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DeleteItemsDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DeleteItemsDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DeleteItemsDataGridView.Size = New System.Drawing.Size(623, 244)
        Me.DeleteItemsDataGridView.StandardTab = True
        Me.DeleteItemsDataGridView.TabIndex = 23
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "QA5Y2SZ"
        Me.DataGridViewTextBoxColumn1.FillWeight = 152.2843!
        Me.DataGridViewTextBoxColumn1.HeaderText = "Library"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "List"
        Me.DataGridViewTextBoxColumn2.FillWeight = 47.71573!
        Me.DataGridViewTextBoxColumn2.HeaderText = "List"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'ApplyDeleteConditionsButton
        '
        Me.ApplyDeleteConditionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyDeleteConditionsButton.Location = New System.Drawing.Point(6, 256)
        Me.ApplyDeleteConditionsButton.Name = "ApplyDeleteConditionsButton"
        Me.ApplyDeleteConditionsButton.Size = New System.Drawing.Size(96, 23)
        Me.ApplyDeleteConditionsButton.TabIndex = 21
        Me.ApplyDeleteConditionsButton.Text = "&Conditions..."
        Me.BaloonTip.SetToolTip(Me.ApplyDeleteConditionsButton, "Conditions...")
        Me.ApplyDeleteConditionsButton.UseVisualStyleBackColor = True
        '
        'AddItemsToDeleteButton
        '
        Me.AddItemsToDeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddItemsToDeleteButton.Location = New System.Drawing.Point(533, 256)
        Me.AddItemsToDeleteButton.Name = "AddItemsToDeleteButton"
        Me.AddItemsToDeleteButton.Size = New System.Drawing.Size(96, 23)
        Me.AddItemsToDeleteButton.TabIndex = 3
        Me.AddItemsToDeleteButton.Text = "&Items..."
        Me.AddItemsToDeleteButton.UseVisualStyleBackColor = True
        '
        'BaloonTip
        '
        Me.BaloonTip.IsBalloon = True
        '
        'ItemUpdateView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.UpdateDetailsTab)
        Me.Description = "Specify the list of items to be updated."
        Me.Name = "DocumentsAndFoldersSelectionWizardPage"
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = "SharePoint Items to be Updated"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UserContextMenu.ResumeLayout(False)
        CType(Me.UpdateItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdateDetailsTab.ResumeLayout(False)
        Me.ItemsToUpdateTab.ResumeLayout(False)
        Me.ItemsToDeleteTab.ResumeLayout(False)
        CType(Me.DeleteItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UpdateItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents AddItemsToUpdateButton As System.Windows.Forms.Button
    Friend WithEvents UpdateDetailsTab As System.Windows.Forms.TabControl
    Friend WithEvents ItemsToUpdateTab As System.Windows.Forms.TabPage
    Friend WithEvents ApplyMetadataButton As System.Windows.Forms.Button
    Friend WithEvents ApplyUpdateConditionsButton As System.Windows.Forms.Button
    Friend WithEvents ItemsToDeleteTab As System.Windows.Forms.TabPage
    Friend WithEvents ApplyDeleteConditionsButton As System.Windows.Forms.Button
    Friend WithEvents AddItemsToDeleteButton As System.Windows.Forms.Button
    Friend WithEvents UserContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SignInAsCurrentlyLoggedOnUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignInAsDifferentUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents Destination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
