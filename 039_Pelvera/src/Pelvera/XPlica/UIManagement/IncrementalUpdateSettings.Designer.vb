Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class IncrementalUpdateSettings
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
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbReferenceTemplates = New System.Windows.Forms.ComboBox()
        Me.btnManageTemplates = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.daysLabel = New System.Windows.Forms.Label()
        Me.nDaysTxtBox = New System.Windows.Forms.TextBox()
        Me.ChangedComboBox = New System.Windows.Forms.ComboBox()
        Me.ChangedRadioButton = New System.Windows.Forms.RadioButton()
        Me.XPlicaRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(ba.Ή(), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 127)
        Me.Label4.Name = ba.abx()
        Me.Label4.Size = New System.Drawing.Size(289, 14)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = ba.del()
        '
        'cmbReferenceTemplates
        '
        Me.cmbReferenceTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReferenceTemplates.FormattingEnabled = True
        Me.cmbReferenceTemplates.Items.AddRange(New Object() {ba.cji()})
        Me.cmbReferenceTemplates.Location = New System.Drawing.Point(305, 124)
        Me.cmbReferenceTemplates.Name = ba.bmt()
        Me.cmbReferenceTemplates.Size = New System.Drawing.Size(243, 23)
        Me.cmbReferenceTemplates.TabIndex = 11
        '
        'btnManageTemplates
        '
        Me.btnManageTemplates.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnManageTemplates.Location = New System.Drawing.Point(555, 122)
        Me.btnManageTemplates.Name = ba.bdc()
        Me.btnManageTemplates.Size = New System.Drawing.Size(33, 27)
        Me.btnManageTemplates.TabIndex = 12
        Me.btnManageTemplates.Text = ba.Α()
        Me.btnManageTemplates.UseVisualStyleBackColor = True
        Me.btnManageTemplates.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(408, 9)
        Me.cmdOK.Name = ba.Й()
        Me.cmdOK.Size = New System.Drawing.Size(87, 27)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = ba.μ()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(503, 9)
        Me.cmdCancel.Name = ba.И()
        Me.cmdCancel.Size = New System.Drawing.Size(87, 27)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = ba.κ()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.cmdOK)
        Me.Panel2.Controls.Add(Me.cmdCancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 159)
        Me.Panel2.Name = ba.ot()
        Me.Panel2.Size = New System.Drawing.Size(595, 42)
        Me.Panel2.TabIndex = 19
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = ba.Ы()
        Me.GroupBox2.Size = New System.Drawing.Size(595, 2)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.OptionsPanel)
        Me.Panel3.Location = New System.Drawing.Point(0, 33)
        Me.Panel3.Name = ba.ebm()
        Me.Panel3.Size = New System.Drawing.Size(593, 72)
        Me.Panel3.TabIndex = 22
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.daysLabel)
        Me.OptionsPanel.Controls.Add(Me.nDaysTxtBox)
        Me.OptionsPanel.Controls.Add(Me.ChangedComboBox)
        Me.OptionsPanel.Controls.Add(Me.ChangedRadioButton)
        Me.OptionsPanel.Controls.Add(Me.XPlicaRadioButton)
        Me.OptionsPanel.Location = New System.Drawing.Point(5, 5)
        Me.OptionsPanel.Name = ba.dem()
        Me.OptionsPanel.Size = New System.Drawing.Size(585, 65)
        Me.OptionsPanel.TabIndex = 13
        '
        'daysLabel
        '
        Me.daysLabel.AutoSize = True
        Me.daysLabel.Location = New System.Drawing.Point(543, 29)
        Me.daysLabel.Name = ba.den()
        Me.daysLabel.Size = New System.Drawing.Size(40, 15)
        Me.daysLabel.TabIndex = 19
        Me.daysLabel.Text = ba.ail()
        '
        'nDaysTxtBox
        '
        Me.nDaysTxtBox.Location = New System.Drawing.Point(470, 28)
        Me.nDaysTxtBox.Name = ba.deo()
        Me.nDaysTxtBox.Size = New System.Drawing.Size(67, 21)
        Me.nDaysTxtBox.TabIndex = 18
        '
        'ChangedComboBox
        '
        Me.ChangedComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChangedComboBox.FormattingEnabled = True
        Me.ChangedComboBox.Items.AddRange(New Object() {ba.rx(), ba.sd(), ba.ry(), ba.rz(), ba.se(), ba.sa(), ba.sb(), ba.sc(), ba.dep()})
        Me.ChangedComboBox.Location = New System.Drawing.Point(357, 28)
        Me.ChangedComboBox.Name = ba.deq()
        Me.ChangedComboBox.Size = New System.Drawing.Size(107, 23)
        Me.ChangedComboBox.TabIndex = 17
        '
        'ChangedRadioButton
        '
        Me.ChangedRadioButton.AutoSize = True
        Me.ChangedRadioButton.Location = New System.Drawing.Point(3, 29)
        Me.ChangedRadioButton.Name = ba.der()
        Me.ChangedRadioButton.Size = New System.Drawing.Size(346, 19)
        Me.ChangedRadioButton.TabIndex = 16
        Me.ChangedRadioButton.Text = ba.des()
        Me.ChangedRadioButton.UseVisualStyleBackColor = True
        '
        'XPlicaRadioButton
        '
        Me.XPlicaRadioButton.AutoSize = True
        Me.XPlicaRadioButton.Checked = True
        Me.XPlicaRadioButton.Location = New System.Drawing.Point(3, 1)
        Me.XPlicaRadioButton.Name = ba.det()
        Me.XPlicaRadioButton.Size = New System.Drawing.Size(528, 19)
        Me.XPlicaRadioButton.TabIndex = 14
        Me.XPlicaRadioButton.TabStop = True
        Me.XPlicaRadioButton.Text = ba.deu()
        Me.XPlicaRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 110)
        Me.GroupBox1.Name = ba.θ()
        Me.GroupBox1.Size = New System.Drawing.Size(612, 3)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(163, 16)
        Me.GroupBox4.Name = ba.axu()
        Me.GroupBox4.Size = New System.Drawing.Size(548, 3)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 8)
        Me.Label5.Name = ba.anx()
        Me.Label5.Size = New System.Drawing.Size(140, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = ba.dev()
        '
        'IncrementalUpdateSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 201)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnManageTemplates)
        Me.Controls.Add(Me.cmbReferenceTemplates)
        Me.Controls.Add(Me.Label4)
        Me.Font = New System.Drawing.Font(ba.acf(), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ba.dew()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ba.dex()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbReferenceTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents btnManageTemplates As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ChangedComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ChangedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents XPlicaRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents nDaysTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents daysLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
