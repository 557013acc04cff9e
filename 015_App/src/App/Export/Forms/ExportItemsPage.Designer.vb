Namespace App.Export.Forms
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ExportItemsPage
        Inherits WizardFramework.WizardPageBase

#Region " Windows Form Designer generated code "

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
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
        Friend WithEvents AddEdit_Button As System.Windows.Forms.Button
        Friend WithEvents ItemsDataGridView As System.Windows.Forms.DataGridView
        Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
        Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Destination As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents FolderTraversal As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents FolderTraversalButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
        Friend WithEvents ItemTypeDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents FolderTag As System.Windows.Forms.DataGridViewTextBoxColumn
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.AddEdit_Button = New System.Windows.Forms.Button()
            Me.ItemsDataGridView = New System.Windows.Forms.DataGridView()
            Me.ButtonsPanel = New System.Windows.Forms.Panel()
            Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FolderTraversal = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FolderTraversalButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
            Me.ItemTypeDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FolderTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.ButtonsPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'AddEdit_Button
            '
            Me.AddEdit_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AddEdit_Button.Location = New System.Drawing.Point(492, 7)
            Me.AddEdit_Button.Name = ReportStrings.fwj()
            Me.AddEdit_Button.Size = New System.Drawing.Size(90, 23)
            Me.AddEdit_Button.TabIndex = 0
            Me.AddEdit_Button.Text = ReportStrings.fwk()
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
            Me.ItemsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.Source, Me.TitleColumn, Me.Destination, Me.FolderTraversal, Me.FolderTraversalButtonColumn, Me.ItemTypeDataGridViewColumn, Me.FolderTag})
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
            DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
            DataGridViewCellStyle2.Font = New System.Drawing.Font(ReportStrings.djt(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
            Me.ItemsDataGridView.Name = ReportStrings.fwl()
            Me.ItemsDataGridView.ReadOnly = True
            Me.ItemsDataGridView.RowHeadersVisible = False
            DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
            DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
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
            Me.ButtonsPanel.Name = ReportStrings.fla()
            Me.ButtonsPanel.Size = New System.Drawing.Size(582, 30)
            Me.ButtonsPanel.TabIndex = 4
            '
            'DataGridViewTextBoxColumn1
            '
            Me.DataGridViewTextBoxColumn1.DataPropertyName = ReportStrings.dqa()
            Me.DataGridViewTextBoxColumn1.HeaderText = ReportStrings.dqa()
            Me.DataGridViewTextBoxColumn1.Name = ReportStrings.dkj()
            Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
            Me.DataGridViewTextBoxColumn1.Visible = False
            '
            'DataGridViewTextBoxColumn2
            '
            Me.DataGridViewTextBoxColumn2.DataPropertyName = ReportStrings.dku()
            Me.DataGridViewTextBoxColumn2.HeaderText = ReportStrings.fwm()
            Me.DataGridViewTextBoxColumn2.Name = ReportStrings.dkk()
            Me.DataGridViewTextBoxColumn2.Width = 135
            '
            'DataGridViewTextBoxColumn3
            '
            Me.DataGridViewTextBoxColumn3.DataPropertyName = ReportStrings.dkv()
            Me.DataGridViewTextBoxColumn3.HeaderText = ReportStrings.dkv()
            Me.DataGridViewTextBoxColumn3.Name = ReportStrings.dym()
            Me.DataGridViewTextBoxColumn3.Width = 135
            '
            'DataGridViewTextBoxColumn4
            '
            Me.DataGridViewTextBoxColumn4.DataPropertyName = ReportStrings.crl()
            Me.DataGridViewTextBoxColumn4.HeaderText = ReportStrings.Λ()
            Me.DataGridViewTextBoxColumn4.Name = ReportStrings.dyn()
            Me.DataGridViewTextBoxColumn4.Width = 134
            '
            'DataGridViewTextBoxColumn5
            '
            Me.DataGridViewTextBoxColumn5.DataPropertyName = ReportStrings.dpw()
            Me.DataGridViewTextBoxColumn5.FillWeight = 99.61929!
            Me.DataGridViewTextBoxColumn5.HeaderText = ReportStrings.dpw()
            Me.DataGridViewTextBoxColumn5.Name = ReportStrings.dyo()
            Me.DataGridViewTextBoxColumn5.Width = 135
            '
            'DataGridViewTextBoxColumn6
            '
            Me.DataGridViewTextBoxColumn6.DataPropertyName = ReportStrings.dqc()
            Me.DataGridViewTextBoxColumn6.HeaderText = ReportStrings.dqc()
            Me.DataGridViewTextBoxColumn6.Name = ReportStrings.dyp()
            Me.DataGridViewTextBoxColumn6.Visible = False
            '
            'DataGridViewTextBoxColumn7
            '
            Me.DataGridViewTextBoxColumn7.DataPropertyName = ReportStrings.dqe()
            Me.DataGridViewTextBoxColumn7.HeaderText = ReportStrings.dqe()
            Me.DataGridViewTextBoxColumn7.Name = ReportStrings.dyq()
            Me.DataGridViewTextBoxColumn7.Visible = False
            '
            'SNo
            '
            Me.SNo.DataPropertyName = ReportStrings.dqa()
            Me.SNo.HeaderText = ReportStrings.dqa()
            Me.SNo.Name = ReportStrings.dqa()
            Me.SNo.ReadOnly = True
            Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
            Me.SNo.Visible = False
            '
            'Source
            '
            Me.Source.DataPropertyName = ReportStrings.dku()
            Me.Source.HeaderText = ReportStrings.fwm()
            Me.Source.Name = ReportStrings.coc()
            Me.Source.ReadOnly = True
            '
            'TitleColumn
            '
            Me.TitleColumn.DataPropertyName = ReportStrings.dkv()
            Me.TitleColumn.HeaderText = ReportStrings.dkv()
            Me.TitleColumn.Name = ReportStrings.dty()
            Me.TitleColumn.ReadOnly = True
            '
            'Destination
            '
            Me.Destination.DataPropertyName = ReportStrings.crl()
            Me.Destination.HeaderText = ReportStrings.Λ()
            Me.Destination.Name = ReportStrings.Λ()
            Me.Destination.ReadOnly = True
            '
            'FolderTraversal
            '
            Me.FolderTraversal.DataPropertyName = ReportStrings.dpw()
            Me.FolderTraversal.FillWeight = 99.61929!
            Me.FolderTraversal.HeaderText = ReportStrings.cmp()
            Me.FolderTraversal.Name = ReportStrings.fwc()
            Me.FolderTraversal.ReadOnly = True
            '
            'FolderTraversalButtonColumn
            '
            Me.FolderTraversalButtonColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.FolderTraversalButtonColumn.DataPropertyName = ReportStrings.dqd()
            DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle4.Padding = New System.Windows.Forms.Padding(2, 8, 2, 8)
            Me.FolderTraversalButtonColumn.DefaultCellStyle = DataGridViewCellStyle4
            Me.FolderTraversalButtonColumn.FillWeight = 50.0!
            Me.FolderTraversalButtonColumn.HeaderText = ""
            Me.FolderTraversalButtonColumn.Name = ReportStrings.dys()
            Me.FolderTraversalButtonColumn.ReadOnly = True
            Me.FolderTraversalButtonColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.FolderTraversalButtonColumn.Width = 40
            '
            'ItemTypeDataGridViewColumn
            '
            Me.ItemTypeDataGridViewColumn.DataPropertyName = ReportStrings.dqc()
            Me.ItemTypeDataGridViewColumn.HeaderText = ReportStrings.dqc()
            Me.ItemTypeDataGridViewColumn.Name = ReportStrings.dyt()
            Me.ItemTypeDataGridViewColumn.ReadOnly = True
            Me.ItemTypeDataGridViewColumn.Visible = False
            '
            'FolderTag
            '
            Me.FolderTag.DataPropertyName = ReportStrings.dqe()
            Me.FolderTag.HeaderText = ReportStrings.dqe()
            Me.FolderTag.Name = ReportStrings.fwd()
            Me.FolderTag.ReadOnly = True
            Me.FolderTag.Visible = False
            '
            'ExportItemsPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.ItemsDataGridView)
            Me.Controls.Add(Me.ButtonsPanel)
            Me.HeaderText = ReportStrings.fwn()
            Me.Name = ReportStrings.fwa()
            Me.Size = New System.Drawing.Size(582, 247)
            Me.ViewName = ReportStrings.Њ()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ItemsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ButtonsPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
