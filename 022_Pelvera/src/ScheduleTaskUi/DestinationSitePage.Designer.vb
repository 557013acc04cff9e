Imports App.MetadataPages

Namespace ScheduleTaskUi
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationSitePage
    Inherits WizardViews.WizardPageBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CredentialsLabel = New System.Windows.Forms.ToolStripLabel()
        Me.CredentialsButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.CredentialsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UseCurrentUserItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseCustomCredentialItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UrlPanel = New System.Windows.Forms.Panel()
        Me.UrlTextBox = New System.Windows.Forms.TextBox()
        Me.UrlLabel = New System.Windows.Forms.Label()
        Me.MetadataGrid = New System.Windows.Forms.DataGridView()
        Me.MetadataNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MetadataValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MetadataConnectButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.ContentTabs = New System.Windows.Forms.TabControl()
        Me.MetadataTab = New System.Windows.Forms.TabPage()
        Me.EditButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.DeleteRulesTab = New System.Windows.Forms.TabPage()
        Me.DeleteRulesGrid = New System.Windows.Forms.DataGridView()
        Me.DeleteNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DeleteValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.ConnectButton = New System.Windows.Forms.Button()
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Dim _toolStrip As System.Windows.Forms.ToolStrip
        _toolStrip = New System.Windows.Forms.ToolStrip
        _toolStrip.SuspendLayout()
        Me.CredentialsMenu.SuspendLayout()
        Me.UrlPanel.SuspendLayout()
        CType(Me.MetadataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContentTabs.SuspendLayout()
        Me.MetadataTab.SuspendLayout()
        Me.DeleteRulesTab.SuspendLayout()
        CType(Me.DeleteRulesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_toolStrip
        '
        _toolStrip.AutoSize = False
        _toolStrip.BackColor = System.Drawing.SystemColors.Control
        _toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        _toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CredentialsLabel, Me.CredentialsButton})
        _toolStrip.Location = New System.Drawing.Point(0, 26)
        _toolStrip.Name = MessageText.bwz
        _toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        _toolStrip.Size = New System.Drawing.Size(643, 25)
        _toolStrip.TabIndex = 3
        _toolStrip.TabStop = True
        '
        'CredentialsLabel
        '
        Me.CredentialsLabel.BackColor = System.Drawing.SystemColors.Control
        Me.CredentialsLabel.Name = MessageText.bxa
        Me.CredentialsLabel.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.CredentialsLabel.Size = New System.Drawing.Size(57, 22)
        Me.CredentialsLabel.Text = MessageText.bxb
        '
        'CredentialsButton
        '
        Me.CredentialsButton.DropDown = Me.CredentialsMenu
        Me.CredentialsButton.Image = Global.My.Resources.Resources.LoginUser
        Me.CredentialsButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CredentialsButton.Name = MessageText.bxc
        Me.CredentialsButton.Size = New System.Drawing.Size(168, 22)
        Me.CredentialsButton.Text = MessageText.bxd
        Me.CredentialsButton.ToolTipText = MessageText.bxe
        '
        'CredentialsMenu
        '
        Me.CredentialsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UseCurrentUserItem, Me.UseCustomCredentialItem})
        Me.CredentialsMenu.Name = MessageText.bxf
        Me.CredentialsMenu.Size = New System.Drawing.Size(251, 48)
        '
        'UseCurrentUserItem
        '
        Me.UseCurrentUserItem.Name = MessageText.bxg
        Me.UseCurrentUserItem.Size = New System.Drawing.Size(250, 22)
        Me.UseCurrentUserItem.Text = MessageText.ekj
        '
        'UseCustomCredentialItem
        '
        Me.UseCustomCredentialItem.Name = MessageText.bxh
        Me.UseCustomCredentialItem.Size = New System.Drawing.Size(250, 22)
        Me.UseCustomCredentialItem.Text = MessageText.bxi
        '
        'UrlPanel
        '
        Me.UrlPanel.Controls.Add(Me.UrlTextBox)
        Me.UrlPanel.Controls.Add(Me.UrlLabel)
        Me.UrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UrlPanel.Location = New System.Drawing.Point(0, 0)
        Me.UrlPanel.Name = MessageText.bxj
        Me.UrlPanel.Size = New System.Drawing.Size(643, 26)
        Me.UrlPanel.TabIndex = 1
        '
        'UrlTextBox
        '
        Me.UrlTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UrlTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.UrlTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.UrlTextBox.Location = New System.Drawing.Point(57, 2)
        Me.UrlTextBox.Name = MessageText.bxk
        Me.UrlTextBox.ReadOnly = True
        Me.UrlTextBox.Size = New System.Drawing.Size(558, 21)
        Me.UrlTextBox.TabIndex = 1
        '
        'UrlLabel
        '
        Me.UrlLabel.AutoSize = True
        Me.UrlLabel.Location = New System.Drawing.Point(3, 6)
        Me.UrlLabel.Name = MessageText.bxl
        Me.UrlLabel.Size = New System.Drawing.Size(33, 13)
        Me.UrlLabel.TabIndex = 0
        Me.UrlLabel.Text = MessageText.bxm
        '
        'MetadataGrid
        '
        Me.MetadataGrid.AllowUserToAddRows = False
        Me.MetadataGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.MetadataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.MetadataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetadataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.MetadataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.MetadataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.MetadataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MetadataNameColumn, Me.MetadataValueColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font(MessageText.biv, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.MetadataGrid.GridColor = System.Drawing.SystemColors.Control
        Me.MetadataGrid.Location = New System.Drawing.Point(6, 6)
        Me.MetadataGrid.MultiSelect = False
        Me.MetadataGrid.Name = MessageText.bxn
        Me.MetadataGrid.ReadOnly = True
        Me.MetadataGrid.RowHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.MetadataGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.MetadataGrid.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.MetadataGrid.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.MetadataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.MetadataGrid.Size = New System.Drawing.Size(563, 186)
        Me.MetadataGrid.StandardTab = True
        Me.MetadataGrid.TabIndex = 17
        '
        'MetadataNameColumn
        '
        Me.MetadataNameColumn.DataPropertyName = MessageText.bxo
        Me.MetadataNameColumn.FillWeight = 152.2843!
        Me.MetadataNameColumn.HeaderText = MessageText.bxp
        Me.MetadataNameColumn.Name = MessageText.bxq
        Me.MetadataNameColumn.ReadOnly = True
        '
        'MetadataValueColumn
        '
        Me.MetadataValueColumn.DataPropertyName = MessageText.bxr
        Me.MetadataValueColumn.FillWeight = 47.71573!
        Me.MetadataValueColumn.HeaderText = MessageText.bxr
        Me.MetadataValueColumn.Name = MessageText.bxs
        Me.MetadataValueColumn.ReadOnly = True
        '
        'MetadataConnectButton
        '
        Me.MetadataConnectButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetadataConnectButton.Location = New System.Drawing.Point(473, 196)
        Me.MetadataConnectButton.Name = MessageText.bxt
        Me.MetadataConnectButton.Size = New System.Drawing.Size(96, 23)
        Me.MetadataConnectButton.TabIndex = 1
        Me.MetadataConnectButton.Text = MessageText.bxu
        Me.MetadataConnectButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Font = New System.Drawing.Font(MessageText.biv, 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.Green
        Me.StatusLabel.Location = New System.Drawing.Point(457, 26)
        Me.StatusLabel.Name = MessageText.bxv
        Me.StatusLabel.Size = New System.Drawing.Size(0, 19)
        Me.StatusLabel.TabIndex = 19
        Me.StatusLabel.Visible = False
        '
        'ContentTabs
        '
        Me.ContentTabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContentTabs.Controls.Add(Me.MetadataTab)
        Me.ContentTabs.Controls.Add(Me.DeleteRulesTab)
        Me.ContentTabs.Location = New System.Drawing.Point(57, 54)
        Me.ContentTabs.Multiline = True
        Me.ContentTabs.Name = MessageText.bxw
        Me.ContentTabs.SelectedIndex = 0
        Me.ContentTabs.Size = New System.Drawing.Size(583, 251)
        Me.ContentTabs.TabIndex = 2
        '
        'MetadataTab
        '
        Me.MetadataTab.BackColor = System.Drawing.SystemColors.Control
        Me.MetadataTab.Controls.Add(Me.EditButton)
        Me.MetadataTab.Controls.Add(Me.AddButton)
        Me.MetadataTab.Controls.Add(Me.MetadataConnectButton)
        Me.MetadataTab.Controls.Add(Me.MetadataGrid)
        Me.MetadataTab.Location = New System.Drawing.Point(4, 22)
        Me.MetadataTab.Name = MessageText.bxx
        Me.MetadataTab.Padding = New System.Windows.Forms.Padding(3)
        Me.MetadataTab.Size = New System.Drawing.Size(575, 225)
        Me.MetadataTab.TabIndex = 0
        Me.MetadataTab.Text = MessageText.bvy
        '
        'EditButton
        '
        Me.EditButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EditButton.Location = New System.Drawing.Point(6, 196)
        Me.EditButton.Name = MessageText.bxy
        Me.EditButton.Size = New System.Drawing.Size(138, 23)
        Me.EditButton.TabIndex = 3
        Me.EditButton.Text = MessageText.bxz
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Location = New System.Drawing.Point(149, 196)
        Me.AddButton.Name = MessageText.bya
        Me.AddButton.Size = New System.Drawing.Size(96, 23)
        Me.AddButton.TabIndex = 2
        Me.AddButton.Text = MessageText.byb
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'DeleteRulesTab
        '
        Me.DeleteRulesTab.BackColor = System.Drawing.SystemColors.Control
        Me.DeleteRulesTab.Controls.Add(Me.DeleteRulesGrid)
        Me.DeleteRulesTab.Controls.Add(Me.RemoveButton)
        Me.DeleteRulesTab.Controls.Add(Me.ConnectButton)
        Me.DeleteRulesTab.Location = New System.Drawing.Point(4, 22)
        Me.DeleteRulesTab.Name = MessageText.byc
        Me.DeleteRulesTab.Padding = New System.Windows.Forms.Padding(3)
        Me.DeleteRulesTab.Size = New System.Drawing.Size(575, 225)
        Me.DeleteRulesTab.TabIndex = 1
        Me.DeleteRulesTab.Text = MessageText.bwa
        '
        'DeleteRulesGrid
        '
        Me.DeleteRulesGrid.AllowUserToAddRows = False
        Me.DeleteRulesGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DeleteRulesGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DeleteRulesGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteRulesGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DeleteRulesGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.DeleteRulesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DeleteRulesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DeleteNameColumn, Me.DeleteValueColumn})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font(MessageText.biv, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteRulesGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.DeleteRulesGrid.GridColor = System.Drawing.SystemColors.Control
        Me.DeleteRulesGrid.Location = New System.Drawing.Point(6, 6)
        Me.DeleteRulesGrid.MultiSelect = False
        Me.DeleteRulesGrid.Name = MessageText.byd
        Me.DeleteRulesGrid.ReadOnly = True
        Me.DeleteRulesGrid.RowHeadersVisible = False
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DeleteRulesGrid.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DeleteRulesGrid.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.DeleteRulesGrid.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DeleteRulesGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DeleteRulesGrid.Size = New System.Drawing.Size(563, 186)
        Me.DeleteRulesGrid.StandardTab = True
        Me.DeleteRulesGrid.TabIndex = 23
        '
        'DeleteNameColumn
        '
        Me.DeleteNameColumn.DataPropertyName = MessageText.bxo
        Me.DeleteNameColumn.FillWeight = 152.2843!
        Me.DeleteNameColumn.HeaderText = MessageText.bxp
        Me.DeleteNameColumn.Name = MessageText.bye
        Me.DeleteNameColumn.ReadOnly = True
        '
        'DeleteValueColumn
        '
        Me.DeleteValueColumn.DataPropertyName = MessageText.bxr
        Me.DeleteValueColumn.FillWeight = 47.71573!
        Me.DeleteValueColumn.HeaderText = MessageText.bxr
        Me.DeleteValueColumn.Name = MessageText.byf
        Me.DeleteValueColumn.ReadOnly = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveButton.Location = New System.Drawing.Point(6, 196)
        Me.RemoveButton.Name = MessageText.byg
        Me.RemoveButton.Size = New System.Drawing.Size(96, 23)
        Me.RemoveButton.TabIndex = 21
        Me.RemoveButton.Text = MessageText.byb
        Me.HintToolTip.SetToolTip(Me.RemoveButton, MessageText.byh)
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'ConnectButton
        '
        Me.ConnectButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectButton.Location = New System.Drawing.Point(474, 198)
        Me.ConnectButton.Name = MessageText.byi
        Me.ConnectButton.Size = New System.Drawing.Size(96, 23)
        Me.ConnectButton.TabIndex = 3
        Me.ConnectButton.Text = MessageText.bxu
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'HintToolTip
        '
        Me.HintToolTip.IsBalloon = True
        '
        'DestinationSitePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(_toolStrip)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.UrlPanel)
        Me.Controls.Add(Me.ContentTabs)
        Me.__n7fc9f99984959c3a45b80cfe(MessageText.byj)
        Me.Name = MessageText.bvq
        Me.Size = New System.Drawing.Size(643, 308)
        Me.BYMBGZ(MessageText.byk)
        _toolStrip.ResumeLayout(False)
        _toolStrip.PerformLayout()
        Me.CredentialsMenu.ResumeLayout(False)
        Me.UrlPanel.ResumeLayout(False)
        Me.UrlPanel.PerformLayout()
        CType(Me.MetadataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContentTabs.ResumeLayout(False)
        Me.MetadataTab.ResumeLayout(False)
        Me.DeleteRulesTab.ResumeLayout(False)
        CType(Me.DeleteRulesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents UrlPanel As System.Windows.Forms.Panel
    Private WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Private WithEvents UrlLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents MetadataConnectButton As System.Windows.Forms.Button
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents ContentTabs As System.Windows.Forms.TabControl
    Friend WithEvents MetadataTab As System.Windows.Forms.TabPage
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents DeleteRulesTab As System.Windows.Forms.TabPage
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents CredentialsButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CredentialsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UseCurrentUserItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseCustomCredentialItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CredentialsLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DeleteRulesGrid As System.Windows.Forms.DataGridView
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents MetadataNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MetadataValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeleteNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DeleteValueColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
