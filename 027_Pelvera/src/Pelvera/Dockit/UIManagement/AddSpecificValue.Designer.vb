Namespace Pelvera.Dockit.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddSpecificValue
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
		Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.OKButton = New System.Windows.Forms.Button()
		Me.CancelButton = New System.Windows.Forms.Button()
		Me.TitleLabel = New System.Windows.Forms.Label()
		Me.FolderPanel = New System.Windows.Forms.Panel()
		Me.SpecificDataGridView = New System.Windows.Forms.DataGridView()
		Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Destination = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DNE = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.lblSourceType = New System.Windows.Forms.Label()
		Me.btnAddColumn = New System.Windows.Forms.Button()
		Me.btnLibraryFields = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.lblMessage = New System.Windows.Forms.Label()
		Me.FolderPanel.SuspendLayout()
		CType(Me.SpecificDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupBox1.Location = New System.Drawing.Point(0, 32)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(423, 3)
		Me.GroupBox1.TabIndex = 45
		Me.GroupBox1.TabStop = False
		'
		'Label3
		'
		Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
		Me.Label3.Location = New System.Drawing.Point(0, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(423, 34)
		Me.Label3.TabIndex = 46
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'OKButton
		'
		Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.OKButton.Location = New System.Drawing.Point(258, 408)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Size = New System.Drawing.Size(75, 23)
		Me.OKButton.TabIndex = 14
		Me.OKButton.Text = "&OK"
		Me.OKButton.UseVisualStyleBackColor = True
		'
		'CancelButton
		'
		Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CancelButton.Location = New System.Drawing.Point(339, 408)
		Me.CancelButton.Name = "CancelButton"
		Me.CancelButton.Size = New System.Drawing.Size(75, 23)
		Me.CancelButton.TabIndex = 15
		Me.CancelButton.Text = "C&ancel"
		Me.CancelButton.UseVisualStyleBackColor = True
		'
		'TitleLabel
		'
		Me.TitleLabel.BackColor = System.Drawing.SystemColors.Control
		Me.TitleLabel.Location = New System.Drawing.Point(-2, 0)
		Me.TitleLabel.Name = "TitleLabel"
		Me.TitleLabel.Size = New System.Drawing.Size(422, 32)
		Me.TitleLabel.TabIndex = 93
		Me.TitleLabel.Text = " Lookup Additional Columns"
		'
		'FolderPanel
		'
		Me.FolderPanel.Controls.Add(Me.SpecificDataGridView)
		Me.FolderPanel.Controls.Add(Me.Label2)
		Me.FolderPanel.Controls.Add(Me.lblSourceType)
		Me.FolderPanel.Controls.Add(Me.btnAddColumn)
		Me.FolderPanel.Controls.Add(Me.btnLibraryFields)
		Me.FolderPanel.Controls.Add(Me.Label1)
		Me.FolderPanel.Location = New System.Drawing.Point(3, 37)
		Me.FolderPanel.Name = "FolderPanel"
		Me.FolderPanel.Size = New System.Drawing.Size(417, 337)
		Me.FolderPanel.TabIndex = 109
		'
		'SpecificDataGridView
		'
		Me.SpecificDataGridView.AccessibleRole = System.Windows.Forms.AccessibleRole.None
		Me.SpecificDataGridView.AllowUserToResizeColumns = False
		Me.SpecificDataGridView.AllowUserToResizeRows = False
		DataGridViewCellStyle24.BackColor = System.Drawing.Color.WhiteSmoke
		Me.SpecificDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle24
		Me.SpecificDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
		Me.SpecificDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.SpecificDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Source, Me.Destination, Me.DNE})
		DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
		DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle25.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle25.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
		DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Highlight
		DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.SpecificDataGridView.DefaultCellStyle = DataGridViewCellStyle25
		Me.SpecificDataGridView.GridColor = System.Drawing.SystemColors.Control
		Me.SpecificDataGridView.Location = New System.Drawing.Point(3, 47)
		Me.SpecificDataGridView.MultiSelect = False
		Me.SpecificDataGridView.Name = "SpecificDataGridView"
		Me.SpecificDataGridView.RowHeadersVisible = False
		DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
		Me.SpecificDataGridView.RowsDefaultCellStyle = DataGridViewCellStyle23
		Me.SpecificDataGridView.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
		Me.SpecificDataGridView.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.SpecificDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.SpecificDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.SpecificDataGridView.Size = New System.Drawing.Size(411, 287)
		Me.SpecificDataGridView.StandardTab = True
		Me.SpecificDataGridView.TabIndex = 108
		'
		'Source
		'
		Me.Source.HeaderText = "Value"
		Me.Source.Name = "Source"
		Me.Source.Width = 150
		'
		'Destination
		'
		Me.Destination.HeaderText = "Destination"
		Me.Destination.Name = "Destination"
		Me.Destination.Width = 150
		'
		'DNE
		'
		Me.DNE.HeaderText = "Specify Action"
		Me.DNE.Name = "DNE"
		Me.DNE.Width = 145
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(80, 23)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(79, 18)
		Me.Label2.TabIndex = 107
		Me.Label2.Text = "Library Column"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblSourceType
		'
		Me.lblSourceType.Location = New System.Drawing.Point(3, 23)
		Me.lblSourceType.Name = "lblSourceType"
		Me.lblSourceType.Size = New System.Drawing.Size(71, 18)
		Me.lblSourceType.TabIndex = 55
		Me.lblSourceType.Text = "Metadata "
		Me.lblSourceType.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'btnAddColumn
		'
		Me.btnAddColumn.Location = New System.Drawing.Point(367, 18)
		Me.btnAddColumn.Name = "btnAddColumn"
		Me.btnAddColumn.Size = New System.Drawing.Size(47, 23)
		Me.btnAddColumn.TabIndex = 9
		Me.btnAddColumn.Text = "Add"
		Me.btnAddColumn.UseVisualStyleBackColor = True
		Me.btnAddColumn.Visible = False
		'
		'btnLibraryFields
		'
		Me.btnLibraryFields.Location = New System.Drawing.Point(314, 18)
		Me.btnLibraryFields.Name = "btnLibraryFields"
		Me.btnLibraryFields.Size = New System.Drawing.Size(47, 23)
		Me.btnLibraryFields.TabIndex = 8
		Me.btnLibraryFields.Text = "Value"
		Me.btnLibraryFields.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(-3, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(160, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Specify Addtional Columns"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.ForeColor = System.Drawing.Color.Blue
		Me.Label5.Location = New System.Drawing.Point(342, 377)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(78, 13)
		Me.Label5.TabIndex = 106
		Me.Label5.Text = "Add Column >>"
		'
		'GroupBox3
		'
		Me.GroupBox3.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.GroupBox3.Location = New System.Drawing.Point(-14, 399)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(448, 3)
		Me.GroupBox3.TabIndex = 110
		Me.GroupBox3.TabStop = False
		'
		'lblMessage
		'
		Me.lblMessage.AutoSize = True
		Me.lblMessage.ForeColor = System.Drawing.Color.DarkRed
		Me.lblMessage.Location = New System.Drawing.Point(6, 383)
		Me.lblMessage.Name = "lblMessage"
		Me.lblMessage.Size = New System.Drawing.Size(0, 13)
		Me.lblMessage.TabIndex = 111
		'
		'AddSpecificValue
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(423, 436)
		Me.Controls.Add(Me.lblMessage)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.FolderPanel)
		Me.Controls.Add(Me.TitleLabel)
		Me.Controls.Add(Me.OKButton)
		Me.Controls.Add(Me.CancelButton)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Label3)
		Me.Name = "AddSpecificValue"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Additional Columns"
		Me.FolderPanel.ResumeLayout(False)
		Me.FolderPanel.PerformLayout()
		CType(Me.SpecificDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents FolderPanel As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblSourceType As System.Windows.Forms.Label
    Friend WithEvents btnAddColumn As System.Windows.Forms.Button
    Friend WithEvents btnLibraryFields As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SpecificDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents Source As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Destination As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DNE As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
