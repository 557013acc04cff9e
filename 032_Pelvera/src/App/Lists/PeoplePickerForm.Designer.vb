Imports System.Windows.Forms
Imports SharePointDefinition

Namespace App.Lists
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PeoplePickerForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PeoplePickerForm))
        Me.PickerListView = New System.Windows.Forms.ListView()
        Me.PickerMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PeopleListView = New System.Windows.Forms.ListView()
        Me.AccountNameHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DisplayNameHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EmailHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TitleHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DepartmentHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PeopleImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.FindLabel = New System.Windows.Forms.Label()
        Me.FindPeopleTextBox = New System.Windows.Forms.TextBox()
        Me.DiscardButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.RowCountLabel1 = New System.Windows.Forms.Label()
        Me.ContainerPanel = New System.Windows.Forms.Panel()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.RowCountLabel2 = New System.Windows.Forms.Label()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.PickerMenuStrip.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'PickerListView
        '
        Me.PickerListView.AllowDrop = True
        Me.PickerListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PickerListView.ContextMenuStrip = Me.PickerMenuStrip
        Me.PickerListView.Font = New System.Drawing.Font(ResourceStrings.Segoe_UI(), 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PickerListView.Location = New System.Drawing.Point(0, 32)
        Me.PickerListView.Name = ResourceStrings.PickerListView()
        Me.PickerListView.Size = New System.Drawing.Size(428, 57)
        Me.PickerListView.TabIndex = 22
        Me.PickerListView.UseCompatibleStateImageBehavior = False
        Me.PickerListView.View = System.Windows.Forms.View.List
        '
        'PickerMenuStrip
        '
        Me.PickerMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveToolStripMenuItem})
        Me.PickerMenuStrip.Name = ResourceStrings.PickerMenuStrip()
        Me.PickerMenuStrip.Size = New System.Drawing.Size(125, 26)
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = ResourceStrings.RemoveToolStripMenuItem()
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.RemoveToolStripMenuItem.Text = ResourceStrings.Remove()
        '
        'PeopleListView
        '
        Me.PeopleListView.AllowColumnReorder = True
        Me.PeopleListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.AccountNameHeader, Me.DisplayNameHeader, Me.EmailHeader, Me.TitleHeader, Me.DepartmentHeader})
        Me.PeopleListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PeopleListView.FullRowSelect = True
        Me.PeopleListView.HideSelection = False
        Me.PeopleListView.Location = New System.Drawing.Point(0, 0)
        Me.PeopleListView.Name = ResourceStrings.PeopleListView()
        Me.PeopleListView.Size = New System.Drawing.Size(428, 233)
        Me.PeopleListView.SmallImageList = Me.PeopleImageList
        Me.PeopleListView.TabIndex = 18
        Me.PeopleListView.Tag = ""
        Me.PeopleListView.TileSize = New System.Drawing.Size(1, 1)
        Me.PeopleListView.UseCompatibleStateImageBehavior = False
        Me.PeopleListView.View = System.Windows.Forms.View.Details
        '
        'AccountNameHeader
        '
        Me.AccountNameHeader.Text = ResourceStrings.Account()
        Me.AccountNameHeader.Width = 200
        '
        'DisplayNameHeader
        '
        Me.DisplayNameHeader.Text = ResourceStrings.DisplayName()
        Me.DisplayNameHeader.Width = 200
        '
        'EmailHeader
        '
        Me.EmailHeader.Text = ResourceStrings.Email()
        Me.EmailHeader.Width = 200
        '
        'TitleHeader
        '
        Me.TitleHeader.Text = ResourceStrings.Title()
        Me.TitleHeader.Width = 100
        '
        'DepartmentHeader
        '
        Me.DepartmentHeader.Text = ResourceStrings.Department()
        Me.DepartmentHeader.Width = 100
        '
        'PeopleImageList
        '
        Me.PeopleImageList.ImageStream = CType(resources.GetObject(ResourceStrings.PeopleImageList_ImageStream()), System.Windows.Forms.ImageListStreamer)
        Me.PeopleImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PeopleImageList.Images.SetKeyName(0, ResourceStrings.Group_ico())
        Me.PeopleImageList.Images.SetKeyName(1, ResourceStrings.SG_ICO())
        Me.PeopleImageList.Images.SetKeyName(2, ResourceStrings.Contact_ico())
        Me.PeopleImageList.Images.SetKeyName(3, ResourceStrings.Books())
        Me.PeopleImageList.Images.SetKeyName(4, ResourceStrings.applicationTask())
        Me.PeopleImageList.Images.SetKeyName(5, ResourceStrings.DL_ICO())
        Me.PeopleImageList.Images.SetKeyName(6, ResourceStrings.Workflow())
        '
        'FindLabel
        '
        Me.FindLabel.AutoSize = True
        Me.FindLabel.Location = New System.Drawing.Point(3, 46)
        Me.FindLabel.Name = ResourceStrings.FindLabel()
        Me.FindLabel.Size = New System.Drawing.Size(66, 13)
        Me.FindLabel.TabIndex = 25
        Me.FindLabel.Text = ResourceStrings.Find()
        '
        'FindPeopleTextBox
        '
        Me.FindPeopleTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindPeopleTextBox.Location = New System.Drawing.Point(70, 43)
        Me.FindPeopleTextBox.Name = ResourceStrings.FindPeopleTextBox()
        Me.FindPeopleTextBox.Size = New System.Drawing.Size(332, 21)
        Me.FindPeopleTextBox.TabIndex = 15
        '
        'DiscardButton
        '
        Me.DiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscardButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DiscardButton.Location = New System.Drawing.Point(359, 414)
        Me.DiscardButton.Name = ResourceStrings.DiscardButton()
        Me.DiscardButton.Size = New System.Drawing.Size(75, 23)
        Me.DiscardButton.TabIndex = 21
        Me.DiscardButton.Text = ResourceStrings.Cancel()
        Me.DiscardButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(278, 414)
        Me.OKButton.Name = ResourceStrings.OKButton()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 20
        Me.OKButton.Text = ResourceStrings.OK()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddButton.ImageList = Me.PeopleImageList
        Me.AddButton.Location = New System.Drawing.Point(353, 3)
        Me.AddButton.Name = ResourceStrings.AddButton()
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 19
        Me.AddButton.Text = ResourceStrings.Add()
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(3, 4)
        Me.BannerLabel.Name = ResourceStrings.BannerLabel()
        Me.BannerLabel.Size = New System.Drawing.Size(431, 27)
        Me.BannerLabel.TabIndex = 27
        Me.BannerLabel.Text = ResourceStrings.BannerMessage()
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(67, 67)
        Me.ExampleLabel.Name = ResourceStrings.ExampleLabel()
        Me.ExampleLabel.Size = New System.Drawing.Size(274, 13)
        Me.ExampleLabel.TabIndex = 28
        Me.ExampleLabel.Text = ResourceStrings.Example_eg()
        '
        'RowCountLabel1
        '
        Me.RowCountLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RowCountLabel1.AutoSize = True
        Me.RowCountLabel1.Location = New System.Drawing.Point(5, 236)
        Me.RowCountLabel1.Name = ResourceStrings.RowCountLabel1()
        Me.RowCountLabel1.Size = New System.Drawing.Size(0, 13)
        Me.RowCountLabel1.TabIndex = 29
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ContainerPanel.Controls.Add(Me.PeopleListView)
        Me.ContainerPanel.Controls.Add(Me.RowCountLabel1)
        Me.ContainerPanel.Controls.Add(Me.BottomPanel)
        Me.ContainerPanel.Location = New System.Drawing.Point(6, 83)
        Me.ContainerPanel.Name = ResourceStrings.ContainerPanel()
        Me.ContainerPanel.Size = New System.Drawing.Size(428, 325)
        Me.ContainerPanel.TabIndex = 30
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.AddButton)
        Me.BottomPanel.Controls.Add(Me.PickerListView)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 233)
        Me.BottomPanel.Name = ResourceStrings.BottomPanel()
        Me.BottomPanel.Size = New System.Drawing.Size(428, 92)
        Me.BottomPanel.TabIndex = 20
        '
        'RowCountLabel2
        '
        Me.RowCountLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RowCountLabel2.AutoSize = True
        Me.RowCountLabel2.Location = New System.Drawing.Point(11, 411)
        Me.RowCountLabel2.Name = ResourceStrings.RowCountLabel2()
        Me.RowCountLabel2.Size = New System.Drawing.Size(0, 13)
        Me.RowCountLabel2.TabIndex = 30
        '
        'SearchButton
        '
        Me.SearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.SearchButton.Image = My.Resources.Resources.Arrow
        Me.SearchButton.Location = New System.Drawing.Point(404, 42)
        Me.SearchButton.Name = ResourceStrings.SearchButton()
        Me.SearchButton.Size = New System.Drawing.Size(30, 26)
        Me.SearchButton.TabIndex = 17
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'PeoplePickerForm
        '
        Me.AcceptButton = Me.SearchButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.DiscardButton
        Me.ClientSize = New System.Drawing.Size(440, 446)
        Me.Controls.Add(Me.RowCountLabel2)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.ExampleLabel)
        Me.Controls.Add(Me.BannerLabel)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.FindLabel)
        Me.Controls.Add(Me.FindPeopleTextBox)
        Me.Controls.Add(Me.DiscardButton)
        Me.Controls.Add(Me.OKButton)
        Me.Font = New System.Drawing.Font(ResourceStrings.Tahoma(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject(ResourceStrings.Icon()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(448, 480)
        Me.Name = ResourceStrings.PeoplePickerFormName()
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.FormTitle()
        Me.PickerMenuStrip.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.ContainerPanel.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents PickerListView As System.Windows.Forms.ListView
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents PeopleListView As System.Windows.Forms.ListView
    Friend WithEvents FindLabel As System.Windows.Forms.Label
    Friend WithEvents FindPeopleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DiscardButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents PeopleImageList As System.Windows.Forms.ImageList
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents RowCountLabel1 As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents RowCountLabel2 As System.Windows.Forms.Label
    Friend WithEvents PickerMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AccountNameHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DisplayNameHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents EmailHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TitleHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents DepartmentHeader As System.Windows.Forms.ColumnHeader
End Class
End Namespace
