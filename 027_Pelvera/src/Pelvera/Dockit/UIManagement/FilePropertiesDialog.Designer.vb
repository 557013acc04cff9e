Namespace Pelvera.Dockit.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilePropertiesDialog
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
        Me.Panel1.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.mx
        Me.Panel1.Size = New System.Drawing.Size(467, 306)
        Me.Panel1.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(249, 7)
        Me.Label3.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.nk
        Me.Label3.Size = New System.Drawing.Size(131, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dte
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 7)
        Me.Label2.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ni
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtf
        '
        'FileAdvancedPropertiesSelectAllCheckBox
        '
        Me.FileAdvancedPropertiesSelectAllCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FileAdvancedPropertiesSelectAllCheckBox.AutoSize = True
        Me.FileAdvancedPropertiesSelectAllCheckBox.Location = New System.Drawing.Point(252, 208)
        Me.FileAdvancedPropertiesSelectAllCheckBox.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtg
        Me.FileAdvancedPropertiesSelectAllCheckBox.Size = New System.Drawing.Size(68, 17)
        Me.FileAdvancedPropertiesSelectAllCheckBox.TabIndex = 29
        Me.FileAdvancedPropertiesSelectAllCheckBox.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.о
        Me.FileAdvancedPropertiesSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ColumnsListBox2
        '
        Me.ColumnsListBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ColumnsListBox2.CheckOnClick = True
        Me.ColumnsListBox2.FormattingEnabled = True
        Me.ColumnsListBox2.IntegralHeight = False
        Me.ColumnsListBox2.Items.AddRange(New Object() {Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhx, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgk, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgl, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgm, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhy, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhn, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhz, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bia, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgn, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bib, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgo, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bic, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgp, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgq, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgr, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgs, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bid, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bie, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bif, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgt, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.big, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bih, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgu, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.alp, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bgv})
        Me.ColumnsListBox2.Location = New System.Drawing.Point(252, 23)
        Me.ColumnsListBox2.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dth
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
        Me.FilePropertiesSelectAllCheckBox.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dti
        Me.FilePropertiesSelectAllCheckBox.Size = New System.Drawing.Size(68, 17)
        Me.FilePropertiesSelectAllCheckBox.TabIndex = 26
        Me.FilePropertiesSelectAllCheckBox.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.о
        Me.FilePropertiesSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ColumnsListBox1
        '
        Me.ColumnsListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ColumnsListBox1.CheckOnClick = True
        Me.ColumnsListBox1.FormattingEnabled = True
        Me.ColumnsListBox1.IntegralHeight = False
        Me.ColumnsListBox1.Items.AddRange(New Object() {Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhq, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhr, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhs, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhu, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhv, Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bhw})
        Me.ColumnsListBox1.Location = New System.Drawing.Point(12, 23)
        Me.ColumnsListBox1.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtj
        Me.ColumnsListBox1.ScrollAlwaysVisible = True
        Me.ColumnsListBox1.Size = New System.Drawing.Size(207, 179)
        Me.ColumnsListBox1.TabIndex = 25
        '
        'DuplicationPanel
        '
        Me.DuplicationPanel.Controls.Add(Me.GroupBox1)
        Me.DuplicationPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DuplicationPanel.Location = New System.Drawing.Point(0, 231)
        Me.DuplicationPanel.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtk
        Me.DuplicationPanel.Size = New System.Drawing.Size(467, 75)
        Me.DuplicationPanel.TabIndex = 23
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UseFilePropertiesRadioButton)
        Me.GroupBox1.Controls.Add(Me.UseMetadataRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ћ
        Me.GroupBox1.Size = New System.Drawing.Size(458, 68)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtl
        '
        'UseFilePropertiesRadioButton
        '
        Me.UseFilePropertiesRadioButton.AutoSize = True
        Me.UseFilePropertiesRadioButton.Checked = True
        Me.UseFilePropertiesRadioButton.Location = New System.Drawing.Point(6, 20)
        Me.UseFilePropertiesRadioButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtm
        Me.UseFilePropertiesRadioButton.Size = New System.Drawing.Size(306, 17)
        Me.UseFilePropertiesRadioButton.TabIndex = 3
        Me.UseFilePropertiesRadioButton.TabStop = True
        Me.UseFilePropertiesRadioButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtn
        Me.UseFilePropertiesRadioButton.UseVisualStyleBackColor = True
        '
        'UseMetadataRadioButton
        '
        Me.UseMetadataRadioButton.AutoSize = True
        Me.UseMetadataRadioButton.Location = New System.Drawing.Point(6, 43)
        Me.UseMetadataRadioButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dto
        Me.UseMetadataRadioButton.Size = New System.Drawing.Size(218, 17)
        Me.UseMetadataRadioButton.TabIndex = 4
        Me.UseMetadataRadioButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtp
        Me.UseMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'DuplicationGroupBox
        '
        Me.DuplicationGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DuplicationGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.DuplicationGroupBox.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtq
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
        Me.Panel2.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ace
        Me.Panel2.Size = New System.Drawing.Size(467, 43)
        Me.Panel2.TabIndex = 18
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 40)
        Me.GroupBox2.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.bbf
        Me.GroupBox2.Size = New System.Drawing.Size(467, 3)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ң
        Me.Label1.Size = New System.Drawing.Size(440, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtr
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DuplicationGroupBox)
        Me.Panel3.Controls.Add(Me.OkButton)
        Me.Panel3.Controls.Add(Me.cancelButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 349)
        Me.Panel3.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.acc
        Me.Panel3.Size = New System.Drawing.Size(467, 32)
        Me.Panel3.TabIndex = 19
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(295, 5)
        Me.OkButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.drd
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ќ
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'cancelButton
        '
        Me.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelButton.Location = New System.Drawing.Point(376, 5)
        Me.cancelButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dts
        Me.cancelButton.Size = New System.Drawing.Size(75, 23)
        Me.cancelButton.TabIndex = 0
        Me.cancelButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ё
        Me.cancelButton.UseVisualStyleBackColor = True
        '
        'FilePropertiesDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 381)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Font = New System.Drawing.Font(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Έ, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.dtt
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ben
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
