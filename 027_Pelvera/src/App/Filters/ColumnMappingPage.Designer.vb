Imports TaskWizard

Namespace App.Filters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnMappingPage
    Inherits WizardFramework.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.btnManageTemplates = New System.Windows.Forms.Button
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RenamingPanel = New System.Windows.Forms.Panel
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.MaxFileNameLengthTextBox = New System.Windows.Forms.TextBox
        Me.MaxFileNameLengthCheckBox = New System.Windows.Forms.CheckBox
        Me.cboFileOptions = New System.Windows.Forms.ComboBox
        Me.MaxFolderNameLengthTextBox = New System.Windows.Forms.TextBox
        Me.MaxFolderNameLengthCheckBox = New System.Windows.Forms.CheckBox
        Me.cboFolderOptions = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.PermissionPanel = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboPermissionMapping = New System.Windows.Forms.ComboBox
        Me.UserPanel = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboUserMapping = New System.Windows.Forms.ComboBox
        Me.DomainPanel = New System.Windows.Forms.Panel
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboDomainMapping = New System.Windows.Forms.ComboBox
        Me.FilePanel = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.FileModifiedDateValuePanel = New System.Windows.Forms.Panel
        Me.optNo = New System.Windows.Forms.RadioButton
        Me.optYes = New System.Windows.Forms.RadioButton
        Me.ValidateButton = New System.Windows.Forms.Button
        Me.cbocolumnMapping = New System.Windows.Forms.ComboBox
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel12.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.RenamingPanel.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.PermissionPanel.SuspendLayout()
        Me.UserPanel.SuspendLayout()
        Me.DomainPanel.SuspendLayout()
        Me.FilePanel.SuspendLayout()
        Me.FileModifiedDateValuePanel.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnManageTemplates
        '
        Me.btnManageTemplates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnManageTemplates.Location = New System.Drawing.Point(572, 2)
        Me.btnManageTemplates.Name = UiText.btnManageTemplates
        Me.btnManageTemplates.Size = New System.Drawing.Size(119, 25)
        Me.btnManageTemplates.TabIndex = 64
        Me.btnManageTemplates.Text = UiText.btnManageTemplatesText
        Me.btnManageTemplates.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.btnManageTemplates)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(0, 317)
        Me.Panel12.Name = UiText.pnl
        Me.Panel12.Size = New System.Drawing.Size(694, 27)
        Me.Panel12.TabIndex = 66
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RenamingPanel)
        Me.Panel1.Controls.Add(Me.PermissionPanel)
        Me.Panel1.Controls.Add(Me.UserPanel)
        Me.Panel1.Controls.Add(Me.DomainPanel)
        Me.Panel1.Controls.Add(Me.FilePanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = UiText.pnl1
        Me.Panel1.Size = New System.Drawing.Size(694, 317)
        Me.Panel1.TabIndex = 67
        '
        'RenamingPanel
        '
        Me.RenamingPanel.Controls.Add(Me.Panel14)
        Me.RenamingPanel.Controls.Add(Me.MaxFolderNameLengthTextBox)
        Me.RenamingPanel.Controls.Add(Me.MaxFolderNameLengthCheckBox)
        Me.RenamingPanel.Controls.Add(Me.cboFolderOptions)
        Me.RenamingPanel.Controls.Add(Me.Label2)
        Me.RenamingPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.RenamingPanel.Location = New System.Drawing.Point(0, 156)
        Me.RenamingPanel.Name = UiText.RenamingPanel
        Me.RenamingPanel.Size = New System.Drawing.Size(694, 66)
        Me.RenamingPanel.TabIndex = 84
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Label6)
        Me.Panel14.Controls.Add(Me.MaxFileNameLengthTextBox)
        Me.Panel14.Controls.Add(Me.MaxFileNameLengthCheckBox)
        Me.Panel14.Controls.Add(Me.cboFileOptions)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel14.Location = New System.Drawing.Point(0, 36)
        Me.Panel14.Name = UiText.pnl2
        Me.Panel14.Size = New System.Drawing.Size(694, 30)
        Me.Panel14.TabIndex = 59
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(69, 9)
        Me.Label6.Name = UiText.lbl1
        Me.Label6.Size = New System.Drawing.Size(104, 13)
        Me.Label6.TabIndex = 62
        Me.Label6.Text = UiText.lblFileName
        '
        'MaxFileNameLengthTextBox
        '
        Me.MaxFileNameLengthTextBox.Enabled = False
        Me.MaxFileNameLengthTextBox.Location = New System.Drawing.Point(545, 5)
        Me.MaxFileNameLengthTextBox.Name = UiText.MaxFileNameLengthTextBox
        Me.MaxFileNameLengthTextBox.Size = New System.Drawing.Size(75, 21)
        Me.MaxFileNameLengthTextBox.TabIndex = 61
        Me.MaxFileNameLengthTextBox.Text = UiText.fiftyhundred
        '
        'MaxFileNameLengthCheckBox
        '
        Me.MaxFileNameLengthCheckBox.AutoSize = True
        Me.MaxFileNameLengthCheckBox.Location = New System.Drawing.Point(349, 8)
        Me.MaxFileNameLengthCheckBox.Name = UiText.MaxFileNameLengthCheckBox
        Me.MaxFileNameLengthCheckBox.Size = New System.Drawing.Size(180, 17)
        Me.MaxFileNameLengthCheckBox.TabIndex = 63
        Me.MaxFileNameLengthCheckBox.Text = UiText.lblmaxNLengthCheckBox
        Me.MaxFileNameLengthCheckBox.UseVisualStyleBackColor = True
        '
        'cboFileOptions
        '
        Me.cboFileOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFileOptions.FormattingEnabled = True
        Me.cboFileOptions.Location = New System.Drawing.Point(177, 5)
        Me.cboFileOptions.Name = UiText.cboFileOptions
        Me.cboFileOptions.Size = New System.Drawing.Size(162, 21)
        Me.cboFileOptions.TabIndex = 60
        '
        'MaxFolderNameLengthTextBox
        '
        Me.MaxFolderNameLengthTextBox.Enabled = False
        Me.MaxFolderNameLengthTextBox.Location = New System.Drawing.Point(545, 9)
        Me.MaxFolderNameLengthTextBox.Name = UiText.MaxFolderNameLengthTextBox
        Me.MaxFolderNameLengthTextBox.Size = New System.Drawing.Size(75, 21)
        Me.MaxFolderNameLengthTextBox.TabIndex = 54
        Me.MaxFolderNameLengthTextBox.Text = UiText.fiftyhundred
        '
        'MaxFolderNameLengthCheckBox
        '
        Me.MaxFolderNameLengthCheckBox.AutoSize = True
        Me.MaxFolderNameLengthCheckBox.Location = New System.Drawing.Point(349, 11)
        Me.MaxFolderNameLengthCheckBox.Name = UiText.MaxFolderNameLengthCheckBox
        Me.MaxFolderNameLengthCheckBox.Size = New System.Drawing.Size(194, 17)
        Me.MaxFolderNameLengthCheckBox.TabIndex = 60
        Me.MaxFolderNameLengthCheckBox.Text = UiText.lblMaxFolderNameLengthCheckBox
        Me.MaxFolderNameLengthCheckBox.UseVisualStyleBackColor = True
        '
        'cboFolderOptions
        '
        Me.cboFolderOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFolderOptions.FormattingEnabled = True
        Me.cboFolderOptions.Location = New System.Drawing.Point(177, 9)
        Me.cboFolderOptions.Name = UiText.cboFolderOptions
        Me.cboFolderOptions.Size = New System.Drawing.Size(162, 21)
        Me.cboFolderOptions.TabIndex = 49
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(55, 12)
        Me.Label2.Name = UiText.lblFolder
        Me.Label2.Size = New System.Drawing.Size(118, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = UiText.lblFolderName
        '
        'PermissionPanel
        '
        Me.PermissionPanel.Controls.Add(Me.Label9)
        Me.PermissionPanel.Controls.Add(Me.Label8)
        Me.PermissionPanel.Controls.Add(Me.cboPermissionMapping)
        Me.PermissionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PermissionPanel.Location = New System.Drawing.Point(0, 126)
        Me.PermissionPanel.Name = UiText.PermissionPanel
        Me.PermissionPanel.Size = New System.Drawing.Size(694, 30)
        Me.PermissionPanel.TabIndex = 83
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(347, 8)
        Me.Label9.Name = UiText.lblOptional
        Me.Label9.Size = New System.Drawing.Size(156, 13)
        Me.Label9.TabIndex = 52
        Me.Label9.Text = UiText.lblPermissionOptional
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(19, 8)
        Me.Label8.Name = UiText.lblUser
        Me.Label8.Size = New System.Drawing.Size(154, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = UiText.lblPermission
        '
        'cboPermissionMapping
        '
        Me.cboPermissionMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPermissionMapping.FormattingEnabled = True
        Me.cboPermissionMapping.Location = New System.Drawing.Point(177, 5)
        Me.cboPermissionMapping.Name = UiText.cboPermissionMapping
        Me.cboPermissionMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboPermissionMapping.TabIndex = 3
        '
        'UserPanel
        '
        Me.UserPanel.Controls.Add(Me.Label4)
        Me.UserPanel.Controls.Add(Me.Label5)
        Me.UserPanel.Controls.Add(Me.cboUserMapping)
        Me.UserPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserPanel.Location = New System.Drawing.Point(0, 96)
        Me.UserPanel.Name = UiText.UserPanel
        Me.UserPanel.Size = New System.Drawing.Size(694, 30)
        Me.UserPanel.TabIndex = 82
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(347, 6)
        Me.Label4.Name = UiText.lbl99
        Me.Label4.Size = New System.Drawing.Size(274, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = UiText.xlblOptional
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 6)
        Me.Label5.Name = UiText.lblAlternateproperty
        Me.Label5.Size = New System.Drawing.Size(164, 13)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = UiText.lbluser1
        '
        'cboUserMapping
        '
        Me.cboUserMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserMapping.FormattingEnabled = True
        Me.cboUserMapping.Location = New System.Drawing.Point(177, 3)
        Me.cboUserMapping.Name = UiText.cboUserMapping
        Me.cboUserMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboUserMapping.TabIndex = 49
        '
        'DomainPanel
        '
        Me.DomainPanel.Controls.Add(Me.Label10)
        Me.DomainPanel.Controls.Add(Me.Label1)
        Me.DomainPanel.Controls.Add(Me.cboDomainMapping)
        Me.DomainPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainPanel.Location = New System.Drawing.Point(0, 65)
        Me.DomainPanel.Name = UiText.DomainPanel
        Me.DomainPanel.Size = New System.Drawing.Size(694, 31)
        Me.DomainPanel.TabIndex = 81
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(347, 7)
        Me.Label10.Name = UiText.lblNote2
        Me.Label10.Size = New System.Drawing.Size(274, 13)
        Me.Label10.TabIndex = 53
        Me.Label10.Text = UiText.xlblOptional
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(34, 7)
        Me.Label1.Name = UiText.lblDomain
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = UiText.lblDomainText
        '
        'cboDomainMapping
        '
        Me.cboDomainMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDomainMapping.FormattingEnabled = True
        Me.cboDomainMapping.Location = New System.Drawing.Point(177, 4)
        Me.cboDomainMapping.Name = UiText.cboDomainMapping
        Me.cboDomainMapping.Size = New System.Drawing.Size(162, 21)
        Me.cboDomainMapping.TabIndex = 1
        '
        'FilePanel
        '
        Me.FilePanel.Controls.Add(Me.Label7)
        Me.FilePanel.Controls.Add(Me.Label3)
        Me.FilePanel.Controls.Add(Me.FileModifiedDateValuePanel)
        Me.FilePanel.Controls.Add(Me.ValidateButton)
        Me.FilePanel.Controls.Add(Me.cbocolumnMapping)
        Me.FilePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FilePanel.Location = New System.Drawing.Point(0, 0)
        Me.FilePanel.Name = UiText.FilePanel
        Me.FilePanel.Size = New System.Drawing.Size(694, 65)
        Me.FilePanel.TabIndex = 66
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(174, 42)
        Me.Label7.Name = UiText.lblNote1
        Me.Label7.Size = New System.Drawing.Size(244, 13)
        Me.Label7.TabIndex = 55
        Me.Label7.Text = UiText.lblNote
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(35, 15)
        Me.Label3.Name = UiText.lblColumns
        Me.Label3.Size = New System.Drawing.Size(136, 13)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = UiText.lblColumnMapping
        '
        'FileModifiedDateValuePanel
        '
        Me.FileModifiedDateValuePanel.Controls.Add(Me.optNo)
        Me.FileModifiedDateValuePanel.Controls.Add(Me.optYes)
        Me.FileModifiedDateValuePanel.Location = New System.Drawing.Point(421, 38)
        Me.FileModifiedDateValuePanel.Name = UiText.FileModifiedDateValuePanel
        Me.FileModifiedDateValuePanel.Size = New System.Drawing.Size(91, 23)
        Me.FileModifiedDateValuePanel.TabIndex = 52
        '
        'optNo
        '
        Me.optNo.AutoSize = True
        Me.optNo.Location = New System.Drawing.Point(51, 3)
        Me.optNo.Name = UiText.optNo
        Me.optNo.Size = New System.Drawing.Size(38, 17)
        Me.optNo.TabIndex = 52
        Me.optNo.Text = UiText.optNo1
        Me.optNo.UseVisualStyleBackColor = True
        '
        'optYes
        '
        Me.optYes.AutoSize = True
        Me.optYes.Checked = True
        Me.optYes.Location = New System.Drawing.Point(3, 3)
        Me.optYes.Name = UiText.optYes
        Me.optYes.Size = New System.Drawing.Size(42, 17)
        Me.optYes.TabIndex = 51
        Me.optYes.TabStop = True
        Me.optYes.Text = UiText.lblYes
        Me.optYes.UseVisualStyleBackColor = True
        '
        'ValidateButton
        '
        Me.ValidateButton.Location = New System.Drawing.Point(359, 9)
        Me.ValidateButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ValidateButton.Name = UiText.ValidateButton
        Me.ValidateButton.Size = New System.Drawing.Size(119, 25)
        Me.ValidateButton.TabIndex = 54
        Me.ValidateButton.Text = UiText.lblValidateMapping
        Me.ValidateButton.UseVisualStyleBackColor = True
        Me.ValidateButton.Visible = False
        '
        'cbocolumnMapping
        '
        Me.cbocolumnMapping.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbocolumnMapping.FormattingEnabled = True
        Me.cbocolumnMapping.Location = New System.Drawing.Point(177, 12)
        Me.cbocolumnMapping.Name = UiText.cbocolumnMapping
        Me.cbocolumnMapping.Size = New System.Drawing.Size(162, 21)
        Me.cbocolumnMapping.TabIndex = 51
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ColumnMappingPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel12)
        Me.PageTitle = UiText.ColumnMappingPageTitle
        Me.Name = UiText.ColumnMappingPageName
        Me.Size = New System.Drawing.Size(694, 344)
        Me.PageDescription = UiText.editmappingsettings_Text
        Me.Panel12.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.RenamingPanel.ResumeLayout(False)
        Me.RenamingPanel.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.PermissionPanel.ResumeLayout(False)
        Me.PermissionPanel.PerformLayout()
        Me.UserPanel.ResumeLayout(False)
        Me.UserPanel.PerformLayout()
        Me.DomainPanel.ResumeLayout(False)
        Me.DomainPanel.PerformLayout()
        Me.FilePanel.ResumeLayout(False)
        Me.FilePanel.PerformLayout()
        Me.FileModifiedDateValuePanel.ResumeLayout(False)
        Me.FileModifiedDateValuePanel.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnManageTemplates As System.Windows.Forms.Button
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FilePanel As System.Windows.Forms.Panel
    Friend WithEvents PermissionPanel As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboPermissionMapping As System.Windows.Forms.ComboBox
    Friend WithEvents UserPanel As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboUserMapping As System.Windows.Forms.ComboBox
    Friend WithEvents DomainPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDomainMapping As System.Windows.Forms.ComboBox
    Friend WithEvents RenamingPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MaxFileNameLengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxFileNameLengthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents cboFileOptions As System.Windows.Forms.ComboBox
    Friend WithEvents MaxFolderNameLengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxFolderNameLengthCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents cboFolderOptions As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FileModifiedDateValuePanel As System.Windows.Forms.Panel
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents ValidateButton As System.Windows.Forms.Button
    Friend WithEvents cbocolumnMapping As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
End Namespace
