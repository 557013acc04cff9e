Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingPage
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.btnManageTemplates = New System.Windows.Forms.Button()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PermissionPanel = New System.Windows.Forms.Panel()
        Me.LoadPermissionButton = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboPermissionMapping = New System.Windows.Forms.ComboBox()
        Me.PermissionOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToPermission = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.YesToPermission = New System.Windows.Forms.RadioButton()
        Me.PermissionHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UserPanel = New System.Windows.Forms.Panel()
        Me.LoadUserButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboUserMapping = New System.Windows.Forms.ComboBox()
        Me.UserOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToUser = New System.Windows.Forms.RadioButton()
        Me.YestoUser = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.UserHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DomainPanel = New System.Windows.Forms.Panel()
        Me.LoadDomainButton = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboDomainMapping = New System.Windows.Forms.ComboBox()
        Me.DomainOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToDomainOption = New System.Windows.Forms.RadioButton()
        Me.YesToDomainOption = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DomainHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel12.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PermissionPanel.SuspendLayout()
        Me.PermissionOptionPanel.SuspendLayout()
        Me.PermissionHeaderPanel.SuspendLayout()
        Me.UserPanel.SuspendLayout()
        Me.UserOptionPanel.SuspendLayout()
        Me.UserHeaderPanel.SuspendLayout()
        Me.DomainPanel.SuspendLayout()
        Me.DomainOptionPanel.SuspendLayout()
        Me.DomainHeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnManageTemplates
        '
        Me.btnManageTemplates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnManageTemplates.Location = New System.Drawing.Point(572, 2)
        Me.btnManageTemplates.Name = "btnManageTemplates"
        Me.btnManageTemplates.Size = New System.Drawing.Size(119, 25)
        Me.btnManageTemplates.TabIndex = 20
        Me.btnManageTemplates.Text = "Manage Templates..."
        Me.btnManageTemplates.UseVisualStyleBackColor = True
        Me.btnManageTemplates.Visible = False
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.btnManageTemplates)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(0, 317)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(694, 27)
        Me.Panel12.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PermissionPanel)
        Me.Panel1.Controls.Add(Me.PermissionOptionPanel)
        Me.Panel1.Controls.Add(Me.PermissionHeaderPanel)
        Me.Panel1.Controls.Add(Me.UserPanel)
        Me.Panel1.Controls.Add(Me.UserOptionPanel)
        Me.Panel1.Controls.Add(Me.UserHeaderPanel)
        Me.Panel1.Controls.Add(Me.DomainPanel)
        Me.Panel1.Controls.Add(Me.DomainOptionPanel)
        Me.Panel1.Controls.Add(Me.DomainHeaderPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(694, 317)
        Me.Panel1.TabIndex = 0
        '
        'PermissionPanel
        '
        Me.PermissionPanel.Controls.Add(Me.LoadPermissionButton)
        Me.PermissionPanel.Controls.Add(Me.Label8)
        Me.PermissionPanel.Controls.Add(Me.cboPermissionMapping)
        Me.PermissionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionPanel.Location = New System.Drawing.Point(0, 193)
        Me.PermissionPanel.Name = "PermissionPanel"
        Me.PermissionPanel.Size = New System.Drawing.Size(694, 30)
        Me.PermissionPanel.TabIndex = 17
        '
        'LoadPermissionButton
        '
        Me.LoadPermissionButton.Location = New System.Drawing.Point(338, 5)
        Me.LoadPermissionButton.Name = "LoadPermissionButton"
        Me.LoadPermissionButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadPermissionButton.TabIndex = 54
        Me.LoadPermissionButton.Text = "..."
        Me.LoadPermissionButton.UseVisualStyleBackColor = True
        Me.LoadPermissionButton.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(7, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(151, 13)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "NTFS Permissions Mapping:"
        '
        'cboPermissionMapping
        '
        Me.cboPermissionMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPermissionMapping.FormattingEnabled = True
        Me.cboPermissionMapping.Location = New System.Drawing.Point(171, 6)
        Me.cboPermissionMapping.Name = "cboPermissionMapping"
        Me.cboPermissionMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboPermissionMapping.TabIndex = 18
        '
        'PermissionOptionPanel
        '
        Me.PermissionOptionPanel.Controls.Add(Me.NoToPermission)
        Me.PermissionOptionPanel.Controls.Add(Me.Label13)
        Me.PermissionOptionPanel.Controls.Add(Me.YesToPermission)
        Me.PermissionOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionOptionPanel.Location = New System.Drawing.Point(0, 168)
        Me.PermissionOptionPanel.Name = "PermissionOptionPanel"
        Me.PermissionOptionPanel.Size = New System.Drawing.Size(694, 25)
        Me.PermissionOptionPanel.TabIndex = 15
        '
        'NoToPermission
        '
        Me.NoToPermission.AutoSize = True
        Me.NoToPermission.Checked = True
        Me.NoToPermission.Location = New System.Drawing.Point(431, 5)
        Me.NoToPermission.Name = "NoToPermission"
        Me.NoToPermission.Size = New System.Drawing.Size(39, 17)
        Me.NoToPermission.TabIndex = 16
        Me.NoToPermission.TabStop = True
        Me.NoToPermission.Text = "No"
        Me.NoToPermission.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(7, 6)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(356, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "Do you want to map users loaded from source to users in the Document Managment Sy" & _
    "stem?"
        '
        'YesToPermission
        '
        Me.YesToPermission.AutoSize = True
        Me.YesToPermission.Location = New System.Drawing.Point(389, 5)
        Me.YesToPermission.Name = "YesToPermission"
        Me.YesToPermission.Size = New System.Drawing.Size(43, 17)
        Me.YesToPermission.TabIndex = 16
        Me.YesToPermission.Text = "Yes"
        Me.YesToPermission.UseVisualStyleBackColor = True
        '
        'PermissionHeaderPanel
        '
        Me.PermissionHeaderPanel.Controls.Add(Me.GroupBox3)
        Me.PermissionHeaderPanel.Controls.Add(Me.Label3)
        Me.PermissionHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionHeaderPanel.Location = New System.Drawing.Point(0, 148)
        Me.PermissionHeaderPanel.Name = "PermissionHeaderPanel"
        Me.PermissionHeaderPanel.Size = New System.Drawing.Size(694, 20)
        Me.PermissionHeaderPanel.TabIndex = 14
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(129, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(565, 3)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Permission Mapping:"
        '
        'UserPanel
        '
        Me.UserPanel.Controls.Add(Me.Label4)
        Me.UserPanel.Controls.Add(Me.Label5)
        Me.UserPanel.Controls.Add(Me.cboUserMapping)
        Me.UserPanel.Controls.Add(Me.LoadUserButton)
        Me.UserPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserPanel.Location = New System.Drawing.Point(0, 120)
        Me.UserPanel.Name = "UserPanel"
        Me.UserPanel.Size = New System.Drawing.Size(694, 28)
        Me.UserPanel.TabIndex = 11
        '
        'LoadUserButton
        '
        Me.LoadUserButton.Location = New System.Drawing.Point(333, 3)
        Me.LoadUserButton.Name = "LoadUserButton"
        Me.LoadUserButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadUserButton.TabIndex = 57
        Me.LoadUserButton.Text = "..."
        Me.LoadUserButton.UseVisualStyleBackColor = True
        Me.LoadUserButton.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(346, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(278, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "You need to create selected mapping templates first."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(161, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "User Account Mapping Table:"
        '
        'cboUserMapping
        '
        Me.cboUserMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserMapping.FormattingEnabled = True
        Me.cboUserMapping.Location = New System.Drawing.Point(171, 3)
        Me.cboUserMapping.Name = "cboUserMapping"
        Me.cboUserMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboUserMapping.TabIndex = 12
        '
        'UserOptionPanel
        '
        Me.UserOptionPanel.Controls.Add(Me.NoToUser)
        Me.UserOptionPanel.Controls.Add(Me.YestoUser)
        Me.UserOptionPanel.Controls.Add(Me.Label11)
        Me.UserOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserOptionPanel.Location = New System.Drawing.Point(0, 94)
        Me.UserOptionPanel.Name = "UserOptionPanel"
        Me.UserOptionPanel.Size = New System.Drawing.Size(694, 26)
        Me.UserOptionPanel.TabIndex = 8
        '
        'NoToUser
        '
        Me.NoToUser.AutoSize = True
        Me.NoToUser.Checked = True
        Me.NoToUser.Location = New System.Drawing.Point(606, 2)
        Me.NoToUser.Name = "NoToUser"
        Me.NoToUser.Size = New System.Drawing.Size(39, 17)
        Me.NoToUser.TabIndex = 10
        Me.NoToUser.TabStop = True
        Me.NoToUser.Text = "No"
        Me.NoToUser.UseVisualStyleBackColor = True
        '
        'YestoUser
        '
        Me.YestoUser.AutoSize = True
        Me.YestoUser.Location = New System.Drawing.Point(564, 2)
        Me.YestoUser.Name = "YestoUser"
        Me.YestoUser.Size = New System.Drawing.Size(43, 17)
        Me.YestoUser.TabIndex = 9
        Me.YestoUser.Text = "Yes"
        Me.YestoUser.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(4, 3)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(537, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Do you want to map users loaded from source to users in the Document Managment Sy" & _
    "stem?"
        '
        'UserHeaderPanel
        '
        Me.UserHeaderPanel.Controls.Add(Me.GroupBox1)
        Me.UserHeaderPanel.Controls.Add(Me.Label2)
        Me.UserHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserHeaderPanel.Location = New System.Drawing.Point(0, 73)
        Me.UserHeaderPanel.Name = "UserHeaderPanel"
        Me.UserHeaderPanel.Size = New System.Drawing.Size(694, 21)
        Me.UserHeaderPanel.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(95, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 3)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "User Mapping:"
        '
        'DomainPanel
        '
        Me.DomainPanel.Controls.Add(Me.Label10)
        Me.DomainPanel.Controls.Add(Me.Label1)
        Me.DomainPanel.Controls.Add(Me.cboDomainMapping)
        Me.DomainPanel.Controls.Add(Me.LoadDomainButton)
        Me.DomainPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainPanel.Location = New System.Drawing.Point(0, 46)
        Me.DomainPanel.Name = "DomainPanel"
        Me.DomainPanel.Size = New System.Drawing.Size(694, 27)
        Me.DomainPanel.TabIndex = 4
        '
        'LoadDomainButton
        '
        Me.LoadDomainButton.Location = New System.Drawing.Point(338, 2)
        Me.LoadDomainButton.Name = "LoadDomainButton"
        Me.LoadDomainButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadDomainButton.TabIndex = 56
        Me.LoadDomainButton.Text = "..."
        Me.LoadDomainButton.UseVisualStyleBackColor = True
        Me.LoadDomainButton.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(351, 6)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(278, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "You need to create selected mapping templates first."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Domain Mapping Table:"
        '
        'cboDomainMapping
        '
        Me.cboDomainMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDomainMapping.FormattingEnabled = True
        Me.cboDomainMapping.Location = New System.Drawing.Point(171, 3)
        Me.cboDomainMapping.Name = "cboDomainMapping"
        Me.cboDomainMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboDomainMapping.TabIndex = 5
        '
        'DomainOptionPanel
        '
        Me.DomainOptionPanel.Controls.Add(Me.NoToDomainOption)
        Me.DomainOptionPanel.Controls.Add(Me.YesToDomainOption)
        Me.DomainOptionPanel.Controls.Add(Me.Label12)
        Me.DomainOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainOptionPanel.Location = New System.Drawing.Point(0, 21)
        Me.DomainOptionPanel.Name = "DomainOptionPanel"
        Me.DomainOptionPanel.Size = New System.Drawing.Size(694, 25)
        Me.DomainOptionPanel.TabIndex = 1
        '
        'NoToDomainOption
        '
        Me.NoToDomainOption.AutoSize = True
        Me.NoToDomainOption.Checked = True
        Me.NoToDomainOption.Location = New System.Drawing.Point(464, 2)
        Me.NoToDomainOption.Name = "NoToDomainOption"
        Me.NoToDomainOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToDomainOption.TabIndex = 3
        Me.NoToDomainOption.TabStop = True
        Me.NoToDomainOption.Text = "No"
        Me.NoToDomainOption.UseVisualStyleBackColor = True
        '
        'YesToDomainOption
        '
        Me.YesToDomainOption.AutoSize = True
        Me.YesToDomainOption.Location = New System.Drawing.Point(422, 2)
        Me.YesToDomainOption.Name = "YesToDomainOption"
        Me.YesToDomainOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToDomainOption.TabIndex = 2
        Me.YesToDomainOption.Text = "Yes"
        Me.YesToDomainOption.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(396, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Do you want to map domains loaded from source to domains in the DMS?"
        '
        'DomainHeaderPanel
        '
        Me.DomainHeaderPanel.Controls.Add(Me.GroupBox2)
        Me.DomainHeaderPanel.Controls.Add(Me.Label6)
        Me.DomainHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainHeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.DomainHeaderPanel.Name = "DomainHeaderPanel"
        Me.DomainHeaderPanel.Size = New System.Drawing.Size(694, 21)
        Me.DomainHeaderPanel.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(113, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(583, 3)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(3, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Domain Mapping:"
        '
        'MappingPage
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel12)
        Me.Description = "Mapping"
        Me.Name = "MappingPage"
        Me.Size = New System.Drawing.Size(694, 344)
        Me.Title = "Configure the additional settings to run the task"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel12.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PermissionPanel.ResumeLayout(False)
        Me.PermissionPanel.PerformLayout()
        Me.PermissionOptionPanel.ResumeLayout(False)
        Me.PermissionOptionPanel.PerformLayout()
        Me.PermissionHeaderPanel.ResumeLayout(False)
        Me.PermissionHeaderPanel.PerformLayout()
        Me.UserPanel.ResumeLayout(False)
        Me.UserPanel.PerformLayout()
        Me.UserOptionPanel.ResumeLayout(False)
        Me.UserOptionPanel.PerformLayout()
        Me.UserHeaderPanel.ResumeLayout(False)
        Me.UserHeaderPanel.PerformLayout()
        Me.DomainPanel.ResumeLayout(False)
        Me.DomainPanel.PerformLayout()
        Me.DomainOptionPanel.ResumeLayout(False)
        Me.DomainOptionPanel.PerformLayout()
        Me.DomainHeaderPanel.ResumeLayout(False)
        Me.DomainHeaderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnManageTemplates As System.Windows.Forms.Button
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PermissionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboPermissionMapping As System.Windows.Forms.ComboBox
    Friend WithEvents UserPanel As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboUserMapping As System.Windows.Forms.ComboBox
    Friend WithEvents DomainPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDomainMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DomainOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents UserOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToUser As System.Windows.Forms.RadioButton
    Friend WithEvents YestoUser As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents NoToDomainOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToDomainOption As System.Windows.Forms.RadioButton
    Friend WithEvents PermissionOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToPermission As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents YesToPermission As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents DomainHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents UserHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PermissionHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LoadUserButton As System.Windows.Forms.Button
    Friend WithEvents LoadDomainButton As System.Windows.Forms.Button
    Friend WithEvents LoadPermissionButton As System.Windows.Forms.Button

End Class
End Namespace
