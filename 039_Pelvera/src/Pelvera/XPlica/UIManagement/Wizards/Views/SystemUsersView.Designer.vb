Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemUsersView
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
        Me.ManageTemplateButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnCheckWebService = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SystemUserMappingPanel = New System.Windows.Forms.Panel()
        Me.MapUsingPanel = New System.Windows.Forms.Panel()
        Me.optDisplayName = New System.Windows.Forms.RadioButton()
        Me.optInternalName = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.permissionMappingCombo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.listCreationCombo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.columnMappingCombo = New System.Windows.Forms.ComboBox()
        Me.cboUserMapping = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboDomainMapping = New System.Windows.Forms.ComboBox()
        Me.cmbColumnCreationSettings = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SystemUserMappingPanel.SuspendLayout()
        Me.MapUsingPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ManageTemplateButton
        '
        Me.ManageTemplateButton.Location = New System.Drawing.Point(134, 4)
        Me.ManageTemplateButton.Name = "ManageTemplateButton"
        Me.ManageTemplateButton.Size = New System.Drawing.Size(118, 23)
        Me.ManageTemplateButton.TabIndex = 6
        Me.ManageTemplateButton.Text = "Manage Templates"
        Me.ManageTemplateButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 335)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(630, 31)
        Me.Panel2.TabIndex = 11
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnCheckWebService)
        Me.Panel3.Controls.Add(Me.ManageTemplateButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(375, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(255, 31)
        Me.Panel3.TabIndex = 12
        '
        'btnCheckWebService
        '
        Me.btnCheckWebService.Location = New System.Drawing.Point(3, 4)
        Me.btnCheckWebService.Name = "btnCheckWebService"
        Me.btnCheckWebService.Size = New System.Drawing.Size(125, 23)
        Me.btnCheckWebService.TabIndex = 5
        Me.btnCheckWebService.Text = "Check Web Service"
        Me.btnCheckWebService.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SystemUserMappingPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(630, 335)
        Me.Panel1.TabIndex = 12
        '
        'SystemUserMappingPanel
        '
        Me.SystemUserMappingPanel.Controls.Add(Me.cmbColumnCreationSettings)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label7)
        Me.SystemUserMappingPanel.Controls.Add(Me.MapUsingPanel)
        Me.SystemUserMappingPanel.Controls.Add(Me.permissionMappingCombo)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label2)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label5)
        Me.SystemUserMappingPanel.Controls.Add(Me.listCreationCombo)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label1)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label9)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label3)
        Me.SystemUserMappingPanel.Controls.Add(Me.columnMappingCombo)
        Me.SystemUserMappingPanel.Controls.Add(Me.cboUserMapping)
        Me.SystemUserMappingPanel.Controls.Add(Me.Label4)
        Me.SystemUserMappingPanel.Controls.Add(Me.cboDomainMapping)
        Me.SystemUserMappingPanel.Location = New System.Drawing.Point(1, 3)
        Me.SystemUserMappingPanel.Name = "SystemUserMappingPanel"
        Me.SystemUserMappingPanel.Size = New System.Drawing.Size(627, 330)
        Me.SystemUserMappingPanel.TabIndex = 10
        '
        'MapUsingPanel
        '
        Me.MapUsingPanel.Controls.Add(Me.optDisplayName)
        Me.MapUsingPanel.Controls.Add(Me.optInternalName)
        Me.MapUsingPanel.Controls.Add(Me.Label6)
        Me.MapUsingPanel.Location = New System.Drawing.Point(330, 7)
        Me.MapUsingPanel.Name = "MapUsingPanel"
        Me.MapUsingPanel.Size = New System.Drawing.Size(300, 29)
        Me.MapUsingPanel.TabIndex = 51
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
        Me.Label6.Text = "Map  Column  Using"
        '
        'permissionMappingCombo
        '
        Me.permissionMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.permissionMappingCombo.FormattingEnabled = True
        Me.permissionMappingCombo.Location = New System.Drawing.Point(175, 117)
        Me.permissionMappingCombo.Name = "permissionMappingCombo"
        Me.permissionMappingCombo.Size = New System.Drawing.Size(152, 21)
        Me.permissionMappingCombo.TabIndex = 44
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Permission  Mapping Template"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(333, 95)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(259, 13)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Imports to the Import Library, instead of via CSV file"
        '
        'listCreationCombo
        '
        Me.listCreationCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listCreationCombo.FormattingEnabled = True
        Me.listCreationCombo.Location = New System.Drawing.Point(175, 90)
        Me.listCreationCombo.Name = "listCreationCombo"
        Me.listCreationCombo.Size = New System.Drawing.Size(152, 21)
        Me.listCreationCombo.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 13)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "Column Mapping Template"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 93)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(159, 13)
        Me.Label9.TabIndex = 40
        Me.Label9.Text = "List Creation Option Template"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "System User Mapping"
        '
        'columnMappingCombo
        '
        Me.columnMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.columnMappingCombo.FormattingEnabled = True
        Me.columnMappingCombo.Location = New System.Drawing.Point(175, 10)
        Me.columnMappingCombo.Name = "columnMappingCombo"
        Me.columnMappingCombo.Size = New System.Drawing.Size(152, 21)
        Me.columnMappingCombo.TabIndex = 1
        '
        'cboUserMapping
        '
        Me.cboUserMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserMapping.FormattingEnabled = True
        Me.cboUserMapping.Location = New System.Drawing.Point(175, 37)
        Me.cboUserMapping.Name = "cboUserMapping"
        Me.cboUserMapping.Size = New System.Drawing.Size(152, 21)
        Me.cboUserMapping.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(137, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Domain Mapping Template"
        '
        'cboDomainMapping
        '
        Me.cboDomainMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDomainMapping.FormattingEnabled = True
        Me.cboDomainMapping.Location = New System.Drawing.Point(175, 63)
        Me.cboDomainMapping.Name = "cboDomainMapping"
        Me.cboDomainMapping.Size = New System.Drawing.Size(152, 21)
        Me.cboDomainMapping.TabIndex = 3
        '
        'cmbColumnCreationSettings
        '
        Me.cmbColumnCreationSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColumnCreationSettings.FormattingEnabled = True
        Me.cmbColumnCreationSettings.Location = New System.Drawing.Point(175, 144)
        Me.cmbColumnCreationSettings.Name = "cmbColumnCreationSettings"
        Me.cmbColumnCreationSettings.Size = New System.Drawing.Size(152, 21)
        Me.cmbColumnCreationSettings.TabIndex = 63
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 147)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 13)
        Me.Label7.TabIndex = 62
        Me.Label7.Text = "Column Creation  "
        '
        'SystemUsersView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Description = "Specify the system user settings"
        Me.Name = "SystemUsersView"
        Me.Size = New System.Drawing.Size(630, 366)
        Me.Title = "System User Settings"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.SystemUserMappingPanel.ResumeLayout(False)
        Me.SystemUserMappingPanel.PerformLayout()
        Me.MapUsingPanel.ResumeLayout(False)
        Me.MapUsingPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ManageTemplateButton As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SystemUserMappingPanel As System.Windows.Forms.Panel
    Friend WithEvents btnCheckWebService As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents listCreationCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents columnMappingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDomainMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboUserMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents permissionMappingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents optInternalName As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents optDisplayName As System.Windows.Forms.RadioButton
    Friend WithEvents MapUsingPanel As System.Windows.Forms.Panel
    Friend WithEvents cmbColumnCreationSettings As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label


End Class
End Namespace
