Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckWebServiceExistenceDialog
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
        Me.UserContextPanel = New System.Windows.Forms.Panel()
        Me.ExampleLabel = New System.Windows.Forms.Label()
        Me.ProfileManagerButton = New System.Windows.Forms.Button()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.URLTextBox = New System.Windows.Forms.TextBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.VerifyButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WebServiceStatusBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPortNo = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.QuickRemarksLabel = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.QuickStatusLabel = New System.Windows.Forms.Label()
        Me.QuickStatusPicBox = New System.Windows.Forms.PictureBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.QuickAvailablePicBox = New System.Windows.Forms.PictureBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.WebStatusLabel = New System.Windows.Forms.Label()
        Me.WebStatusPicBox = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.WebServiceAvailablePicBox = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.WebRemarksLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AuthenticationCombo = New System.Windows.Forms.ComboBox()
        Me.UserContextPanel.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.QuickStatusPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.QuickAvailablePicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.WebStatusPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.WebServiceAvailablePicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel9.SuspendLayout()
        Me.SuspendLayout()
        '
        'UserContextPanel
        '
        Me.UserContextPanel.Controls.Add(Me.ExampleLabel)
        Me.UserContextPanel.Controls.Add(Me.ProfileManagerButton)
        Me.UserContextPanel.Controls.Add(Me.PasswordTextBox)
        Me.UserContextPanel.Controls.Add(Me.ProfileList)
        Me.UserContextPanel.Controls.Add(Me.PasswordLabel)
        Me.UserContextPanel.Controls.Add(Me.UserNameLabel)
        Me.UserContextPanel.Location = New System.Drawing.Point(4, 115)
        Me.UserContextPanel.Name = "UserContextPanel"
        Me.UserContextPanel.Size = New System.Drawing.Size(408, 74)
        Me.UserContextPanel.TabIndex = 3
        '
        'ExampleLabel
        '
        Me.ExampleLabel.AutoSize = True
        Me.ExampleLabel.Location = New System.Drawing.Point(88, 28)
        Me.ExampleLabel.Name = "ExampleLabel"
        Me.ExampleLabel.Size = New System.Drawing.Size(259, 13)
        Me.ExampleLabel.TabIndex = 42
        Me.ExampleLabel.Text = "e.g. Domain\UserName (Select from existing profile or create)"
        '
        'ProfileManagerButton
        '
        Me.ProfileManagerButton.Location = New System.Drawing.Point(355, 4)
        Me.ProfileManagerButton.Name = "ProfileManagerButton"
        Me.ProfileManagerButton.Size = New System.Drawing.Size(28, 23)
        Me.ProfileManagerButton.TabIndex = 1
        Me.ProfileManagerButton.Text = "..."
        Me.ProfileManagerButton.UseVisualStyleBackColor = True
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(91, 48)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(258, 21)
        Me.PasswordTextBox.TabIndex = 2
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'ProfileList
        '
        Me.ProfileList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ProfileList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(91, 5)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(258, 21)
        Me.ProfileList.TabIndex = 0
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 51)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(57, 13)
        Me.PasswordLabel.TabIndex = 2
        Me.PasswordLabel.Text = "Password:"
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 8)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(62, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "User Name:"
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.White
        Me.TitlePanel.Controls.Add(Me.Label3)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(520, 46)
        Me.TitlePanel.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(499, 35)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Select from existing Profile or create new Profile to access SharePoint infrastru" & _
            "cture of target Farm / Virtual Server"
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(72, 54)
        Me.URLTextBox.Name = "URLTextBox"
        Me.URLTextBox.Size = New System.Drawing.Size(430, 21)
        Me.URLTextBox.TabIndex = 0
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Location = New System.Drawing.Point(8, 57)
        Me.URLLabel.Name = "URLLabel"
        Me.URLLabel.Size = New System.Drawing.Size(54, 13)
        Me.URLLabel.TabIndex = 0
        Me.URLLabel.Text = "Web URL:"
        '
        'VerifyButton
        '
        Me.VerifyButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VerifyButton.Location = New System.Drawing.Point(357, 6)
        Me.VerifyButton.Name = "VerifyButton"
        Me.VerifyButton.Size = New System.Drawing.Size(75, 23)
        Me.VerifyButton.TabIndex = 5
        Me.VerifyButton.Text = "&Verify"
        Me.VerifyButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(438, 6)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 6
        Me.CloseButton.Text = "&Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(2, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(510, 3)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'WebServiceStatusBaloonTip
        '
        Me.WebServiceStatusBaloonTip.IsBalloon = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 199)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 46
        Me.Label6.Text = "Port:"
        '
        'txtPortNo
        '
        Me.txtPortNo.Location = New System.Drawing.Point(42, 196)
        Me.txtPortNo.Name = "txtPortNo"
        Me.txtPortNo.Size = New System.Drawing.Size(187, 21)
        Me.txtPortNo.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(233, 193)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(286, 26)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "Note: If Migration Agent is not available with default Port Number, " & _
            "user can specify the Port Number and verify the Action (e.g. Map Security, Copy " & _
            "Users)"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.VerifyButton)
        Me.Panel2.Controls.Add(Me.CloseButton)
        Me.Panel2.Location = New System.Drawing.Point(0, 221)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(520, 34)
        Me.Panel2.TabIndex = 52
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51.00671!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.99329!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 122.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 224.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel8, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel7, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel6, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel9, 3, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 258)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.21127!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 64.78873!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 57.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(519, 154)
        Me.TableLayoutPanel1.TabIndex = 0
        Me.TableLayoutPanel1.Visible = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.QuickRemarksLabel)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(296, 98)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(219, 52)
        Me.Panel8.TabIndex = 54
        '
        'QuickRemarksLabel
        '
        Me.QuickRemarksLabel.Location = New System.Drawing.Point(0, 0)
        Me.QuickRemarksLabel.Name = "QuickRemarksLabel"
        Me.QuickRemarksLabel.Size = New System.Drawing.Size(155, 50)
        Me.QuickRemarksLabel.TabIndex = 0
        Me.QuickRemarksLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.QuickStatusLabel)
        Me.Panel7.Controls.Add(Me.QuickStatusPicBox)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(173, 98)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(116, 52)
        Me.Panel7.TabIndex = 11
        '
        'QuickStatusLabel
        '
        Me.QuickStatusLabel.AutoSize = True
        Me.QuickStatusLabel.Location = New System.Drawing.Point(33, 33)
        Me.QuickStatusLabel.Name = "QuickStatusLabel"
        Me.QuickStatusLabel.Size = New System.Drawing.Size(47, 13)
        Me.QuickStatusLabel.TabIndex = 9
        Me.QuickStatusLabel.Text = "Not Available"
        '
        'QuickStatusPicBox
        '
        Me.QuickStatusPicBox.Image = Global.My.Resources.Resources.accept_icon__1_
        Me.QuickStatusPicBox.Location = New System.Drawing.Point(42, 6)
        Me.QuickStatusPicBox.Name = "QuickStatusPicBox"
        Me.QuickStatusPicBox.Size = New System.Drawing.Size(24, 24)
        Me.QuickStatusPicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.QuickStatusPicBox.TabIndex = 7
        Me.QuickStatusPicBox.TabStop = False
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.QuickAvailablePicBox)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(90, 98)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(76, 52)
        Me.Panel6.TabIndex = 10
        '
        'QuickAvailablePicBox
        '
        Me.QuickAvailablePicBox.Image = Global.My.Resources.Resources.accept_icon__1_
        Me.QuickAvailablePicBox.Location = New System.Drawing.Point(26, 9)
        Me.QuickAvailablePicBox.Name = "QuickAvailablePicBox"
        Me.QuickAvailablePicBox.Size = New System.Drawing.Size(24, 24)
        Me.QuickAvailablePicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.QuickAvailablePicBox.TabIndex = 7
        Me.QuickAvailablePicBox.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.WebStatusLabel)
        Me.Panel5.Controls.Add(Me.WebStatusPicBox)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(173, 37)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(116, 54)
        Me.Panel5.TabIndex = 9
        '
        'WebStatusLabel
        '
        Me.WebStatusLabel.AutoSize = True
        Me.WebStatusLabel.Location = New System.Drawing.Point(33, 37)
        Me.WebStatusLabel.Name = "WebStatusLabel"
        Me.WebStatusLabel.Size = New System.Drawing.Size(47, 13)
        Me.WebStatusLabel.TabIndex = 8
        Me.WebStatusLabel.Text = "Not Available"
        '
        'WebStatusPicBox
        '
        Me.WebStatusPicBox.Image = Global.My.Resources.Resources.accept_icon__1_
        Me.WebStatusPicBox.Location = New System.Drawing.Point(42, 10)
        Me.WebStatusPicBox.Name = "WebStatusPicBox"
        Me.WebStatusPicBox.Size = New System.Drawing.Size(24, 24)
        Me.WebStatusPicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WebStatusPicBox.TabIndex = 7
        Me.WebStatusPicBox.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(4, 95)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(79, 58)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Quick Access to Micorosoft SharePoint Infrastructure"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 34)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 60)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Access to Microsoft SharePoint via Web Service"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(173, 1)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(116, 32)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "XPlica Quick"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(90, 1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 32)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "XPlica Web"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "XPlica Desktop"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.WebServiceAvailablePicBox)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(90, 37)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(76, 54)
        Me.Panel4.TabIndex = 8
        '
        'WebServiceAvailablePicBox
        '
        Me.WebServiceAvailablePicBox.Image = Global.My.Resources.Resources.accept_icon__1_
        Me.WebServiceAvailablePicBox.Location = New System.Drawing.Point(26, 10)
        Me.WebServiceAvailablePicBox.Name = "WebServiceAvailablePicBox"
        Me.WebServiceAvailablePicBox.Size = New System.Drawing.Size(24, 24)
        Me.WebServiceAvailablePicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WebServiceAvailablePicBox.TabIndex = 7
        Me.WebServiceAvailablePicBox.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(296, 1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(219, 32)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Remarks"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.WebRemarksLabel)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(296, 37)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(219, 54)
        Me.Panel9.TabIndex = 55
        '
        'WebRemarksLabel
        '
        Me.WebRemarksLabel.Location = New System.Drawing.Point(4, 3)
        Me.WebRemarksLabel.Name = "WebRemarksLabel"
        Me.WebRemarksLabel.Size = New System.Drawing.Size(144, 42)
        Me.WebRemarksLabel.TabIndex = 13
        Me.WebRemarksLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "Authentication:"
        '
        'AuthenticationCombo
        '
        Me.AuthenticationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AuthenticationCombo.FormattingEnabled = True
        Me.AuthenticationCombo.Items.AddRange(New Object() {"Default (Windows / FBA - SPTrusted)", "Windows", "FBA (Form based Authentication)", "Stsadm - ClaimTrustAuthentication Command"})
        Me.AuthenticationCombo.Location = New System.Drawing.Point(95, 85)
        Me.AuthenticationCombo.Name = "AuthenticationCombo"
        Me.AuthenticationCombo.Size = New System.Drawing.Size(258, 21)
        Me.AuthenticationCombo.TabIndex = 0
        '
        'CheckWebServiceExistenceDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 256)
        Me.Controls.Add(Me.AuthenticationCombo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtPortNo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.URLTextBox)
        Me.Controls.Add(Me.URLLabel)
        Me.Controls.Add(Me.UserContextPanel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckWebServiceExistenceDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create New SharePoint Object(s)"
        Me.UserContextPanel.ResumeLayout(False)
        Me.UserContextPanel.PerformLayout()
        Me.TitlePanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.QuickStatusPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        CType(Me.QuickAvailablePicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.WebStatusPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        CType(Me.WebServiceAvailablePicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel9.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents UserContextPanel As System.Windows.Forms.Panel
    Private WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Private WithEvents PasswordLabel As System.Windows.Forms.Label
    Private WithEvents UserNameLabel As System.Windows.Forms.Label
    Private WithEvents TitlePanel As System.Windows.Forms.Panel
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents VerifyButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents WebServiceStatusBaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents ExampleLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileManagerButton As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPortNo As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents QuickStatusPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents QuickAvailablePicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents WebStatusPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents WebServiceAvailablePicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents WebRemarksLabel As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents QuickRemarksLabel As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents QuickStatusLabel As System.Windows.Forms.Label
    Friend WithEvents WebStatusLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AuthenticationCombo As System.Windows.Forms.ComboBox
End Class
End Namespace
