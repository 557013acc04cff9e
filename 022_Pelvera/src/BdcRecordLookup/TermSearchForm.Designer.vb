Imports System.ComponentModel
Imports System.Windows.Forms

Namespace BdcRecordLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TermSearchForm
    Inherits Form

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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TermSearchForm))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.TermSearchLabel = New System.Windows.Forms.Label()
        Me.TermSearchBox = New System.Windows.Forms.TextBox()
        Me.TermSearchButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TermRecordsDatagridView = New System.Windows.Forms.DataGridView()
        Me.TermLabelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TermPathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BannerPanel.SuspendLayout()
        CType(Me.TermRecordsDatagridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(392, 52)
        Me.BannerPanel.TabIndex = 75
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(379, 42)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Select a record from the below list which contains the term you need to choose, y" & _
            "ou can also use search options available to search the term which fits your need" & _
            "s"
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 48)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(392, 4)
        Me.Sep1.TabIndex = 0
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox3"
        '
        'TermSearchLabel
        '
        Me.TermSearchLabel.AutoSize = True
        Me.TermSearchLabel.Location = New System.Drawing.Point(6, 61)
        Me.TermSearchLabel.Name = "TermSearchLabel"
        Me.TermSearchLabel.Size = New System.Drawing.Size(35, 13)
        Me.TermSearchLabel.TabIndex = 76
        Me.TermSearchLabel.Text = "Find :"
        '
        'TermSearchBox
        '
        Me.TermSearchBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TermSearchBox.Location = New System.Drawing.Point(56, 58)
        Me.TermSearchBox.Name = "TermSearchBox"
        Me.TermSearchBox.Size = New System.Drawing.Size(292, 21)
        Me.TermSearchBox.TabIndex = 77
        '
        'TermSearchButton
        '
        Me.TermSearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TermSearchButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.TermSearchButton.Image = CType(resources.GetObject("TermSearchButton.Image"), System.Drawing.Image)
        Me.TermSearchButton.Location = New System.Drawing.Point(354, 58)
        Me.TermSearchButton.Name = "TermSearchButton"
        Me.TermSearchButton.Size = New System.Drawing.Size(26, 20)
        Me.TermSearchButton.TabIndex = 78
        Me.TermSearchButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(305, 394)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 81
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Enabled = False
        Me.OKButton.Location = New System.Drawing.Point(224, 394)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 80
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(53, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(228, 13)
        Me.Label1.TabIndex = 83
        Me.Label1.Text = "Select an entry and click on OK to choose."
        '
        'TermRecordsDatagridView
        '
        Me.TermRecordsDatagridView.AllowUserToAddRows = False
        Me.TermRecordsDatagridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.TermRecordsDatagridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.TermRecordsDatagridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TermRecordsDatagridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.TermRecordsDatagridView.BackgroundColor = System.Drawing.SystemColors.Window
        Me.TermRecordsDatagridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TermRecordsDatagridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TermLabelColumn, Me.TermPathColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TermRecordsDatagridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.TermRecordsDatagridView.GridColor = System.Drawing.SystemColors.Control
        Me.TermRecordsDatagridView.Location = New System.Drawing.Point(12, 100)
        Me.TermRecordsDatagridView.MultiSelect = False
        Me.TermRecordsDatagridView.Name = "TermRecordsDatagridView"
        Me.TermRecordsDatagridView.ReadOnly = True
        Me.TermRecordsDatagridView.RowHeadersVisible = False
        Me.TermRecordsDatagridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
        Me.TermRecordsDatagridView.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.TermRecordsDatagridView.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        Me.TermRecordsDatagridView.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
        Me.TermRecordsDatagridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TermRecordsDatagridView.Size = New System.Drawing.Size(368, 287)
        Me.TermRecordsDatagridView.StandardTab = True
        Me.TermRecordsDatagridView.TabIndex = 84
        '
        'TermLabelColumn
        '
        Me.TermLabelColumn.HeaderText = "Label"
        Me.TermLabelColumn.Name = "TermLabelColumn"
        Me.TermLabelColumn.ReadOnly = True
        '
        'TermPathColumn
        '
        Me.TermPathColumn.HeaderText = "Path"
        Me.TermPathColumn.Name = "TermPathColumn"
        Me.TermPathColumn.ReadOnly = True
        Me.TermPathColumn.Width = 250
        '
        'TermSelectionDialog
        '
        Me.AcceptButton = Me.TermSearchButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 429)
        Me.Controls.Add(Me.TermRecordsDatagridView)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.TermSearchButton)
        Me.Controls.Add(Me.TermSearchBox)
        Me.Controls.Add(Me.TermSearchLabel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TermSelectionDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Terms"
        Me.BannerPanel.ResumeLayout(False)
        CType(Me.TermRecordsDatagridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents TermSearchLabel As System.Windows.Forms.Label
    Friend WithEvents TermSearchBox As System.Windows.Forms.TextBox
    Friend WithEvents TermSearchButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TermRecordsDatagridView As System.Windows.Forms.DataGridView
    Friend WithEvents TermLabelColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TermPathColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
