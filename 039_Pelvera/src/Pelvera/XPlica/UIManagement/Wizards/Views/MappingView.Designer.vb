Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.ManageTemplateButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SystemUserMappingPanel = New System.Windows.Forms.Panel()
        Me.PermissionOption = New System.Windows.Forms.Panel()
        Me.LoadPermissionButton = New System.Windows.Forms.Button()
        Me.permissionMappingCombo = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PermissionOptionPanel = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NoToPermissionOption = New System.Windows.Forms.RadioButton()
        Me.YesToPermissionOption = New System.Windows.Forms.RadioButton()
        Me.PermissionHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.SiteAndListOption = New System.Windows.Forms.Panel()
        Me.LoadTemplateButton = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.listCreationCombo = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.SiteAndListOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToSiteAndListOption = New System.Windows.Forms.RadioButton()
        Me.YesToSiteAndListOption = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SiteAndListHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DomainOption = New System.Windows.Forms.Panel()
        Me.LoadDomainButton = New System.Windows.Forms.Button()
        Me.cboDomainMapping = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.DomainOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToDomainOption = New System.Windows.Forms.RadioButton()
        Me.YesToDomainOption = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DomainHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.UserOptionPanel = New System.Windows.Forms.Panel()
        Me.imgSelectedSite = New System.Windows.Forms.PictureBox()
        Me.UserPanel = New System.Windows.Forms.Panel()
        Me.cboUserMapping = New System.Windows.Forms.ComboBox()
        Me.LoadUserButton = New System.Windows.Forms.Button()
        Me.MapCurrentUserRadioButton = New System.Windows.Forms.RadioButton()
        Me.UserTextBox = New System.Windows.Forms.TextBox()
        Me.NoToUserOption = New System.Windows.Forms.RadioButton()
        Me.YesToUserOption = New System.Windows.Forms.RadioButton()
        Me.UserHeaderpanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ColumnPanel = New System.Windows.Forms.Panel()
        Me.LoadColumButton = New System.Windows.Forms.Button()
        Me.MapUsingPanel = New System.Windows.Forms.Panel()
        Me.optDisplayName = New System.Windows.Forms.RadioButton()
        Me.optInternalName = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.columnMappingCombo = New System.Windows.Forms.ComboBox()
        Me.ColumnOptionPanel = New System.Windows.Forms.Panel()
        Me.NoToColumnOption = New System.Windows.Forms.RadioButton()
        Me.YesToColumnOption = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ColumnHeaderPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TemplateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SystemUserMappingPanel.SuspendLayout()
        Me.PermissionOption.SuspendLayout()
        Me.PermissionOptionPanel.SuspendLayout()
        Me.PermissionHeaderPanel.SuspendLayout()
        Me.SiteAndListOption.SuspendLayout()
        Me.SiteAndListOptionPanel.SuspendLayout()
        Me.SiteAndListHeaderPanel.SuspendLayout()
        Me.DomainOption.SuspendLayout()
        Me.DomainOptionPanel.SuspendLayout()
        Me.DomainHeaderPanel.SuspendLayout()
        Me.UserOptionPanel.SuspendLayout()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UserPanel.SuspendLayout()
        Me.UserHeaderpanel.SuspendLayout()
        Me.ColumnPanel.SuspendLayout()
        Me.MapUsingPanel.SuspendLayout()
        Me.ColumnOptionPanel.SuspendLayout()
        Me.ColumnHeaderPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ManageTemplateButton
        '
        Me.ManageTemplateButton.Location = New System.Drawing.Point(134, 4)
        Me.ManageTemplateButton.Name = "ManageTemplateButton"
        Me.ManageTemplateButton.Size = New System.Drawing.Size(118, 23)
        Me.ManageTemplateButton.TabIndex = 6
        Me.ManageTemplateButton.Text = "Manage &Template"
        Me.ManageTemplateButton.UseVisualStyleBackColor = True
        Me.ManageTemplateButton.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 469)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(725, 31)
        Me.Panel2.TabIndex = 11
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ManageTemplateButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(470, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(255, 31)
        Me.Panel3.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SystemUserMappingPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(725, 469)
        Me.Panel1.TabIndex = 12
        '
        'SystemUserMappingPanel
        '
        Me.SystemUserMappingPanel.Controls.Add(Me.PermissionOption)
        Me.SystemUserMappingPanel.Controls.Add(Me.PermissionOptionPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.PermissionHeaderPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.SiteAndListOption)
        Me.SystemUserMappingPanel.Controls.Add(Me.SiteAndListOptionPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.SiteAndListHeaderPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.DomainOption)
        Me.SystemUserMappingPanel.Controls.Add(Me.DomainOptionPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.DomainHeaderPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.UserOptionPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.UserHeaderpanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.ColumnPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.ColumnOptionPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.ColumnHeaderPanel)
        Me.SystemUserMappingPanel.Location = New System.Drawing.Point(1, 3)
        Me.SystemUserMappingPanel.Name = "SystemUserMappingPanel"
        Me.SystemUserMappingPanel.Size = New System.Drawing.Size(721, 460)
        Me.SystemUserMappingPanel.TabIndex = 10
        '
        'PermissionOption
        '
        Me.PermissionOption.Controls.Add(Me.LoadPermissionButton)
        Me.PermissionOption.Controls.Add(Me.permissionMappingCombo)
        Me.PermissionOption.Controls.Add(Me.Label19)
        Me.PermissionOption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionOption.Location = New System.Drawing.Point(0, 398)
        Me.PermissionOption.Name = "PermissionOption"
        Me.PermissionOption.Size = New System.Drawing.Size(721, 27)
        Me.PermissionOption.TabIndex = 106
        '
        'LoadPermissionButton
        '
        Me.LoadPermissionButton.Location = New System.Drawing.Point(328, 1)
        Me.LoadPermissionButton.Name = "LoadPermissionButton"
        Me.LoadPermissionButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadPermissionButton.TabIndex = 53
        Me.LoadPermissionButton.Text = "..."
        Me.LoadPermissionButton.UseVisualStyleBackColor = True
        Me.LoadPermissionButton.Visible = False
        '
        'permissionMappingCombo
        '
        Me.permissionMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.permissionMappingCombo.FormattingEnabled = True
        Me.permissionMappingCombo.Location = New System.Drawing.Point(170, 3)
        Me.permissionMappingCombo.Name = "permissionMappingCombo"
        Me.permissionMappingCombo.Size = New System.Drawing.Size(152, 21)
        Me.permissionMappingCombo.TabIndex = 49
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(4, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(154, 13)
        Me.Label19.TabIndex = 48
        Me.Label19.Text = "Permission Mapping Option"
        '
        'PermissionOptionPanel
        '
        Me.PermissionOptionPanel.Controls.Add(Me.Label7)
        Me.PermissionOptionPanel.Controls.Add(Me.NoToPermissionOption)
        Me.PermissionOptionPanel.Controls.Add(Me.YesToPermissionOption)
        Me.PermissionOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionOptionPanel.Location = New System.Drawing.Point(0, 373)
        Me.PermissionOptionPanel.Name = "PermissionOptionPanel"
        Me.PermissionOptionPanel.Size = New System.Drawing.Size(721, 25)
        Me.PermissionOptionPanel.TabIndex = 105
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(465, 13)
        Me.Label7.TabIndex = 93
        Me.Label7.Text = "Do you want to set the permission present in the XPlica Template with your Target " &
    "Items?"
        '
        'NoToPermissionOption
        '
        Me.NoToPermissionOption.AutoSize = True
        Me.NoToPermissionOption.Checked = True
        Me.NoToPermissionOption.Location = New System.Drawing.Point(552, 3)
        Me.NoToPermissionOption.Name = "NoToPermissionOption"
        Me.NoToPermissionOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToPermissionOption.TabIndex = 92
        Me.NoToPermissionOption.TabStop = True
        Me.NoToPermissionOption.Text = "No"
        Me.NoToPermissionOption.UseVisualStyleBackColor = True
        '
        'YesToPermissionOption
        '
        Me.YesToPermissionOption.AutoSize = True
        Me.YesToPermissionOption.Location = New System.Drawing.Point(503, 3)
        Me.YesToPermissionOption.Name = "YesToPermissionOption"
        Me.YesToPermissionOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToPermissionOption.TabIndex = 91
        Me.YesToPermissionOption.Text = "Yes"
        Me.YesToPermissionOption.UseVisualStyleBackColor = True
        '
        'PermissionHeaderPanel
        '
        Me.PermissionHeaderPanel.Controls.Add(Me.GroupBox5)
        Me.PermissionHeaderPanel.Controls.Add(Me.Label9)
        Me.PermissionHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionHeaderPanel.Location = New System.Drawing.Point(0, 352)
        Me.PermissionHeaderPanel.Name = "PermissionHeaderPanel"
        Me.PermissionHeaderPanel.Size = New System.Drawing.Size(721, 21)
        Me.PermissionHeaderPanel.TabIndex = 104
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(130, 10)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(650, 3)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(3, 4)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(123, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Permission Mapping"
        '
        'SiteAndListOption
        '
        Me.SiteAndListOption.Controls.Add(Me.LoadTemplateButton)
        Me.SiteAndListOption.Controls.Add(Me.Label5)
        Me.SiteAndListOption.Controls.Add(Me.listCreationCombo)
        Me.SiteAndListOption.Controls.Add(Me.Label17)
        Me.SiteAndListOption.Dock = System.Windows.Forms.DockStyle.Top
        Me.SiteAndListOption.Location = New System.Drawing.Point(0, 325)
        Me.SiteAndListOption.Name = "SiteAndListOption"
        Me.SiteAndListOption.Size = New System.Drawing.Size(721, 27)
        Me.SiteAndListOption.TabIndex = 103
        '
        'LoadTemplateButton
        '
        Me.LoadTemplateButton.Location = New System.Drawing.Point(328, 1)
        Me.LoadTemplateButton.Name = "LoadTemplateButton"
        Me.LoadTemplateButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadTemplateButton.TabIndex = 54
        Me.LoadTemplateButton.Text = "..."
        Me.LoadTemplateButton.UseVisualStyleBackColor = True
        Me.LoadTemplateButton.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(376, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(260, 13)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "This option will create the sites in the Target System."
        '
        'listCreationCombo
        '
        Me.listCreationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listCreationCombo.FormattingEnabled = True
        Me.listCreationCombo.Location = New System.Drawing.Point(170, 3)
        Me.listCreationCombo.Name = "listCreationCombo"
        Me.listCreationCombo.Size = New System.Drawing.Size(152, 21)
        Me.listCreationCombo.TabIndex = 49
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(4, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(162, 13)
        Me.Label17.TabIndex = 48
        Me.Label17.Text = "Site and List Creation Options"
        '
        'SiteAndListOptionPanel
        '
        Me.SiteAndListOptionPanel.Controls.Add(Me.NoToSiteAndListOption)
        Me.SiteAndListOptionPanel.Controls.Add(Me.YesToSiteAndListOption)
        Me.SiteAndListOptionPanel.Controls.Add(Me.Label16)
        Me.SiteAndListOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SiteAndListOptionPanel.Location = New System.Drawing.Point(0, 300)
        Me.SiteAndListOptionPanel.Name = "SiteAndListOptionPanel"
        Me.SiteAndListOptionPanel.Size = New System.Drawing.Size(721, 25)
        Me.SiteAndListOptionPanel.TabIndex = 102
        '
        'NoToSiteAndListOption
        '
        Me.NoToSiteAndListOption.AutoSize = True
        Me.NoToSiteAndListOption.Checked = True
        Me.NoToSiteAndListOption.Location = New System.Drawing.Point(569, 3)
        Me.NoToSiteAndListOption.Name = "NoToSiteAndListOption"
        Me.NoToSiteAndListOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToSiteAndListOption.TabIndex = 92
        Me.NoToSiteAndListOption.TabStop = True
        Me.NoToSiteAndListOption.Text = "No"
        Me.NoToSiteAndListOption.UseVisualStyleBackColor = True
        '
        'YesToSiteAndListOption
        '
        Me.YesToSiteAndListOption.AutoSize = True
        Me.YesToSiteAndListOption.Location = New System.Drawing.Point(517, 3)
        Me.YesToSiteAndListOption.Name = "YesToSiteAndListOption"
        Me.YesToSiteAndListOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToSiteAndListOption.TabIndex = 91
        Me.YesToSiteAndListOption.Text = "Yes"
        Me.YesToSiteAndListOption.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(3, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(484, 13)
        Me.Label16.TabIndex = 48
        Me.Label16.Text = "Do you want to create Sites and Lists in the Target System if the objects are not " &
    "present?"
        '
        'SiteAndListHeaderPanel
        '
        Me.SiteAndListHeaderPanel.Controls.Add(Me.GroupBox4)
        Me.SiteAndListHeaderPanel.Controls.Add(Me.Label4)
        Me.SiteAndListHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SiteAndListHeaderPanel.Location = New System.Drawing.Point(0, 279)
        Me.SiteAndListHeaderPanel.Name = "SiteAndListHeaderPanel"
        Me.SiteAndListHeaderPanel.Size = New System.Drawing.Size(721, 21)
        Me.SiteAndListHeaderPanel.TabIndex = 100
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(135, 10)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(650, 3)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Site and List Creation"
        '
        'DomainOption
        '
        Me.DomainOption.Controls.Add(Me.LoadDomainButton)
        Me.DomainOption.Controls.Add(Me.cboDomainMapping)
        Me.DomainOption.Controls.Add(Me.Label15)
        Me.DomainOption.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainOption.Location = New System.Drawing.Point(0, 252)
        Me.DomainOption.Name = "DomainOption"
        Me.DomainOption.Size = New System.Drawing.Size(721, 27)
        Me.DomainOption.TabIndex = 99
        '
        'LoadDomainButton
        '
        Me.LoadDomainButton.Location = New System.Drawing.Point(328, 1)
        Me.LoadDomainButton.Name = "LoadDomainButton"
        Me.LoadDomainButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadDomainButton.TabIndex = 55
        Me.LoadDomainButton.Text = "..."
        Me.LoadDomainButton.UseVisualStyleBackColor = True
        Me.LoadDomainButton.Visible = False
        '
        'cboDomainMapping
        '
        Me.cboDomainMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDomainMapping.FormattingEnabled = True
        Me.cboDomainMapping.Location = New System.Drawing.Point(170, 3)
        Me.cboDomainMapping.Name = "cboDomainMapping"
        Me.cboDomainMapping.Size = New System.Drawing.Size(152, 21)
        Me.cboDomainMapping.TabIndex = 49
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(4, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(139, 13)
        Me.Label15.TabIndex = 48
        Me.Label15.Text = "Domain Mapping Option"
        '
        'DomainOptionPanel
        '
        Me.DomainOptionPanel.Controls.Add(Me.NoToDomainOption)
        Me.DomainOptionPanel.Controls.Add(Me.YesToDomainOption)
        Me.DomainOptionPanel.Controls.Add(Me.Label13)
        Me.DomainOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainOptionPanel.Location = New System.Drawing.Point(0, 227)
        Me.DomainOptionPanel.Name = "DomainOptionPanel"
        Me.DomainOptionPanel.Size = New System.Drawing.Size(721, 25)
        Me.DomainOptionPanel.TabIndex = 98
        '
        'NoToDomainOption
        '
        Me.NoToDomainOption.AutoSize = True
        Me.NoToDomainOption.Checked = True
        Me.NoToDomainOption.Location = New System.Drawing.Point(457, 2)
        Me.NoToDomainOption.Name = "NoToDomainOption"
        Me.NoToDomainOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToDomainOption.TabIndex = 92
        Me.NoToDomainOption.TabStop = True
        Me.NoToDomainOption.Text = "No"
        Me.NoToDomainOption.UseVisualStyleBackColor = True
        '
        'YesToDomainOption
        '
        Me.YesToDomainOption.AutoSize = True
        Me.YesToDomainOption.Location = New System.Drawing.Point(409, 2)
        Me.YesToDomainOption.Name = "YesToDomainOption"
        Me.YesToDomainOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToDomainOption.TabIndex = 91
        Me.YesToDomainOption.Text = "Yes"
        Me.YesToDomainOption.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(3, 4)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(396, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Do you want to set the Domain of the logged in user at the time of export?"
        '
        'DomainHeaderPanel
        '
        Me.DomainHeaderPanel.Controls.Add(Me.GroupBox3)
        Me.DomainHeaderPanel.Controls.Add(Me.Label3)
        Me.DomainHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainHeaderPanel.Location = New System.Drawing.Point(0, 206)
        Me.DomainHeaderPanel.Name = "DomainHeaderPanel"
        Me.DomainHeaderPanel.Size = New System.Drawing.Size(721, 21)
        Me.DomainHeaderPanel.TabIndex = 97
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(108, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(653, 3)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Domain Mapping"
        '
        'UserOptionPanel
        '
        Me.UserOptionPanel.Controls.Add(Me.imgSelectedSite)
        Me.UserOptionPanel.Controls.Add(Me.UserPanel)
        Me.UserOptionPanel.Controls.Add(Me.MapCurrentUserRadioButton)
        Me.UserOptionPanel.Controls.Add(Me.UserTextBox)
        Me.UserOptionPanel.Controls.Add(Me.NoToUserOption)
        Me.UserOptionPanel.Controls.Add(Me.YesToUserOption)
        Me.UserOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserOptionPanel.Location = New System.Drawing.Point(0, 94)
        Me.UserOptionPanel.Name = "UserOptionPanel"
        Me.UserOptionPanel.Size = New System.Drawing.Size(721, 112)
        Me.UserOptionPanel.TabIndex = 95
        '
        'imgSelectedSite
        '
        Me.imgSelectedSite.Location = New System.Drawing.Point(703, 35)
        Me.imgSelectedSite.Name = "imgSelectedSite"
        Me.imgSelectedSite.Size = New System.Drawing.Size(16, 16)
        Me.imgSelectedSite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgSelectedSite.TabIndex = 93
        Me.imgSelectedSite.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.imgSelectedSite, "Action : The User Name mentioned will be mapped to the target User for all the map" &
        "ping option. If no mapping is specified for the user, then this value will be use" &
        "d for mapping.")
        '
        'UserPanel
        '
        Me.UserPanel.Controls.Add(Me.cboUserMapping)
        Me.UserPanel.Controls.Add(Me.LoadUserButton)
        Me.UserPanel.Location = New System.Drawing.Point(29, 82)
        Me.UserPanel.Name = "UserPanel"
        Me.UserPanel.Size = New System.Drawing.Size(190, 23)
        Me.UserPanel.TabIndex = 95
        '
        'cboUserMapping
        '
        Me.cboUserMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserMapping.FormattingEnabled = True
        Me.cboUserMapping.Location = New System.Drawing.Point(0, 2)
        Me.cboUserMapping.Name = "cboUserMapping"
        Me.cboUserMapping.Size = New System.Drawing.Size(152, 21)
        Me.cboUserMapping.TabIndex = 49
        '
        'LoadUserButton
        '
        Me.LoadUserButton.Location = New System.Drawing.Point(158, 0)
        Me.LoadUserButton.Name = "LoadUserButton"
        Me.LoadUserButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadUserButton.TabIndex = 56
        Me.LoadUserButton.Text = "..."
        Me.LoadUserButton.UseVisualStyleBackColor = True
        Me.LoadUserButton.Visible = False
        '
        'MapCurrentUserRadioButton
        '
        Me.MapCurrentUserRadioButton.AutoSize = True
        Me.MapCurrentUserRadioButton.Checked = True
        Me.MapCurrentUserRadioButton.Location = New System.Drawing.Point(11, 8)
        Me.MapCurrentUserRadioButton.Name = "MapCurrentUserRadioButton"
        Me.MapCurrentUserRadioButton.Size = New System.Drawing.Size(591, 17)
        Me.MapCurrentUserRadioButton.TabIndex = 94
        Me.MapCurrentUserRadioButton.TabStop = True
        Me.MapCurrentUserRadioButton.Text = "Do you want to map the User Name of the logged in user at the time of export with" &
        " your XPlica user mapping option?"
        Me.MapCurrentUserRadioButton.UseVisualStyleBackColor = True
        '
        'UserTextBox
        '
        Me.UserTextBox.Enabled = False
        Me.UserTextBox.Location = New System.Drawing.Point(545, 33)
        Me.UserTextBox.Name = "UserTextBox"
        Me.UserTextBox.Size = New System.Drawing.Size(154, 20)
        Me.UserTextBox.TabIndex = 93
        '
        'NoToUserOption
        '
        Me.NoToUserOption.AutoSize = True
        Me.NoToUserOption.Location = New System.Drawing.Point(11, 34)
        Me.NoToUserOption.Name = "NoToUserOption"
        Me.NoToUserOption.Size = New System.Drawing.Size(505, 17)
        Me.NoToUserOption.TabIndex = 92
        Me.NoToUserOption.Text = "Do you want to map the User to a fixed User in the Target System (No of Target Fi" &
    "les will be reduced)?"
        Me.NoToUserOption.UseVisualStyleBackColor = True
        '
        'YesToUserOption
        '
        Me.YesToUserOption.AutoSize = True
        Me.YesToUserOption.Location = New System.Drawing.Point(11, 59)
        Me.YesToUserOption.Name = "YesToUserOption"
        Me.YesToUserOption.Size = New System.Drawing.Size(654, 17)
        Me.YesToUserOption.TabIndex = 91
        Me.YesToUserOption.Text = "Do you want to map the User to an existing User with in the Target System (No of " &
    "Target Files will be increased)?"
        Me.YesToUserOption.UseVisualStyleBackColor = True
        '
        'UserHeaderpanel
        '
        Me.UserHeaderpanel.Controls.Add(Me.GroupBox1)
        Me.UserHeaderpanel.Controls.Add(Me.Label1)
        Me.UserHeaderpanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserHeaderpanel.Location = New System.Drawing.Point(0, 73)
        Me.UserHeaderpanel.Name = "UserHeaderpanel"
        Me.UserHeaderpanel.Size = New System.Drawing.Size(721, 21)
        Me.UserHeaderpanel.TabIndex = 94
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(93, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(653, 3)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "User Mapping"
        '
        'ColumnPanel
        '
        Me.ColumnPanel.Controls.Add(Me.LoadColumButton)
        Me.ColumnPanel.Controls.Add(Me.MapUsingPanel)
        Me.ColumnPanel.Controls.Add(Me.Label11)
        Me.ColumnPanel.Controls.Add(Me.columnMappingCombo)
        Me.ColumnPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnPanel.Location = New System.Drawing.Point(0, 46)
        Me.ColumnPanel.Name = "ColumnPanel"
        Me.ColumnPanel.Size = New System.Drawing.Size(721, 27)
        Me.ColumnPanel.TabIndex = 93
        '
        'LoadColumButton
        '
        Me.LoadColumButton.Location = New System.Drawing.Point(328, 1)
        Me.LoadColumButton.Name = "LoadColumButton"
        Me.LoadColumButton.Size = New System.Drawing.Size(28, 23)
        Me.LoadColumButton.TabIndex = 54
        Me.LoadColumButton.Text = "..."
        Me.LoadColumButton.UseVisualStyleBackColor = True
        Me.LoadColumButton.Visible = False
        '
        'MapUsingPanel
        '
        Me.MapUsingPanel.Controls.Add(Me.optDisplayName)
        Me.MapUsingPanel.Controls.Add(Me.optInternalName)
        Me.MapUsingPanel.Controls.Add(Me.Label6)
        Me.MapUsingPanel.Location = New System.Drawing.Point(373, -1)
        Me.MapUsingPanel.Name = "MapUsingPanel"
        Me.MapUsingPanel.Size = New System.Drawing.Size(300, 29)
        Me.MapUsingPanel.TabIndex = 52
        '
        'optDisplayName
        '
        Me.optDisplayName.AutoSize = True
        Me.optDisplayName.Checked = True
        Me.optDisplayName.Location = New System.Drawing.Point(110, 5)
        Me.optDisplayName.Name = "optDisplayName"
        Me.optDisplayName.Size = New System.Drawing.Size(88, 17)
        Me.optDisplayName.TabIndex = 49
        Me.optDisplayName.TabStop = True
        Me.optDisplayName.Text = "Display Name"
        Me.optDisplayName.UseVisualStyleBackColor = True
        '
        'optInternalName
        '
        Me.optInternalName.AutoSize = True
        Me.optInternalName.Location = New System.Drawing.Point(204, 5)
        Me.optInternalName.Name = "optInternalName"
        Me.optInternalName.Size = New System.Drawing.Size(89, 17)
        Me.optInternalName.TabIndex = 50
        Me.optInternalName.Text = "Internal Name"
        Me.optInternalName.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 13)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Map Columns Using"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(4, 6)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(139, 13)
        Me.Label11.TabIndex = 48
        Me.Label11.Text = "Column Mapping Option"
        '
        'columnMappingCombo
        '
        Me.columnMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.columnMappingCombo.FormattingEnabled = True
        Me.columnMappingCombo.Location = New System.Drawing.Point(170, 3)
        Me.columnMappingCombo.Name = "columnMappingCombo"
        Me.columnMappingCombo.Size = New System.Drawing.Size(152, 21)
        Me.columnMappingCombo.TabIndex = 1
        '
        'ColumnOptionPanel
        '
        Me.ColumnOptionPanel.Controls.Add(Me.NoToColumnOption)
        Me.ColumnOptionPanel.Controls.Add(Me.YesToColumnOption)
        Me.ColumnOptionPanel.Controls.Add(Me.Label12)
        Me.ColumnOptionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnOptionPanel.Location = New System.Drawing.Point(0, 21)
        Me.ColumnOptionPanel.Name = "ColumnOptionPanel"
        Me.ColumnOptionPanel.Size = New System.Drawing.Size(721, 25)
        Me.ColumnOptionPanel.TabIndex = 92
        '
        'NoToColumnOption
        '
        Me.NoToColumnOption.AutoSize = True
        Me.NoToColumnOption.Location = New System.Drawing.Point(360, 2)
        Me.NoToColumnOption.Name = "NoToColumnOption"
        Me.NoToColumnOption.Size = New System.Drawing.Size(39, 17)
        Me.NoToColumnOption.TabIndex = 92
        Me.NoToColumnOption.Text = "No"
        Me.NoToColumnOption.UseVisualStyleBackColor = True
        '
        'YesToColumnOption
        '
        Me.YesToColumnOption.AutoSize = True
        Me.YesToColumnOption.Checked = True
        Me.YesToColumnOption.Location = New System.Drawing.Point(312, 2)
        Me.YesToColumnOption.Name = "YesToColumnOption"
        Me.YesToColumnOption.Size = New System.Drawing.Size(43, 17)
        Me.YesToColumnOption.TabIndex = 91
        Me.YesToColumnOption.TabStop = True
        Me.YesToColumnOption.Text = "Yes"
        Me.YesToColumnOption.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(294, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Do you want to update the system Column in an existing Target List?"
        '
        'ColumnHeaderPanel
        '
        Me.ColumnHeaderPanel.Controls.Add(Me.GroupBox2)
        Me.ColumnHeaderPanel.Controls.Add(Me.Label8)
        Me.ColumnHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ColumnHeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.ColumnHeaderPanel.Name = "ColumnHeaderPanel"
        Me.ColumnHeaderPanel.Size = New System.Drawing.Size(721, 21)
        Me.ColumnHeaderPanel.TabIndex = 91
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(109, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(653, 3)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(3, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Column Mapping"
        '
        'TemplateToolTip
        '
        Me.TemplateToolTip.IsBalloon = True
        '
        'MappingView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Description = "Specify the Mapping details."
        Me.Name = "MappingView"
        Me.Size = New System.Drawing.Size(725, 500)
        Me.Title = "Mapping Details"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.SystemUserMappingPanel.ResumeLayout(False)
        Me.PermissionOption.ResumeLayout(False)
        Me.PermissionOption.PerformLayout()
        Me.PermissionOptionPanel.ResumeLayout(False)
        Me.PermissionOptionPanel.PerformLayout()
        Me.PermissionHeaderPanel.ResumeLayout(False)
        Me.PermissionHeaderPanel.PerformLayout()
        Me.SiteAndListOption.ResumeLayout(False)
        Me.SiteAndListOption.PerformLayout()
        Me.SiteAndListOptionPanel.ResumeLayout(False)
        Me.SiteAndListOptionPanel.PerformLayout()
        Me.SiteAndListHeaderPanel.ResumeLayout(False)
        Me.SiteAndListHeaderPanel.PerformLayout()
        Me.DomainOption.ResumeLayout(False)
        Me.DomainOption.PerformLayout()
        Me.DomainOptionPanel.ResumeLayout(False)
        Me.DomainOptionPanel.PerformLayout()
        Me.DomainHeaderPanel.ResumeLayout(False)
        Me.DomainHeaderPanel.PerformLayout()
        Me.UserOptionPanel.ResumeLayout(False)
        Me.UserOptionPanel.PerformLayout()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UserPanel.ResumeLayout(False)
        Me.UserHeaderpanel.ResumeLayout(False)
        Me.UserHeaderpanel.PerformLayout()
        Me.ColumnPanel.ResumeLayout(False)
        Me.ColumnPanel.PerformLayout()
        Me.MapUsingPanel.ResumeLayout(False)
        Me.MapUsingPanel.PerformLayout()
        Me.ColumnOptionPanel.ResumeLayout(False)
        Me.ColumnOptionPanel.PerformLayout()
        Me.ColumnHeaderPanel.ResumeLayout(False)
        Me.ColumnHeaderPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ManageTemplateButton As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SystemUserMappingPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents columnMappingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents cboUserMapping As System.Windows.Forms.ComboBox
    Friend WithEvents UserOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToUserOption As System.Windows.Forms.RadioButton
    Friend WithEvents UserHeaderpanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnPanel As System.Windows.Forms.Panel
    Friend WithEvents MapUsingPanel As System.Windows.Forms.Panel
    Friend WithEvents optDisplayName As System.Windows.Forms.RadioButton
    Friend WithEvents optInternalName As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ColumnOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToColumnOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToColumnOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DomainOption As System.Windows.Forms.Panel
    Friend WithEvents cboDomainMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents DomainOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToDomainOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToDomainOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DomainHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SiteAndListOption As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents listCreationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents SiteAndListOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToSiteAndListOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToSiteAndListOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SiteAndListHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PermissionOption As System.Windows.Forms.Panel
    Friend WithEvents permissionMappingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PermissionOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents NoToPermissionOption As System.Windows.Forms.RadioButton
    Friend WithEvents YesToPermissionOption As System.Windows.Forms.RadioButton
    Friend WithEvents PermissionHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LoadPermissionButton As System.Windows.Forms.Button
    Friend WithEvents LoadTemplateButton As System.Windows.Forms.Button
    Friend WithEvents LoadDomainButton As System.Windows.Forms.Button
    Friend WithEvents LoadUserButton As System.Windows.Forms.Button
    Friend WithEvents LoadColumButton As System.Windows.Forms.Button
    Friend WithEvents UserTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MapCurrentUserRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UserPanel As System.Windows.Forms.Panel
    Friend WithEvents imgSelectedSite As System.Windows.Forms.PictureBox
    Friend WithEvents TemplateToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
