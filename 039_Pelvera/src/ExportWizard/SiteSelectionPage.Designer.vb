Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SiteSelectionPage
    Inherits WizardViews.WizardPageBase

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

    Friend WithEvents ConfigureButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents FirstColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThirdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FourthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContentGrid As System.Windows.Forms.DataGridView
    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ConfigureButton = New System.Windows.Forms.Button
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.FirstColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SecondColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ThirdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FourthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ContentGrid = New System.Windows.Forms.DataGridView
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConfigureButton
        '
        Me.ConfigureButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigureButton.Location = New System.Drawing.Point(492, 7)
        Me.ConfigureButton.Name = Strings2.ConfigureButtonName()
        Me.ConfigureButton.Size = New System.Drawing.Size(90, 23)
        Me.ConfigureButton.TabIndex = 0
        Me.ConfigureButton.Text = Strings2.ConfigureButtonText()
        Me.ConfigureButton.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.ConfigureButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 217)
        Me.ButtonPanel.Name = Strings2.ButtonPanelName()
        Me.ButtonPanel.Size = New System.Drawing.Size(582, 30)
        Me.ButtonPanel.TabIndex = 4
        '
        'FirstColumn
        '
        Me.FirstColumn.DataPropertyName = Strings2.FirstColumnField()
        Me.FirstColumn.HeaderText = Strings2.FirstColumnField()
        Me.FirstColumn.Name = Strings2.FirstColumnName()
        Me.FirstColumn.ReadOnly = True
        '
        'SecondColumn
        '
        Me.SecondColumn.DataPropertyName = Strings2.SecondColumnField()
        Me.SecondColumn.HeaderText = Strings2.SecondColumnField()
        Me.SecondColumn.Name = Strings2.SecondColumnName()
        Me.SecondColumn.ReadOnly = True
        '
        'ThirdColumn
        '
        Me.ThirdColumn.DataPropertyName = Strings2.ThirdColumnField()
        Me.ThirdColumn.HeaderText = Strings2.ThirdColumnField()
        Me.ThirdColumn.Name = Strings2.ThirdColumnName()
        Me.ThirdColumn.ReadOnly = True
        '
        'FourthColumn
        '
        Me.FourthColumn.DataPropertyName = Strings2.FourthColumnField()
        Me.FourthColumn.HeaderText = Strings2.FourthColumnField()
        Me.FourthColumn.Name = Strings2.SourceSiteKey()
        Me.FourthColumn.ReadOnly = True
        '
        'ContentGrid
        '
        Me.ContentGrid.AllowUserToAddRows = False
        Me.ContentGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ContentGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.ContentGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.ContentGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font(Strings2.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContentGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.ContentGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ContentGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FourthColumn, Me.ThirdColumn, Me.SecondColumn, Me.FirstColumn})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font(Strings2.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContentGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.ContentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGrid.GridColor = System.Drawing.SystemColors.Control
        Me.ContentGrid.Location = New System.Drawing.Point(0, 0)
        Me.ContentGrid.MultiSelect = False
        Me.ContentGrid.Name = Strings2.ContentGridName()
        Me.ContentGrid.ReadOnly = True
        Me.ContentGrid.RowHeadersVisible = False
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ContentGrid.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.ContentGrid.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.ContentGrid.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ContentGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ContentGrid.Size = New System.Drawing.Size(582, 217)
        Me.ContentGrid.StandardTab = True
        Me.ContentGrid.TabIndex = 3
        '
        'SiteSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentGrid)
        Me.Controls.Add(Me.ButtonPanel)
        Me.SetTitle(Strings2.PageTitle())
        Me.Font = New System.Drawing.Font(Strings2.DefaultFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = Strings2.PageName()
        Me.Size = New System.Drawing.Size(582, 247)
        Me.SetDescription(Strings2.PageDescription())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
