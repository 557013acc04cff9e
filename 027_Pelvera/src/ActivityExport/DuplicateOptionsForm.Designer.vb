Namespace ActivityExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DuplicateOptionsForm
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FileAdvancedPropertiesSelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ColumnsListBox2 = New System.Windows.Forms.CheckedListBox()
        Me.FilePropertiesSelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ColumnsListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.DuplicationPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.UseFilePropertiesRadioButton = New System.Windows.Forms.RadioButton()
        Me.UseMetadataRadioButton = New System.Windows.Forms.RadioButton()
        Me.DuplicationGroupBox = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.DuplicationPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.FileAdvancedPropertiesSelectAllCheckBox)
        Me.Panel1.Controls.Add(Me.ColumnsListBox2)
        Me.Panel1.Controls.Add(Me.FilePropertiesSelectAllCheckBox)
        Me.Panel1.Controls.Add(Me.ColumnsListBox1)
        Me.Panel1.Controls.Add(Me.DuplicationPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 43)
        Me.Panel1.Name = Global.TaskWizard.UiText.Panel1Name()
        Me.Panel1.Size = New System.Drawing.Size(467, 306)
        Me.Panel1.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(249, 7)
        Me.Label3.Name = Global.TaskWizard.UiText.Label3Name()
        Me.Label3.Size = New System.Drawing.Size(131, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = Global.TaskWizard.UiText.Label3Text()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 7)
        Me.Label2.Name = Global.TaskWizard.UiText.Label2Name()
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = Global.TaskWizard.UiText.Label2Text()
        '
        'FileAdvancedPropertiesSelectAllCheckBox
        '
        Me.FileAdvancedPropertiesSelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FileAdvancedPropertiesSelectAllCheckBox.AutoSize = True
        Me.FileAdvancedPropertiesSelectAllCheckBox.Location = New System.Drawing.Point(252, 208)
        Me.FileAdvancedPropertiesSelectAllCheckBox.Name = Global.TaskWizard.UiText.FileAdvancedPropertiesSelectAllCheckBoxName()
        Me.FileAdvancedPropertiesSelectAllCheckBox.Size = New System.Drawing.Size(68, 17)
        Me.FileAdvancedPropertiesSelectAllCheckBox.TabIndex = 29
        Me.FileAdvancedPropertiesSelectAllCheckBox.Text = Global.TaskWizard.UiText.SelectAllCheckBoxText()
        Me.FileAdvancedPropertiesSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ColumnsListBox2
        '
        Me.ColumnsListBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ColumnsListBox2.CheckOnClick = True
        Me.ColumnsListBox2.FormattingEnabled = True
        Me.ColumnsListBox2.IntegralHeight = False
        Me.ColumnsListBox2.Items.AddRange(New Object() {Global.TaskWizard.UiText.AdvancedPropertyItem1(), Global.TaskWizard.UiText.AdvancedPropertyItem2(), Global.TaskWizard.UiText.AdvancedPropertyItem3(), Global.TaskWizard.UiText.AdvancedPropertyItem4(), Global.TaskWizard.UiText.AdvancedPropertyItem5(), Global.TaskWizard.UiText.AdvancedPropertyItem6(), Global.TaskWizard.UiText.AdvancedPropertyItem7(), Global.TaskWizard.UiText.AdvancedPropertyItem8(), Global.TaskWizard.UiText.AdvancedPropertyItem9(), Global.TaskWizard.UiText.AdvancedPropertyItem10(), Global.TaskWizard.UiText.AdvancedPropertyItem11(), Global.TaskWizard.UiText.AdvancedPropertyItem12(), Global.TaskWizard.UiText.AdvancedPropertyItem13(), Global.TaskWizard.UiText.AdvancedPropertyItem14(), Global.TaskWizard.UiText.AdvancedPropertyItem15(), Global.TaskWizard.UiText.AdvancedPropertyItem16(), Global.TaskWizard.UiText.AdvancedPropertyItem17(), Global.TaskWizard.UiText.AdvancedPropertyItem18(), Global.TaskWizard.UiText.AdvancedPropertyItem19(), Global.TaskWizard.UiText.AdvancedPropertyItem20(), Global.TaskWizard.UiText.AdvancedPropertyItem21(), Global.TaskWizard.UiText.AdvancedPropertyItem22(), Global.TaskWizard.UiText.AdvancedPropertyItem23(), Global.TaskWizard.UiText.AdvancedPropertyItem24(), Global.TaskWizard.UiText.AdvancedPropertyItem25()})
        Me.ColumnsListBox2.Location = New System.Drawing.Point(252, 23)
        Me.ColumnsListBox2.Name = Global.TaskWizard.UiText.ColumnsListBox2Name()
        Me.ColumnsListBox2.ScrollAlwaysVisible = True
        Me.ColumnsListBox2.Size = New System.Drawing.Size(207, 179)
        Me.ColumnsListBox2.Sorted = True
        Me.ColumnsListBox2.TabIndex = 28
        '
        'FilePropertiesSelectAllCheckBox
        '
        Me.FilePropertiesSelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilePropertiesSelectAllCheckBox.AutoSize = True
        Me.FilePropertiesSelectAllCheckBox.Location = New System.Drawing.Point(12, 208)
        Me.FilePropertiesSelectAllCheckBox.Name = Global.TaskWizard.UiText.FilePropertiesSelectAllCheckBoxName()
        Me.FilePropertiesSelectAllCheckBox.Size = New System.Drawing.Size(68, 17)
        Me.FilePropertiesSelectAllCheckBox.TabIndex = 26
        Me.FilePropertiesSelectAllCheckBox.Text = Global.TaskWizard.UiText.SelectAllCheckBoxText()
        Me.FilePropertiesSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ColumnsListBox1
        '
        Me.ColumnsListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ColumnsListBox1.CheckOnClick = True
        Me.ColumnsListBox1.FormattingEnabled = True
        Me.ColumnsListBox1.IntegralHeight = False
        Me.ColumnsListBox1.Items.AddRange(New Object() {Global.TaskWizard.UiText.FilePropertyItem1(), Global.TaskWizard.UiText.FilePropertyItem2(), Global.TaskWizard.UiText.FilePropertyItem3(), Global.TaskWizard.UiText.FilePropertyItem4(), Global.TaskWizard.UiText.FilePropertyItem5(), Global.TaskWizard.UiText.FilePropertyItem6()})
        Me.ColumnsListBox1.Location = New System.Drawing.Point(12, 23)
        Me.ColumnsListBox1.Name = Global.TaskWizard.UiText.ColumnsListBox1Name()
        Me.ColumnsListBox1.ScrollAlwaysVisible = True
        Me.ColumnsListBox1.Size = New System.Drawing.Size(207, 179)
        Me.ColumnsListBox1.TabIndex = 25
        '
        'DuplicationPanel
        '
        Me.DuplicationPanel.Controls.Add(Me.GroupBox1)
        Me.DuplicationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DuplicationPanel.Location = New System.Drawing.Point(0, 231)
        Me.DuplicationPanel.Name = Global.TaskWizard.UiText.DuplicationPanelName()
        Me.DuplicationPanel.Size = New System.Drawing.Size(467, 75)
        Me.DuplicationPanel.TabIndex = 23
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UseFilePropertiesRadioButton)
        Me.GroupBox1.Controls.Add(Me.UseMetadataRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = Global.TaskWizard.UiText.GroupBox1Name()
        Me.GroupBox1.Size = New System.Drawing.Size(458, 68)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = Global.TaskWizard.UiText.GroupBox1Text()
        '
        'UseFilePropertiesRadioButton
        '
        Me.UseFilePropertiesRadioButton.AutoSize = True
        Me.UseFilePropertiesRadioButton.Checked = True
        Me.UseFilePropertiesRadioButton.Location = New System.Drawing.Point(6, 20)
        Me.UseFilePropertiesRadioButton.Name = Global.TaskWizard.UiText.UseFilePropertiesRadioButtonName()
        Me.UseFilePropertiesRadioButton.Size = New System.Drawing.Size(306, 17)
        Me.UseFilePropertiesRadioButton.TabIndex = 3
        Me.UseFilePropertiesRadioButton.TabStop = True
        Me.UseFilePropertiesRadioButton.Text = Global.TaskWizard.UiText.UseFilePropertiesRadioButtonText()
        Me.UseFilePropertiesRadioButton.UseVisualStyleBackColor = True
        '
        'UseMetadataRadioButton
        '
        Me.UseMetadataRadioButton.AutoSize = True
        Me.UseMetadataRadioButton.Location = New System.Drawing.Point(6, 43)
        Me.UseMetadataRadioButton.Name = Global.TaskWizard.UiText.UseMetadataRadioButtonName()
        Me.UseMetadataRadioButton.Size = New System.Drawing.Size(218, 17)
        Me.UseMetadataRadioButton.TabIndex = 4
        Me.UseMetadataRadioButton.Text = Global.TaskWizard.UiText.UseMetadataRadioButtonText()
        Me.UseMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'DuplicationGroupBox
        '
        Me.DuplicationGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DuplicationGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.DuplicationGroupBox.Name = Global.TaskWizard.UiText.DuplicationGroupBoxName()
        Me.DuplicationGroupBox.Size = New System.Drawing.Size(467, 3)
        Me.DuplicationGroupBox.TabIndex = 8
        Me.DuplicationGroupBox.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = Global.TaskWizard.UiText.Panel2Name()
        Me.Panel2.Size = New System.Drawing.Size(467, 43)
        Me.Panel2.TabIndex = 18
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 40)
        Me.GroupBox2.Name = Global.TaskWizard.UiText.GroupBox2Name()
        Me.GroupBox2.Size = New System.Drawing.Size(467, 3)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = Global.TaskWizard.UiText.Label1Name()
        Me.Label1.Size = New System.Drawing.Size(440, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = Global.TaskWizard.UiText.Label1Text()
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DuplicationGroupBox)
        Me.Panel3.Controls.Add(Me.OkButton)
        Me.Panel3.Controls.Add(Me.cancelButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 349)
        Me.Panel3.Name = Global.TaskWizard.UiText.Panel3Name()
        Me.Panel3.Size = New System.Drawing.Size(467, 32)
        Me.Panel3.TabIndex = 19
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(295, 5)
        Me.OkButton.Name = Global.TaskWizard.UiText.OkButtonName()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = Global.TaskWizard.UiText.OkButtonText()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'cancelButton
        '
        Me.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton.Location = New System.Drawing.Point(376, 5)
        Me.cancelButton.Name = Global.TaskWizard.UiText.CancelButtonName()
        Me.cancelButton.Size = New System.Drawing.Size(75, 23)
        Me.cancelButton.TabIndex = 0
        Me.cancelButton.Text = Global.TaskWizard.UiText.CancelButtonText()
        Me.cancelButton.UseVisualStyleBackColor = True
        '
        'DuplicateOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 381)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font(Global.TaskWizard.UiText.FormFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.TaskWizard.UiText.DuplicateOptionsFormName()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.TaskWizard.UiText.DuplicateOptionsFormText()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.DuplicationPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FileAdvancedPropertiesSelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnsListBox2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents FilePropertiesSelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColumnsListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents DuplicationPanel As System.Windows.Forms.Panel
    Friend WithEvents DuplicationGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents cancelButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UseFilePropertiesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UseMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
End Namespace
