Namespace CredentialDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValidationDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValidationDialog))
        Me.Sep1 = New System.Windows.Forms.GroupBox()
        Me.Seperator1 = New System.Windows.Forms.GroupBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ValidateButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ItemsListBox = New System.Windows.Forms.CheckedListBox()
        Me.ValidatorimageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ColumnsComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ErrorGridView = New SharedControls.ErrorDataGrid()
        Me.Formula = New SharedControls.FormulaColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Remarks = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 36)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(594, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(594, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(515, 7)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.Label2)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(594, 40)
        Me.BannerPanel.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(587, 33)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Select items in the File Location Column. Select column from the drop down to per" & _
            "form the validation. This step is necessary to prevent the unforeseen circumstan" & _
            "ce of the source file being moved before the destination file is updated."
        '
        'ValidateButton
        '
        Me.ValidateButton.Location = New System.Drawing.Point(132, 253)
        Me.ValidateButton.Name = "ValidateButton"
        Me.ValidateButton.Size = New System.Drawing.Size(75, 23)
        Me.ValidateButton.TabIndex = 2
        Me.ValidateButton.Text = "Validate"
        Me.ValidateButton.UseVisualStyleBackColor = True
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 277)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(594, 34)
        Me.ActionPanel.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ItemsListBox)
        Me.Panel1.Location = New System.Drawing.Point(6, 67)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(201, 180)
        Me.Panel1.TabIndex = 3
        '
        'ItemsListBox
        '
        Me.ItemsListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemsListBox.FormattingEnabled = True
        Me.ItemsListBox.HorizontalScrollbar = True
        Me.ItemsListBox.Location = New System.Drawing.Point(0, 0)
        Me.ItemsListBox.Name = "ItemsListBox"
        Me.ItemsListBox.ScrollAlwaysVisible = True
        Me.ItemsListBox.Size = New System.Drawing.Size(201, 180)
        Me.ItemsListBox.TabIndex = 0
        '
        'ValidatorimageList
        '
        Me.ValidatorimageList.ImageStream = CType(resources.GetObject("ValidatorimageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ValidatorimageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ValidatorimageList.Images.SetKeyName(0, "Error.bmp")
        Me.ValidatorimageList.Images.SetKeyName(1, "tik.gif")
        Me.ValidatorimageList.Images.SetKeyName(2, "Warning.bmp")
        Me.ValidatorimageList.Images.SetKeyName(3, "test.bmp")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 250)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Validation Results"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Cell Values from Column"
        '
        'ColumnsComboBox
        '
        Me.ColumnsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColumnsComboBox.FormattingEnabled = True
        Me.ColumnsComboBox.Location = New System.Drawing.Point(301, 43)
        Me.ColumnsComboBox.Name = "ColumnsComboBox"
        Me.ColumnsComboBox.Size = New System.Drawing.Size(188, 21)
        Me.ColumnsComboBox.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(210, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Compare With"
        '
        'ErrorGridView
        '
        Me.ErrorGridView.AllowUserToAddRows = False
        Me.ErrorGridView.AllowUserToDeleteRows = False
        Me.ErrorGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.ErrorGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Formula, Me.Value, Me.Remarks})
        Me.ErrorGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ErrorGridView.ImageList = Me.ValidatorimageList
        Me.ErrorGridView.Location = New System.Drawing.Point(213, 67)
        Me.ErrorGridView.Name = "ErrorGridView"
        Me.ErrorGridView.RowHeadersVisible = False
        Me.ErrorGridView.Size = New System.Drawing.Size(374, 209)
        Me.ErrorGridView.TabIndex = 4
        '
        'Formula
        '
        Me.Formula.EllipsisBackColorPath = Nothing
        Me.Formula.HeaderText = "Path (Column : File Location)"
        Me.Formula.Name = "Formula"
        Me.Formula.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        Me.Value.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Remarks
        '
        Me.Remarks.HeaderText = "Remarks"
        Me.Remarks.Name = "Remarks"
        Me.Remarks.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ValidationDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(594, 311)
        Me.Controls.Add(Me.ColumnsComboBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ErrorGridView)
        Me.Controls.Add(Me.ValidateButton)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EA_FormulaValidator"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formula Validator"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.ErrorGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ValidateButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ItemsListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents ErrorGridView As SharedControls.ErrorDataGrid
    Private WithEvents ValidatorimageList As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Formula As SharedControls.FormulaColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Remarks As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColumnsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
