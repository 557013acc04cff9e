Imports TaskWizard

Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LibraryBrowserForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LibraryBrowserForm))
        Me.OKButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.CancelButton = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.LibraryColumnsView = New System.Windows.Forms.ListView
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SPLibraryImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.LibraryList = New System.Windows.Forms.ListView
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.btnConnect = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.URLTextBox = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.AuthenticationComboBox = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.UserContextPanel = New System.Windows.Forms.Panel
        Me.PasswordTextBox = New System.Windows.Forms.TextBox
        Me.PasswordLabel = New System.Windows.Forms.Label
        Me.ProfileList = New System.Windows.Forms.ComboBox
        Me.ProfileManagerButton = New System.Windows.Forms.Button
        Me.UserNameLabel = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.UserContextPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OKButton.Location = New System.Drawing.Point(444, 531)
        Me.OKButton.Name = UiText.OKButton_Name
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 9
        Me.OKButton.Text = UiText.OKButton_Text
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(272, 211)
        Me.Label1.Name = UiText.Label1_Name
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = UiText.Label1_Text
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CancelButton.Location = New System.Drawing.Point(525, 531)
        Me.CancelButton.Name = UiText.CancelButton_Name
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 10
        Me.CancelButton.Text = UiText.CancelButton_Text
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 5)
        Me.Label3.Name = UiText.Label3_Name
        Me.Label3.Size = New System.Drawing.Size(257, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = UiText.Label3_Text
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = UiText.ColumnHeader1_Text
        Me.ColumnHeader1.Width = 188
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = UiText.ColumnHeader2_Text
        Me.ColumnHeader2.Width = 105
        '
        'LibraryColumnsView
        '
        Me.LibraryColumnsView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LibraryColumnsView.CheckBoxes = True
        Me.LibraryColumnsView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LibraryColumnsView.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryColumnsView.FullRowSelect = True
        Me.LibraryColumnsView.Location = New System.Drawing.Point(275, 227)
        Me.LibraryColumnsView.Name = UiText.LibraryColumnsView_Name
        Me.LibraryColumnsView.Size = New System.Drawing.Size(325, 289)
        Me.LibraryColumnsView.TabIndex = 8
        Me.LibraryColumnsView.UseCompatibleStateImageBehavior = False
        Me.LibraryColumnsView.View = System.Windows.Forms.View.Details
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 211)
        Me.Label4.Name = UiText.Label4_Name
        Me.Label4.Size = New System.Drawing.Size(152, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = UiText.Label4_Text
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Location = New System.Drawing.Point(-4, 522)
        Me.GroupBox2.Name = UiText.GroupBox2_Name
        Me.GroupBox2.Size = New System.Drawing.Size(620, 3)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        '
        'SPLibraryImageList
        '
        Me.SPLibraryImageList.ImageStream = CType(resources.GetObject(UiText.SPLibraryImageList_ImageStream), System.Windows.Forms.ImageListStreamer)
        Me.SPLibraryImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.SPLibraryImageList.Images.SetKeyName(0, UiText.SPLibraryImageList_Image0)
        Me.SPLibraryImageList.Images.SetKeyName(1, UiText.SPLibraryImageList_Image1)
        Me.SPLibraryImageList.Images.SetKeyName(2, UiText.SPLibraryImageList_Image2)
        '
        'LibraryList
        '
        Me.LibraryList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3})
        Me.LibraryList.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LibraryList.FullRowSelect = True
        Me.LibraryList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LibraryList.LargeImageList = Me.SPLibraryImageList
        Me.LibraryList.Location = New System.Drawing.Point(15, 227)
        Me.LibraryList.MultiSelect = False
        Me.LibraryList.Name = UiText.LibraryList_Name
        Me.LibraryList.Size = New System.Drawing.Size(254, 289)
        Me.LibraryList.SmallImageList = Me.SPLibraryImageList
        Me.LibraryList.TabIndex = 7
        Me.LibraryList.UseCompatibleStateImageBehavior = False
        Me.LibraryList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = UiText.ColumnHeader3_Text
        Me.ColumnHeader3.Width = 227
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(468, 111)
        Me.btnConnect.Name = UiText.btnConnect_Name
        Me.btnConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnConnect.TabIndex = 6
        Me.btnConnect.Text = UiText.btnConnect_Text
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 23)
        Me.GroupBox1.Name = UiText.GroupBox1_Name
        Me.GroupBox1.Size = New System.Drawing.Size(620, 3)
        Me.GroupBox1.TabIndex = 56
        Me.GroupBox1.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 34)
        Me.Label7.Name = UiText.Label7_Name
        Me.Label7.Size = New System.Drawing.Size(32, 13)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = UiText.Label7_Text
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(47, 31)
        Me.URLTextBox.Name = UiText.URLTextBox_Name
        Me.URLTextBox.Size = New System.Drawing.Size(535, 21)
        Me.URLTextBox.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.AuthenticationComboBox)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.btnConnect)
        Me.Panel1.Controls.Add(Me.UserContextPanel)
        Me.Panel1.Location = New System.Drawing.Point(39, 58)
        Me.Panel1.Name = UiText.Panel1_Name
        Me.Panel1.Size = New System.Drawing.Size(561, 150)
        Me.Panel1.TabIndex = 1
        '
        'AuthenticationComboBox
        '
        Me.AuthenticationComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationComboBox.FormattingEnabled = True
        Me.AuthenticationComboBox.Items.AddRange(New Object() {UiText.AuthenticationComboBox_Items_Item0, UiText.AuthenticationComboBox_Items_Item1, UiText.AuthenticationComboBox_Items_Item2, UiText.AuthenticationComboBox_Items_Item3})
        Me.AuthenticationComboBox.Location = New System.Drawing.Point(106, 11)
        Me.AuthenticationComboBox.Name = UiText.AuthenticationComboBox_Name
        Me.AuthenticationComboBox.Size = New System.Drawing.Size(256, 21)
        Me.AuthenticationComboBox.TabIndex = 69
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 14)
        Me.Label5.Name = UiText.Label5_Name
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 68
        Me.Label5.Text = UiText.Label5_Text
        '
        'UserContextPanel
        '
        Me.UserContextPanel.Controls.Add(Me.PasswordTextBox)
        Me.UserContextPanel.Controls.Add(Me.PasswordLabel)
        Me.UserContextPanel.Controls.Add(Me.ProfileList)
        Me.UserContextPanel.Controls.Add(Me.ProfileManagerButton)
        Me.UserContextPanel.Controls.Add(Me.UserNameLabel)
        Me.UserContextPanel.Controls.Add(Me.Label6)
        Me.UserContextPanel.Location = New System.Drawing.Point(31, 47)
        Me.UserContextPanel.Name = UiText.UserContextPanel_Name
        Me.UserContextPanel.Size = New System.Drawing.Size(512, 58)
        Me.UserContextPanel.TabIndex = 67
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(75, 32)
        Me.PasswordTextBox.Name = UiText.PasswordTextBox_Name
        Me.PasswordTextBox.Size = New System.Drawing.Size(256, 21)
        Me.PasswordTextBox.TabIndex = 4
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 35)
        Me.PasswordLabel.Name = UiText.PasswordLabel_Name
        Me.PasswordLabel.Size = New System.Drawing.Size(60, 13)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = UiText.PasswordLabel_Text
        '
        'ProfileList
        '
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(75, 5)
        Me.ProfileList.Name = UiText.ProfileList_Name
        Me.ProfileList.Size = New System.Drawing.Size(256, 21)
        Me.ProfileList.TabIndex = 2
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(337, 4)
        Me.ProfileManagerButton.Name = UiText.ProfileManagerButton_Name
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 3
        Me.ProfileManagerButton.Text = UiText.ProfileManagerButton_Text
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = UiText.UserNameLabel_Name
        Me.UserNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = UiText.UserNameLabel_Text
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(371, 8)
        Me.Label6.Name = UiText.Label6_Name
        Me.Label6.Size = New System.Drawing.Size(141, 33)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = UiText.Label6_Text
        '
        'LibraryBrowserForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(612, 557)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.URLTextBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LibraryList)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.LibraryColumnsView)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font(UiText.Font_Name, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = UiText.Form_Name
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = UiText.Form_Text
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.UserContextPanel.ResumeLayout(False)
        Me.UserContextPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LibraryColumnsView As System.Windows.Forms.ListView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SPLibraryImageList As System.Windows.Forms.ImageList
    Friend WithEvents LibraryList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents AuthenticationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
