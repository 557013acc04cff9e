Imports Pelvera.XPlica.Exporting.Model

Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingTemplatesPage
    Inherits WizardViews.WizardPageBase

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
        Me.EditTemplatesButton = New System.Windows.Forms.Button()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.CheckServiceButton = New System.Windows.Forms.Button()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.MappingPanel = New System.Windows.Forms.Panel()
        Me.MappingModePanel = New System.Windows.Forms.Panel()
        Me.DisplayNameRadio = New System.Windows.Forms.RadioButton()
        Me.InternalNameRadio = New System.Windows.Forms.RadioButton()
        Me.MappingModeLabel = New System.Windows.Forms.Label()
        Me.PermissionMappingCombo = New System.Windows.Forms.ComboBox()
        Me.PermissionMappingLabel = New System.Windows.Forms.Label()
        Me.ListCreationHintLabel = New System.Windows.Forms.Label()
        Me.ListCreationOptionCombo = New System.Windows.Forms.ComboBox()
        Me.ColumnMappingLabel = New System.Windows.Forms.Label()
        Me.ListCreationLabel = New System.Windows.Forms.Label()
        Me.UserTemplateLabel = New System.Windows.Forms.Label()
        Me.ColumnMappingCombo = New System.Windows.Forms.ComboBox()
        Me.UserTemplateCombo = New System.Windows.Forms.ComboBox()
        Me.DomainTemplateLabel = New System.Windows.Forms.Label()
        Me.DomainTemplateCombo = New System.Windows.Forms.ComboBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BottomPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.MappingPanel.SuspendLayout()
        Me.MappingModePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'EditTemplatesButton
        '
        Me.EditTemplatesButton.Location = New System.Drawing.Point(134, 4)
        Me.EditTemplatesButton.Name = Strings2.fys()
        Me.EditTemplatesButton.Size = New System.Drawing.Size(118, 23)
        Me.EditTemplatesButton.TabIndex = 6
        Me.EditTemplatesButton.Text = Strings2.fyt()
        Me.EditTemplatesButton.UseVisualStyleBackColor = True
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.ButtonPanel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 335)
        Me.BottomPanel.Name = Strings2.ΐ()
        Me.BottomPanel.Size = New System.Drawing.Size(630, 31)
        Me.BottomPanel.TabIndex = 11
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CheckServiceButton)
        Me.ButtonPanel.Controls.Add(Me.EditTemplatesButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonPanel.Location = New System.Drawing.Point(375, 0)
        Me.ButtonPanel.Name = Strings2.ώ()
        Me.ButtonPanel.Size = New System.Drawing.Size(255, 31)
        Me.ButtonPanel.TabIndex = 12
        '
        'CheckServiceButton
        '
        Me.CheckServiceButton.Location = New System.Drawing.Point(3, 4)
        Me.CheckServiceButton.Name = Strings2.fyu()
        Me.CheckServiceButton.Size = New System.Drawing.Size(125, 23)
        Me.CheckServiceButton.TabIndex = 5
        Me.CheckServiceButton.Text = Strings2.fyv()
        Me.CheckServiceButton.UseVisualStyleBackColor = True
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.MappingPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = Strings2.Ζ()
        Me.ContentPanel.Size = New System.Drawing.Size(630, 335)
        Me.ContentPanel.TabIndex = 12
        '
        'MappingPanel
        '
        Me.MappingPanel.Controls.Add(Me.MappingModePanel)
        Me.MappingPanel.Controls.Add(Me.PermissionMappingCombo)
        Me.MappingPanel.Controls.Add(Me.PermissionMappingLabel)
        Me.MappingPanel.Controls.Add(Me.ListCreationHintLabel)
        Me.MappingPanel.Controls.Add(Me.ListCreationOptionCombo)
        Me.MappingPanel.Controls.Add(Me.ColumnMappingLabel)
        Me.MappingPanel.Controls.Add(Me.ListCreationLabel)
        Me.MappingPanel.Controls.Add(Me.UserTemplateLabel)
        Me.MappingPanel.Controls.Add(Me.ColumnMappingCombo)
        Me.MappingPanel.Controls.Add(Me.UserTemplateCombo)
        Me.MappingPanel.Controls.Add(Me.DomainTemplateLabel)
        Me.MappingPanel.Controls.Add(Me.DomainTemplateCombo)
        Me.MappingPanel.Location = New System.Drawing.Point(1, 3)
        Me.MappingPanel.Name = Strings2.fyw()
        Me.MappingPanel.Size = New System.Drawing.Size(627, 330)
        Me.MappingPanel.TabIndex = 10
        '
        'MappingModePanel
        '
        Me.MappingModePanel.Controls.Add(Me.DisplayNameRadio)
        Me.MappingModePanel.Controls.Add(Me.InternalNameRadio)
        Me.MappingModePanel.Controls.Add(Me.MappingModeLabel)
        Me.MappingModePanel.Location = New System.Drawing.Point(330, 7)
        Me.MappingModePanel.Name = Strings2.fyx()
        Me.MappingModePanel.Size = New System.Drawing.Size(300, 29)
        Me.MappingModePanel.TabIndex = 51
        '
        'DisplayNameRadio
        '
        Me.DisplayNameRadio.AutoSize = True
        Me.DisplayNameRadio.Checked = True
        Me.DisplayNameRadio.Location = New System.Drawing.Point(110, 5)
        Me.DisplayNameRadio.Name = Strings2.fyy()
        Me.DisplayNameRadio.Size = New System.Drawing.Size(88, 17)
        Me.DisplayNameRadio.TabIndex = 49
        Me.DisplayNameRadio.TabStop = True
        Me.DisplayNameRadio.Text = Strings2.fyz()
        Me.DisplayNameRadio.UseVisualStyleBackColor = True
        '
        'InternalNameRadio
        '
        Me.InternalNameRadio.AutoSize = True
        Me.InternalNameRadio.Location = New System.Drawing.Point(204, 5)
        Me.InternalNameRadio.Name = Strings2.fza()
        Me.InternalNameRadio.Size = New System.Drawing.Size(89, 17)
        Me.InternalNameRadio.TabIndex = 50
        Me.InternalNameRadio.Text = Strings2.fzb()
        Me.InternalNameRadio.UseVisualStyleBackColor = True
        '
        'MappingModeLabel
        '
        Me.MappingModeLabel.AutoSize = True
        Me.MappingModeLabel.Location = New System.Drawing.Point(3, 7)
        Me.MappingModeLabel.Name = Strings2.dkb()
        Me.MappingModeLabel.Size = New System.Drawing.Size(101, 13)
        Me.MappingModeLabel.TabIndex = 48
        Me.MappingModeLabel.Text = Strings2.fzc()
        '
        'PermissionMappingCombo
        '
        Me.PermissionMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PermissionMappingCombo.FormattingEnabled = True
        Me.PermissionMappingCombo.Location = New System.Drawing.Point(175, 117)
        Me.PermissionMappingCombo.Name = Strings2.fzd()
        Me.PermissionMappingCombo.Size = New System.Drawing.Size(152, 21)
        Me.PermissionMappingCombo.TabIndex = 44
        '
        'PermissionMappingLabel
        '
        Me.PermissionMappingLabel.AutoSize = True
        Me.PermissionMappingLabel.Location = New System.Drawing.Point(10, 120)
        Me.PermissionMappingLabel.Name = Strings2.GetUrlLabelName()
        Me.PermissionMappingLabel.Size = New System.Drawing.Size(151, 13)
        Me.PermissionMappingLabel.TabIndex = 43
        Me.PermissionMappingLabel.Text = Strings2.fze()
        '
        'ListCreationHintLabel
        '
        Me.ListCreationHintLabel.AutoSize = True
        Me.ListCreationHintLabel.Font = New System.Drawing.Font(Strings2.ffq(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListCreationHintLabel.Location = New System.Drawing.Point(333, 95)
        Me.ListCreationHintLabel.Name = Strings2.щ()
        Me.ListCreationHintLabel.Size = New System.Drawing.Size(259, 13)
        Me.ListCreationHintLabel.TabIndex = 42
        Me.ListCreationHintLabel.Text = Strings2.fzf()
        '
        'ListCreationOptionCombo
        '
        Me.ListCreationOptionCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListCreationOptionCombo.FormattingEnabled = True
        Me.ListCreationOptionCombo.Location = New System.Drawing.Point(175, 90)
        Me.ListCreationOptionCombo.Name = Strings2.fzg()
        Me.ListCreationOptionCombo.Size = New System.Drawing.Size(152, 21)
        Me.ListCreationOptionCombo.TabIndex = 4
        '
        'ColumnMappingLabel
        '
        Me.ColumnMappingLabel.AutoSize = True
        Me.ColumnMappingLabel.Location = New System.Drawing.Point(10, 13)
        Me.ColumnMappingLabel.Name = Strings2.GetTypeLabelName()
        Me.ColumnMappingLabel.Size = New System.Drawing.Size(136, 13)
        Me.ColumnMappingLabel.TabIndex = 38
        Me.ColumnMappingLabel.Text = Strings2.fzh()
        '
        'ListCreationLabel
        '
        Me.ListCreationLabel.AutoSize = True
        Me.ListCreationLabel.Location = New System.Drawing.Point(10, 93)
        Me.ListCreationLabel.Name = Strings2.djs()
        Me.ListCreationLabel.Size = New System.Drawing.Size(159, 13)
        Me.ListCreationLabel.TabIndex = 40
        Me.ListCreationLabel.Text = Strings2.fzi()
        '
        'UserTemplateLabel
        '
        Me.UserTemplateLabel.AutoSize = True
        Me.UserTemplateLabel.Location = New System.Drawing.Point(10, 40)
        Me.UserTemplateLabel.Name = Strings2.deu()
        Me.UserTemplateLabel.Size = New System.Drawing.Size(123, 13)
        Me.UserTemplateLabel.TabIndex = 34
        Me.UserTemplateLabel.Text = Strings2.fzj()
        '
        'ColumnMappingCombo
        '
        Me.ColumnMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ColumnMappingCombo.FormattingEnabled = True
        Me.ColumnMappingCombo.Location = New System.Drawing.Point(175, 10)
        Me.ColumnMappingCombo.Name = Strings2.fzk()
        Me.ColumnMappingCombo.Size = New System.Drawing.Size(152, 21)
        Me.ColumnMappingCombo.TabIndex = 1
        '
        'UserTemplateCombo
        '
        Me.UserTemplateCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserTemplateCombo.FormattingEnabled = True
        Me.UserTemplateCombo.Location = New System.Drawing.Point(175, 37)
        Me.UserTemplateCombo.Name = Strings2.fzl()
        Me.UserTemplateCombo.Size = New System.Drawing.Size(152, 21)
        Me.UserTemplateCombo.TabIndex = 2
        '
        'DomainTemplateLabel
        '
        Me.DomainTemplateLabel.AutoSize = True
        Me.DomainTemplateLabel.Location = New System.Drawing.Point(10, 66)
        Me.DomainTemplateLabel.Name = Strings2.ф()
        Me.DomainTemplateLabel.Size = New System.Drawing.Size(137, 13)
        Me.DomainTemplateLabel.TabIndex = 36
        Me.DomainTemplateLabel.Text = Strings2.fzm()
        '
        'DomainTemplateCombo
        '
        Me.DomainTemplateCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DomainTemplateCombo.FormattingEnabled = True
        Me.DomainTemplateCombo.Location = New System.Drawing.Point(175, 63)
        Me.DomainTemplateCombo.Name = Strings2.fzn()
        Me.DomainTemplateCombo.Size = New System.Drawing.Size(152, 21)
        Me.DomainTemplateCombo.TabIndex = 3
        '
        'MappingTemplatesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.BottomPanel)
        Me.SetPageDescription(Strings2.fzo())
        Me.Name = Strings2.fyr()
        Me.Size = New System.Drawing.Size(630, 366)
        SetPageTitle(Strings2.fzp())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomPanel.ResumeLayout(False)
        Me.ButtonPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.MappingPanel.ResumeLayout(False)
        Me.MappingPanel.PerformLayout()
        Me.MappingModePanel.ResumeLayout(False)
        Me.MappingModePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EditTemplatesButton As System.Windows.Forms.Button
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents MappingPanel As System.Windows.Forms.Panel
    Friend WithEvents CheckServiceButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ListCreationHintLabel As System.Windows.Forms.Label
    Friend WithEvents ListCreationOptionCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ListCreationLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnMappingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnMappingLabel As System.Windows.Forms.Label
    Friend WithEvents DomainTemplateCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DomainTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents UserTemplateCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UserTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents PermissionMappingCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PermissionMappingLabel As System.Windows.Forms.Label
    Friend WithEvents InternalNameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MappingModeLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayNameRadio As System.Windows.Forms.RadioButton
    Friend WithEvents MappingModePanel As System.Windows.Forms.Panel
End Class
End Namespace
