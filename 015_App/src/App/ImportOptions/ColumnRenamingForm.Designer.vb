Namespace App.ImportOptions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ColumnRenamingForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ColumnRenamingForm))
        Me.ColumnNameLabel = New System.Windows.Forms.Label()
        Me.AlternateColumnNameLabel = New System.Windows.Forms.Label()
        Me.ColumnNameTextBox = New System.Windows.Forms.TextBox()
        Me.AlternateColumnTextBox = New System.Windows.Forms.TextBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.ColumnRenamingListView = New System.Windows.Forms.ListView()
        Me.ColumnNameHeader = New System.Windows.Forms.ColumnHeader()
        Me.NewNameColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.SelectedColumnsComboBox = New System.Windows.Forms.ComboBox()
        Me.RemoveAllButton = New System.Windows.Forms.Button()
        Me.BannerTitleLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ContainerGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel2.SuspendLayout()
        Me.ContainerGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ColumnNameLabel
        '
        Me.ColumnNameLabel.AutoSize = True
        Me.ColumnNameLabel.Location = New System.Drawing.Point(24, 19)
        Me.ColumnNameLabel.Name = "ColumnNameLabel"
        Me.ColumnNameLabel.Size = New System.Drawing.Size(76, 13)
        Me.ColumnNameLabel.TabIndex = 0
        Me.ColumnNameLabel.Text = "Column Name:"
        '
        'AlternateColumnNameLabel
        '
        Me.AlternateColumnNameLabel.AutoSize = True
        Me.AlternateColumnNameLabel.Location = New System.Drawing.Point(24, 43)
        Me.AlternateColumnNameLabel.Name = "AlternateColumnNameLabel"
        Me.AlternateColumnNameLabel.Size = New System.Drawing.Size(62, 13)
        Me.AlternateColumnNameLabel.TabIndex = 3
        Me.AlternateColumnNameLabel.Text = "Alternate:"
        '
        'ColumnNameTextBox
        '
        Me.ColumnNameTextBox.Location = New System.Drawing.Point(106, 16)
        Me.ColumnNameTextBox.Name = "ColumnNameTextBox"
        Me.ColumnNameTextBox.Size = New System.Drawing.Size(228, 21)
        Me.ColumnNameTextBox.TabIndex = 1
        '
        'AlternateColumnTextBox
        '
        Me.AlternateColumnTextBox.Location = New System.Drawing.Point(106, 40)
        Me.AlternateColumnTextBox.Name = "AlternateColumnTextBox"
        Me.AlternateColumnTextBox.Size = New System.Drawing.Size(228, 21)
        Me.AlternateColumnTextBox.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.ImageIndex = 6
        Me.AddButton.ImageList = Me.AdvancedFilterImageList
        Me.AddButton.Location = New System.Drawing.Point(265, 67)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(69, 23)
        Me.AddButton.TabIndex = 5
        Me.AddButton.Text = "Add"
        Me.AddButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(6, "")
        '
        'RemoveButton
        '
        Me.RemoveButton.ImageIndex = 3
        Me.RemoveButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveButton.Location = New System.Drawing.Point(339, 120)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(32, 23)
        Me.RemoveButton.TabIndex = 7
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'ColumnRenamingListView
        '
        Me.ColumnRenamingListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnNameHeader, Me.NewNameColumnHeader})
        Me.ColumnRenamingListView.FullRowSelect = True
        Me.ColumnRenamingListView.HideSelection = False
        Me.ColumnRenamingListView.Location = New System.Drawing.Point(27, 99)
        Me.ColumnRenamingListView.Name = "ColumnRenamingListView"
        Me.ColumnRenamingListView.Size = New System.Drawing.Size(307, 120)
        Me.ColumnRenamingListView.TabIndex = 6
        Me.ColumnRenamingListView.UseCompatibleStateImageBehavior = False
        Me.ColumnRenamingListView.View = System.Windows.Forms.View.Details
        '
        'ColumnNameHeader
        '
        Me.ColumnNameHeader.Text = "Name"
        Me.ColumnNameHeader.Width = 156
        '
        'NewNameColumnHeader
        '
        Me.NewNameColumnHeader.Text = "Alternate Columns Names"
        Me.NewNameColumnHeader.Width = 118
        '
        'SelectedColumnsComboBox
        '
        Me.SelectedColumnsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SelectedColumnsComboBox.FormattingEnabled = True
        Me.SelectedColumnsComboBox.Items.AddRange(New Object() {"Title", "ID"})
        Me.SelectedColumnsComboBox.Location = New System.Drawing.Point(106, 16)
        Me.SelectedColumnsComboBox.Name = "SelectedColumnsComboBox"
        Me.SelectedColumnsComboBox.Size = New System.Drawing.Size(228, 21)
        Me.SelectedColumnsComboBox.Sorted = True
        Me.SelectedColumnsComboBox.TabIndex = 2
        Me.SelectedColumnsComboBox.Visible = False
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.ImageIndex = 5
        Me.RemoveAllButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveAllButton.Location = New System.Drawing.Point(339, 145)
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.Size = New System.Drawing.Size(32, 23)
        Me.RemoveAllButton.TabIndex = 8
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'BannerTitleLabel
        '
        Me.BannerTitleLabel.Location = New System.Drawing.Point(7, 5)
        Me.BannerTitleLabel.Name = "BannerTitleLabel"
        Me.BannerTitleLabel.Size = New System.Drawing.Size(366, 42)
        Me.BannerTitleLabel.TabIndex = 0
        Me.BannerTitleLabel.Text = "Specify the column(s) to be renamed and its new alternate names."
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(225, 286)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(69, 23)
        Me.OkButton.TabIndex = 2
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(299, 286)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(69, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.BannerTitleLabel)
        Me.Panel2.Location = New System.Drawing.Point(-3, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(380, 50)
        Me.Panel2.TabIndex = 0
        '
        'ContainerGroupBox
        '
        Me.ContainerGroupBox.Controls.Add(Me.SelectedColumnsComboBox)
        Me.ContainerGroupBox.Controls.Add(Me.AlternateColumnNameLabel)
        Me.ContainerGroupBox.Controls.Add(Me.RemoveAllButton)
        Me.ContainerGroupBox.Controls.Add(Me.ColumnNameTextBox)
        Me.ContainerGroupBox.Controls.Add(Me.ColumnRenamingListView)
        Me.ContainerGroupBox.Controls.Add(Me.AddButton)
        Me.ContainerGroupBox.Controls.Add(Me.AlternateColumnTextBox)
        Me.ContainerGroupBox.Controls.Add(Me.ColumnNameLabel)
        Me.ContainerGroupBox.Controls.Add(Me.RemoveButton)
        Me.ContainerGroupBox.Location = New System.Drawing.Point(-3, 47)
        Me.ContainerGroupBox.Name = "ContainerGroupBox"
        Me.ContainerGroupBox.Size = New System.Drawing.Size(380, 226)
        Me.ContainerGroupBox.TabIndex = 1
        Me.ContainerGroupBox.TabStop = False
        '
        'ColumnRenamingForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(376, 316)
        Me.Controls.Add(Me.ContainerGroupBox)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OkButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CopyColumnListRenamingForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alternate Columns Names"
        Me.Panel2.ResumeLayout(False)
        Me.ContainerGroupBox.ResumeLayout(False)
        Me.ContainerGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ColumnNameLabel As System.Windows.Forms.Label
    Friend WithEvents AlternateColumnNameLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AlternateColumnTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents ColumnRenamingListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnNameHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents NewNameColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents BannerTitleLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents SelectedColumnsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ContainerGroupBox As System.Windows.Forms.GroupBox
End Class
End Namespace
