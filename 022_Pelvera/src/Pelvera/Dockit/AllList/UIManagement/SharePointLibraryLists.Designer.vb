Namespace Pelvera.Dockit.AllList.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointLibraryLists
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
        Dim ts As System.Windows.Forms.ToolStrip
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Pelvera.Dockit.AllList.UIManagement.SharePointLibraryLists))
        Me.LoggedOnUserDropDownButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SignInAsDifferentUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.URLTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.LibraryColumnsView = New System.Windows.Forms.ListView
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SPImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.LibraryList = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.GOButton = New System.Windows.Forms.Button
        ts = New System.Windows.Forms.ToolStrip
        ts.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts
        '
        ts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ts.AutoSize = False
        ts.Dock = System.Windows.Forms.DockStyle.None
        ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoggedOnUserDropDownButton})
        ts.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        ts.Location = New System.Drawing.Point(59, 67)
        ts.Name = "ts"
        ts.Size = New System.Drawing.Size(525, 27)
        ts.TabIndex = 39
        ts.TabStop = True
        ts.Text = "ToolStrip3"
        '
        'LoggedOnUserDropDownButton
        '
        Me.LoggedOnUserDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem, Me.SignInAsDifferentUserToolStripMenuItem})
        Me.LoggedOnUserDropDownButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoggedOnUserDropDownButton.Image = CType(resources.GetObject("LoggedOnUserDropDownButton.Image"), System.Drawing.Image)
        Me.LoggedOnUserDropDownButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LoggedOnUserDropDownButton.Name = "LoggedOnUserDropDownButton"
        Me.LoggedOnUserDropDownButton.Size = New System.Drawing.Size(29, 24)
        '
        'SignInAsCurrentlyLoggedOnUserToolStripMenuItem
        '
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Name = "SignInAsCurrentlyLoggedOnUserToolStripMenuItem"
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.SignInAsCurrentlyLoggedOnUserToolStripMenuItem.Text = "Sign in as currently logged on user"
        '
        'SignInAsDifferentUserToolStripMenuItem
        '
        Me.SignInAsDifferentUserToolStripMenuItem.Name = "SignInAsDifferentUserToolStripMenuItem"
        Me.SignInAsDifferentUserToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.SignInAsDifferentUserToolStripMenuItem.Text = "Sign in as different user..."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 37)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(597, 3)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        '
        'OKButton
        '
        Me.OKButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.Location = New System.Drawing.Point(428, 433)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 32
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(241, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "List of Columns"
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(59, 44)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.Size = New System.Drawing.Size(494, 20)
        Me.URLTextBox.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Site URL:"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(509, 433)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 33
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(589, 34)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Step 1 - Connect to SharePoint Site"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Field Name"
        Me.ColumnHeader1.Width = 198
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Field Type"
        Me.ColumnHeader2.Width = 137
        '
        'LibraryColumnsView
        '
        Me.LibraryColumnsView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LibraryColumnsView.CheckBoxes = True
        Me.LibraryColumnsView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LibraryColumnsView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryColumnsView.FullRowSelect = True
        Me.LibraryColumnsView.Location = New System.Drawing.Point(244, 114)
        Me.LibraryColumnsView.Name = "LibraryColumnsView"
        Me.LibraryColumnsView.Size = New System.Drawing.Size(340, 303)
        Me.LibraryColumnsView.TabIndex = 31
        Me.LibraryColumnsView.UseCompatibleStateImageBehavior = False
        Me.LibraryColumnsView.View = System.Windows.Forms.View.Details
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Select SharePoint List"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Location = New System.Drawing.Point(-4, 424)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(597, 3)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        '
        'SPImageList
        '
        Me.SPImageList.ImageStream = CType(resources.GetObject("SPImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SPImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.SPImageList.Images.SetKeyName(0, "TaskList.ico")
        Me.SPImageList.Images.SetKeyName(1, "DocumentLibrary.ico")
        Me.SPImageList.Images.SetKeyName(2, "PictureLibrary.ico")
        '
        'LibraryList
        '
        Me.LibraryList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.LibraryList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryList.FullRowSelect = True
        Me.LibraryList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LibraryList.LargeImageList = Me.SPImageList
        Me.LibraryList.Location = New System.Drawing.Point(3, 114)
        Me.LibraryList.MultiSelect = False
        Me.LibraryList.Name = "LibraryList"
        Me.LibraryList.Size = New System.Drawing.Size(235, 303)
        Me.LibraryList.SmallImageList = Me.SPImageList
        Me.LibraryList.TabIndex = 45
        Me.LibraryList.UseCompatibleStateImageBehavior = False
        Me.LibraryList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = ""
        Me.ColumnHeader3.Width = 227
        '
        'GOButton
        '
        Me.GOButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GOButton.BackgroundImage = CType(resources.GetObject("GOButton.BackgroundImage"), System.Drawing.Image)
        Me.GOButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GOButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GOButton.Location = New System.Drawing.Point(559, 42)
        Me.GOButton.Name = "GOButton"
        Me.GOButton.Size = New System.Drawing.Size(25, 23)
        Me.GOButton.TabIndex = 46
        Me.GOButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.GOButton.UseVisualStyleBackColor = True
        '
        'SharePointLibraryLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 462)
        Me.Controls.Add(Me.GOButton)
        Me.Controls.Add(Me.LibraryList)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(ts)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.LibraryColumnsView)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.URLTextBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Label3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SharePointLibraryLists"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Target SharePoint Site"
        ts.ResumeLayout(False)
        ts.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LoggedOnUserDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SignInAsCurrentlyLoggedOnUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SignInAsDifferentUserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LibraryColumnsView As System.Windows.Forms.ListView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SPImageList As System.Windows.Forms.ImageList
    Friend WithEvents LibraryList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GOButton As System.Windows.Forms.Button

End Class
End Namespace
