Namespace AdvancedSearchRuleWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportItemsPage
    Inherits WizardViews.WizardPageBase

    'Control overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Control Designer
    'It can be modified using the Control Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.AddEdit_Button = New System.Windows.Forms.Button()
        Me.ItemsDataGridView = New System.Windows.Forms.DataGridView()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderTraversal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddEdit_Button
        '
        Me.AddEdit_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddEdit_Button.Location = New System.Drawing.Point(492, 7)
        Me.AddEdit_Button.Name = "AddEdit_Button"
        Me.AddEdit_Button.Size = New System.Drawing.Size(90, 23)
        Me.AddEdit_Button.TabIndex = 0
        Me.AddEdit_Button.Text = "Add/Edit"
        Me.AddEdit_Button.UseVisualStyleBackColor = True
        '
        'ItemsDataGridView
        '
        Me.ItemsDataGridView.AllowUserToAddRows = False
        Me.ItemsDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ItemsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ItemsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ItemsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.ItemsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Source, Me.TitleColumn, Me.Destination, Me.FolderTraversal})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.ItemsDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsDataGridView.GridColor = System.Drawing.SystemColors.Control
        Me.ItemsDataGridView.Location = New System.Drawing.Point(0, 0)
        Me.ItemsDataGridView.MultiSelect = False
        Me.ItemsDataGridView.Name = "ItemsDataGridView"
        Me.ItemsDataGridView.ReadOnly = True
        Me.ItemsDataGridView.RowHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ItemsDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.ItemsDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ItemsDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItemsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ItemsDataGridView.Size = New System.Drawing.Size(582, 217)
        Me.ItemsDataGridView.StandardTab = True
        Me.ItemsDataGridView.TabIndex = 3
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.Controls.Add(Me.AddEdit_Button)
        Me.ButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsPanel.Location = New System.Drawing.Point(0, 217)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(582, 30)
        Me.ButtonsPanel.TabIndex = 4
        '
        'Source
        '
        Me.Source.DataPropertyName = "SourceUrl"
        Me.Source.HeaderText = "Source Location"
        Me.Source.Name = "Source"
        Me.Source.ReadOnly = True
        '
        'TitleColumn
        '
        Me.TitleColumn.DataPropertyName = "Title"
        Me.TitleColumn.HeaderText = "Title"
        Me.TitleColumn.Name = "TitleColumn"
        Me.TitleColumn.ReadOnly = True
        '
        'Destination
        '
        Me.Destination.DataPropertyName = "DestinationPath"
        Me.Destination.HeaderText = "Destination"
        Me.Destination.Name = "Destination"
        Me.Destination.ReadOnly = True
        '
        'FolderTraversal
        '
        Me.FolderTraversal.DataPropertyName = "Folder Traversal"
        Me.FolderTraversal.HeaderText = "Folder Traversal"
        Me.FolderTraversal.Name = "FolderTraversal"
        Me.FolderTraversal.ReadOnly = True
        '
        'uCP_ExportSharing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ItemsDataGridView)
        Me.Controls.Add(Me.ButtonsPanel)
        Me.SetDescription("Select the items to export.")
        Me.Name = "uCP_ExportSharing"
        Me.Size = New System.Drawing.Size(582, 247)
        Me.SetTitle("Export Items")
        CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AddEdit_Button As System.Windows.Forms.Button
    Friend WithEvents ItemsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents ButtonsPanel As Panel
    Friend WithEvents Source As DataGridViewTextBoxColumn
    Friend WithEvents TitleColumn As DataGridViewTextBoxColumn
    Friend WithEvents Destination As DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversal As DataGridViewTextBoxColumn
End Class
End Namespace
