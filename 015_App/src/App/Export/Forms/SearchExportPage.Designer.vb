Imports System.ComponentModel
Imports WizardViews
Namespace App.Export.Forms
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class SearchExportPage
        Inherits WizardPageBase


        'Required by the Windows Form Designer
        Private components As IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchExportPage))
            Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.DetailPanel = New System.Windows.Forms.Panel()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.RemoveAllButton = New System.Windows.Forms.Button()
            Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.RemoveButton = New System.Windows.Forms.Button()
            Me.ItemsToSearchGridPanel = New System.Windows.Forms.Panel()
            Me.ItemsToImportGrid = New System.Windows.Forms.DataGridView()
            Me.DestinationPathTextBox = New System.Windows.Forms.TextBox()
            Me.URLTextBox = New System.Windows.Forms.TextBox()
            Me.BrowseForSelectItemsDialogButton = New System.Windows.Forms.Button()
            Me.AddButton = New System.Windows.Forms.Button()
            Me.BrowseButton = New System.Windows.Forms.Button()
            Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
            Me.DestinationPathSelectorDialog = New System.Windows.Forms.FolderBrowserDialog()
            Me.ButtonImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.SNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.SourceDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.TitleColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DestinationDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FolderTraversalDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.FolderTraversalButtonColumn = New System.Windows.Forms.DataGridViewButtonColumn()
            Me.ItemTypeDataGridViewColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.DetailPanel.SuspendLayout()
            Me.ItemsToSearchGridPanel.SuspendLayout()
            CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'DetailPanel
            '
            Me.DetailPanel.Controls.Add(Me.Label1)
            Me.DetailPanel.Controls.Add(Me.RemoveAllButton)
            Me.DetailPanel.Controls.Add(Me.RemoveButton)
            Me.DetailPanel.Controls.Add(Me.ItemsToSearchGridPanel)
            Me.DetailPanel.Controls.Add(Me.DestinationPathTextBox)
            Me.DetailPanel.Controls.Add(Me.URLTextBox)
            Me.DetailPanel.Controls.Add(Me.BrowseForSelectItemsDialogButton)
            Me.DetailPanel.Controls.Add(Me.AddButton)
            Me.DetailPanel.Controls.Add(Me.BrowseButton)
            Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.DetailPanel.Location = New System.Drawing.Point(0, 0)
            Me.DetailPanel.Name = "DetailPanel"
            Me.DetailPanel.Size = New System.Drawing.Size(647, 395)
            Me.DetailPanel.TabIndex = 0
            '
            'Label1
            '
            Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(2, 324)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(176, 13)
            Me.Label1.TabIndex = 17
            Me.Label1.Text = "Double click on any cell to edit"
            '
            'RemoveAllButton
            '
            Me.RemoveAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.RemoveAllButton.ImageIndex = 5
            Me.RemoveAllButton.ImageList = Me.AdvancedFilterImageList
            Me.RemoveAllButton.Location = New System.Drawing.Point(591, 72)
            Me.RemoveAllButton.Name = "RemoveAllButton"
            Me.RemoveAllButton.Size = New System.Drawing.Size(28, 23)
            Me.RemoveAllButton.TabIndex = 8
            Me.ToolTip.SetToolTip(Me.RemoveAllButton, "Remove all")
            Me.RemoveAllButton.UseVisualStyleBackColor = True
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
            '
            'RemoveButton
            '
            Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.RemoveButton.ImageIndex = 3
            Me.RemoveButton.ImageList = Me.AdvancedFilterImageList
            Me.RemoveButton.Location = New System.Drawing.Point(591, 48)
            Me.RemoveButton.Name = "RemoveButton"
            Me.RemoveButton.Size = New System.Drawing.Size(28, 23)
            Me.RemoveButton.TabIndex = 7
            Me.ToolTip.SetToolTip(Me.RemoveButton, "Remove sharepoint folder")
            Me.RemoveButton.UseVisualStyleBackColor = True
            '
            'ItemsToSearchGridPanel
            '
            Me.ItemsToSearchGridPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ItemsToSearchGridPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.ItemsToSearchGridPanel.Controls.Add(Me.ItemsToImportGrid)
            Me.ItemsToSearchGridPanel.Location = New System.Drawing.Point(7, 48)
            Me.ItemsToSearchGridPanel.Name = "ItemsToSearchGridPanel"
            Me.ItemsToSearchGridPanel.Size = New System.Drawing.Size(578, 268)
            Me.ItemsToSearchGridPanel.TabIndex = 13
            '
            'ItemsToImportGrid
            '
            Me.ItemsToImportGrid.AllowUserToAddRows = False
            Me.ItemsToImportGrid.AllowUserToDeleteRows = False
            DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
            Me.ItemsToImportGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
            Me.ItemsToImportGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            Me.ItemsToImportGrid.BackgroundColor = System.Drawing.SystemColors.Window
            Me.ItemsToImportGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.ItemsToImportGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
            Me.ItemsToImportGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.ItemsToImportGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SNo, Me.SourceDataGridViewColumn, Me.TitleColumn, Me.DestinationDataGridViewColumn, Me.FolderTraversalDataGridViewColumn, Me.FolderTraversalButtonColumn, Me.ItemTypeDataGridViewColumn})
            DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
            DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
            DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle5.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
            DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.MenuBar
            DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
            Me.ItemsToImportGrid.DefaultCellStyle = DataGridViewCellStyle5
            Me.ItemsToImportGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ItemsToImportGrid.GridColor = System.Drawing.SystemColors.Control
            Me.ItemsToImportGrid.Location = New System.Drawing.Point(0, 0)
            Me.ItemsToImportGrid.MultiSelect = False
            Me.ItemsToImportGrid.Name = "ItemsToImportGrid"
            Me.ItemsToImportGrid.RowHeadersVisible = False
            Me.ItemsToImportGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
            DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
            DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
            DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
            Me.ItemsToImportGrid.RowsDefaultCellStyle = DataGridViewCellStyle6
            Me.ItemsToImportGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.ItemsToImportGrid.Size = New System.Drawing.Size(576, 266)
            Me.ItemsToImportGrid.StandardTab = True
            Me.ItemsToImportGrid.TabIndex = 6
            '
            'DestinationPathTextBox
            '
            Me.DestinationPathTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
            Me.DestinationPathTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
            Me.DestinationPathTextBox.Location = New System.Drawing.Point(389, 10)
            Me.DestinationPathTextBox.Name = "DestinationPathTextBox"
            Me.DestinationPathTextBox.Size = New System.Drawing.Size(196, 21)
            Me.DestinationPathTextBox.TabIndex = 4
            '
            'URLTextBox
            '
            Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
            Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
            Me.URLTextBox.Location = New System.Drawing.Point(90, 10)
            Me.URLTextBox.Name = "URLTextBox"
            Me.URLTextBox.Size = New System.Drawing.Size(214, 21)
            Me.URLTextBox.TabIndex = 2
            '
            'BrowseForSelectItemsDialogButton
            '
            Me.BrowseForSelectItemsDialogButton.FlatAppearance.BorderColor = System.Drawing.Color.Bisque
            Me.BrowseForSelectItemsDialogButton.FlatAppearance.BorderSize = 0
            Me.BrowseForSelectItemsDialogButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Bisque
            Me.BrowseForSelectItemsDialogButton.Location = New System.Drawing.Point(5, 8)
            Me.BrowseForSelectItemsDialogButton.Name = "BrowseForSelectItemsDialogButton"
            Me.BrowseForSelectItemsDialogButton.Size = New System.Drawing.Size(79, 23)
            Me.BrowseForSelectItemsDialogButton.TabIndex = 1
            Me.BrowseForSelectItemsDialogButton.Text = "Browse..."
            Me.ToolTip.SetToolTip(Me.BrowseForSelectItemsDialogButton, "Select items from SharePoint")
            Me.BalloonToolTip.SetToolTip(Me.BrowseForSelectItemsDialogButton, "Select items from SharePoint")
            Me.BrowseForSelectItemsDialogButton.UseVisualStyleBackColor = True
            '
            'AddButton
            '
            Me.AddButton.Location = New System.Drawing.Point(591, 8)
            Me.AddButton.Name = "AddButton"
            Me.AddButton.Size = New System.Drawing.Size(53, 23)
            Me.AddButton.TabIndex = 5
            Me.AddButton.Text = "Add"
            Me.ToolTip.SetToolTip(Me.AddButton, "Add SharePoint list or folder")
            Me.AddButton.UseVisualStyleBackColor = True
            '
            'BrowseButton
            '
            Me.BrowseButton.Location = New System.Drawing.Point(310, 8)
            Me.BrowseButton.Name = "BrowseButton"
            Me.BrowseButton.Size = New System.Drawing.Size(73, 23)
            Me.BrowseButton.TabIndex = 3
            Me.BrowseButton.Text = "Browse..."
            Me.ToolTip.SetToolTip(Me.BrowseButton, "Select a destination folder to export the files")
            Me.BrowseButton.UseVisualStyleBackColor = True
            '
            'ExternalMetadataFileSelectorDialog
            '
            Me.ExternalMetadataFileSelectorDialog.Filter = "XML files(*.xml)|*.xml"
            Me.ExternalMetadataFileSelectorDialog.Title = "Select a Metadata XML file"
            '
            'DestinationPathSelectorDialog
            '
            Me.DestinationPathSelectorDialog.Description = "Select a folder"
            '
            'ButtonImageList
            '
            Me.ButtonImageList.ImageStream = CType(resources.GetObject("ButtonImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ButtonImageList.TransparentColor = System.Drawing.Color.Magenta
            Me.ButtonImageList.Images.SetKeyName(0, "Add")
            '
            'BalloonToolTip
            '
            Me.BalloonToolTip.AutoPopDelay = 10000
            Me.BalloonToolTip.InitialDelay = 500
            Me.BalloonToolTip.IsBalloon = True
            Me.BalloonToolTip.ReshowDelay = 100
            Me.BalloonToolTip.ShowAlways = True
            Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
            Me.BalloonToolTip.ToolTipTitle = "Info"
            '
            'DataGridViewTextBoxColumn1
            '
            Me.DataGridViewTextBoxColumn1.DataPropertyName = "SNo"
            Me.DataGridViewTextBoxColumn1.HeaderText = "SNo"
            Me.DataGridViewTextBoxColumn1.Name = "SNo"
            Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
            Me.DataGridViewTextBoxColumn1.Visible = False
            Me.DataGridViewTextBoxColumn1.Width = 5
            '
            'DataGridViewTextBoxColumn2
            '
            Me.DataGridViewTextBoxColumn2.DataPropertyName = "URL"
            Me.DataGridViewTextBoxColumn2.HeaderText = "SharePoint Source URL"
            Me.DataGridViewTextBoxColumn2.Name = "SourceColumn"
            Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.DataGridViewTextBoxColumn2.Width = 300
            '
            'DataGridViewTextBoxColumn3
            '
            Me.DataGridViewTextBoxColumn3.DataPropertyName = "Title"
            Me.DataGridViewTextBoxColumn3.HeaderText = "Title"
            Me.DataGridViewTextBoxColumn3.Name = "TitleColumn"
            Me.DataGridViewTextBoxColumn3.Visible = False
            Me.DataGridViewTextBoxColumn3.Width = 10
            '
            'DataGridViewTextBoxColumn4
            '
            Me.DataGridViewTextBoxColumn4.DataPropertyName = "Destination"
            Me.DataGridViewTextBoxColumn4.HeaderText = "Destination Path"
            Me.DataGridViewTextBoxColumn4.Name = "DetinationDataGridViewColumn"
            Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.DataGridViewTextBoxColumn4.Width = 275
            '
            'DataGridViewTextBoxColumn5
            '
            Me.DataGridViewTextBoxColumn5.DataPropertyName = "IsFolderTraversal"
            Me.DataGridViewTextBoxColumn5.HeaderText = "IsFolderTraversal"
            Me.DataGridViewTextBoxColumn5.Name = "FolderTraversalDataGridViewColumn"
            Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.DataGridViewTextBoxColumn5.Visible = False
            Me.DataGridViewTextBoxColumn5.Width = 10
            '
            'DataGridViewTextBoxColumn6
            '
            Me.DataGridViewTextBoxColumn6.DataPropertyName = "ItemType"
            Me.DataGridViewTextBoxColumn6.HeaderText = "ItemType"
            Me.DataGridViewTextBoxColumn6.Name = "ItemTypeDataGridViewColumn"
            Me.DataGridViewTextBoxColumn6.Visible = False
            Me.DataGridViewTextBoxColumn6.Width = 5
            '
            'SNo
            '
            Me.SNo.DataPropertyName = "SNo"
            Me.SNo.HeaderText = "SNo"
            Me.SNo.Name = "SNo"
            Me.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
            Me.SNo.Visible = False
            Me.SNo.Width = 5
            '
            'SourceDataGridViewColumn
            '
            Me.SourceDataGridViewColumn.DataPropertyName = "URL"
            Me.SourceDataGridViewColumn.HeaderText = "SharePoint Source URL"
            Me.SourceDataGridViewColumn.Name = "SourceDataGridViewColumn"
            Me.SourceDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.SourceDataGridViewColumn.Width = 300
            '
            'TitleColumn
            '
            Me.TitleColumn.DataPropertyName = "Title"
            Me.TitleColumn.HeaderText = "Title"
            Me.TitleColumn.Name = "TitleColumn"
            Me.TitleColumn.Visible = False
            Me.TitleColumn.Width = 10
            '
            'DestinationDataGridViewColumn
            '
            Me.DestinationDataGridViewColumn.DataPropertyName = "Destination"
            Me.DestinationDataGridViewColumn.HeaderText = "Destination Path"
            Me.DestinationDataGridViewColumn.Name = "DestinationDataGridViewColumn"
            Me.DestinationDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.DestinationDataGridViewColumn.Width = 275
            '
            'FolderTraversalDataGridViewColumn
            '
            Me.FolderTraversalDataGridViewColumn.DataPropertyName = "IsFolderTraversal"
            Me.FolderTraversalDataGridViewColumn.HeaderText = "IsFolderTraversal"
            Me.FolderTraversalDataGridViewColumn.Name = "FolderTraversalDataGridViewColumn"
            Me.FolderTraversalDataGridViewColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
            Me.FolderTraversalDataGridViewColumn.Visible = False
            Me.FolderTraversalDataGridViewColumn.Width = 10
            '
            'FolderTraversalButtonColumn
            '
            Me.FolderTraversalButtonColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
            Me.FolderTraversalButtonColumn.DataPropertyName = "IsIncludeInFolderTraversal"
            Me.FolderTraversalButtonColumn.HeaderText = ""
            Me.FolderTraversalButtonColumn.MinimumWidth = 3
            Me.FolderTraversalButtonColumn.Name = "FolderTraversalButtonColumn"
            Me.FolderTraversalButtonColumn.Visible = False
            Me.FolderTraversalButtonColumn.Width = 10
            '
            'ItemTypeDataGridViewColumn
            '
            Me.ItemTypeDataGridViewColumn.DataPropertyName = "ItemType"
            Me.ItemTypeDataGridViewColumn.HeaderText = "ItemType"
            Me.ItemTypeDataGridViewColumn.Name = "ItemTypeDataGridViewColumn"
            Me.ItemTypeDataGridViewColumn.Visible = False
            Me.ItemTypeDataGridViewColumn.Width = 5
            '
            'SharePointListExporting
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.DetailPanel)
            Me.Description = "Specify a SharePoint list or folder to export"
            Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "SharePointListExporting"
            Me.Size = New System.Drawing.Size(647, 395)
            Me.Title = "Specify export source"
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.DetailPanel.ResumeLayout(False)
            Me.DetailPanel.PerformLayout()
            Me.ItemsToSearchGridPanel.ResumeLayout(False)
            CType(Me.ItemsToImportGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents DetailPanel As System.Windows.Forms.Panel
        Friend WithEvents BrowseButton As System.Windows.Forms.Button
        Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
        Friend WithEvents AddButton As System.Windows.Forms.Button
        Friend WithEvents DestinationPathSelectorDialog As System.Windows.Forms.FolderBrowserDialog
        Friend WithEvents BrowseForSelectItemsDialogButton As System.Windows.Forms.Button
        Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
        Friend WithEvents ButtonImageList As System.Windows.Forms.ImageList
        Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
        Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
        Private WithEvents URLTextBox As System.Windows.Forms.TextBox
        Friend WithEvents DestinationPathTextBox As System.Windows.Forms.TextBox
        Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
        Friend WithEvents RemoveButton As System.Windows.Forms.Button
        Friend WithEvents ItemsToSearchGridPanel As System.Windows.Forms.Panel
        Friend WithEvents ItemsToImportGrid As System.Windows.Forms.DataGridView
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents TitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents FolderTraversalDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents FolderTraversalButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
        Friend WithEvents ItemTypeDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    End Class
End Namespace
