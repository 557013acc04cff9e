Imports AllListUpdatingWizard

Namespace BdcRecordLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecordSearchForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RecordSearchForm))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.FilterCombobox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FindValueTextBox = New System.Windows.Forms.TextBox
        Me.SearchButton = New System.Windows.Forms.Button
        Me.ActivityLogImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BDCRecordsDatagridView = New System.Windows.Forms.DataGridView
        Me.MatchedRecordLabel = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        CType(Me.BDCRecordsDatagridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FilterCombobox
        '
        Me.FilterCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FilterCombobox.FormattingEnabled = True
        Me.FilterCombobox.Location = New System.Drawing.Point(47, 39)
        Me.FilterCombobox.Name = ResourceStrings.dpi()
        Me.FilterCombobox.Size = New System.Drawing.Size(121, 21)
        Me.FilterCombobox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label1.Image = CType(resources.GetObject(ResourceStrings.dpj()), System.Drawing.Image)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(1, 2)
        Me.Label1.Name = ResourceStrings.М()
        Me.Label1.Size = New System.Drawing.Size(799, 32)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = ResourceStrings.dpk()
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(-1, 29)
        Me.GroupBox1.Name = ResourceStrings.bsl()
        Me.GroupBox1.Size = New System.Drawing.Size(802, 5)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = ResourceStrings.Ш()
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = ResourceStrings.dpl()
        '
        'FindValueTextBox
        '
        Me.FindValueTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindValueTextBox.Location = New System.Drawing.Point(174, 40)
        Me.FindValueTextBox.Name = ResourceStrings.dpm()
        Me.FindValueTextBox.Size = New System.Drawing.Size(589, 21)
        Me.FindValueTextBox.TabIndex = 4
        '
        'SearchButton
        '
        Me.SearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SearchButton.Image = CType(resources.GetObject(ResourceStrings.dpn()), System.Drawing.Image)
        Me.SearchButton.Location = New System.Drawing.Point(766, 40)
        Me.SearchButton.Name = ResourceStrings.dpo()
        Me.SearchButton.Size = New System.Drawing.Size(26, 20)
        Me.SearchButton.TabIndex = 5
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'ActivityLogImageList
        '
        Me.ActivityLogImageList.ImageStream = CType(resources.GetObject(ResourceStrings.dpp()), System.Windows.Forms.ImageListStreamer)
        Me.ActivityLogImageList.TransparentColor = System.Drawing.Color.White
        Me.ActivityLogImageList.Images.SetKeyName(0, "")
        Me.ActivityLogImageList.Images.SetKeyName(1, "")
        Me.ActivityLogImageList.Images.SetKeyName(2, ResourceStrings.dpq())
        Me.ActivityLogImageList.Images.SetKeyName(3, ResourceStrings.dpr())
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Enabled = False
        Me.OKButton.Location = New System.Drawing.Point(637, 413)
        Me.OKButton.Name = ResourceStrings.cvm()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 7
        Me.OKButton.Text = ResourceStrings.cwj()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(718, 413)
        Me.CancelButton.Name = ResourceStrings.cvn()
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = ResourceStrings.cwi()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'BDCRecordsDatagridView
        '
        Me.BDCRecordsDatagridView.AllowUserToAddRows = False
        Me.BDCRecordsDatagridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.White
        Me.BDCRecordsDatagridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.BDCRecordsDatagridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BDCRecordsDatagridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.BDCRecordsDatagridView.BackgroundColor = System.Drawing.SystemColors.Window
        Me.BDCRecordsDatagridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BDCRecordsDatagridView.DefaultCellStyle = DataGridViewCellStyle5
        Me.BDCRecordsDatagridView.GridColor = System.Drawing.SystemColors.Control
        Me.BDCRecordsDatagridView.Location = New System.Drawing.Point(13, 89)
        Me.BDCRecordsDatagridView.MultiSelect = False
        Me.BDCRecordsDatagridView.Name = ResourceStrings.dps()
        Me.BDCRecordsDatagridView.ReadOnly = True
        Me.BDCRecordsDatagridView.RowHeadersVisible = False
        Me.BDCRecordsDatagridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.White
        Me.BDCRecordsDatagridView.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.BDCRecordsDatagridView.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        Me.BDCRecordsDatagridView.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
        Me.BDCRecordsDatagridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.BDCRecordsDatagridView.Size = New System.Drawing.Size(780, 286)
        Me.BDCRecordsDatagridView.StandardTab = True
        Me.BDCRecordsDatagridView.TabIndex = 9
        '
        'MatchedRecordLabel
        '
        Me.MatchedRecordLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MatchedRecordLabel.AutoSize = True
        Me.MatchedRecordLabel.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MatchedRecordLabel.Location = New System.Drawing.Point(12, 381)
        Me.MatchedRecordLabel.Name = ResourceStrings.dpt()
        Me.MatchedRecordLabel.Size = New System.Drawing.Size(103, 13)
        Me.MatchedRecordLabel.TabIndex = 10
        Me.MatchedRecordLabel.Text = ResourceStrings.dpu()
        Me.MatchedRecordLabel.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(171, 69)
        Me.Label3.Name = ResourceStrings.м()
        Me.Label3.Size = New System.Drawing.Size(202, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = ResourceStrings.dpv()
        '
        'RecordSearchForm
        '
        Me.AcceptButton = Me.SearchButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 446)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MatchedRecordLabel)
        Me.Controls.Add(Me.BDCRecordsDatagridView)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.FindValueTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FilterCombobox)
        Me.Font = New System.Drawing.Font(ResourceStrings.Л(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(808, 480)
        Me.Name = ResourceStrings.doy()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.dpw()
        CType(Me.BDCRecordsDatagridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FilterCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FindValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ActivityLogImageList As System.Windows.Forms.ImageList
    Friend WithEvents BDCRecordsDatagridView As System.Windows.Forms.DataGridView
    Friend WithEvents MatchedRecordLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
