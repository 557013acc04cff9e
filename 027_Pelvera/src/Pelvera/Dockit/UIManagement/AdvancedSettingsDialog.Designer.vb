Namespace Pelvera.Dockit.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedSettingsDialog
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
        Me.MultipleValuesSeperatorComboBox = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboTimeFormat = New System.Windows.Forms.ComboBox()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PathSeperatorComboBox = New System.Windows.Forms.ComboBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'MultipleValuesSeperatorComboBox
        '
        Me.MultipleValuesSeperatorComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MultipleValuesSeperatorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MultipleValuesSeperatorComboBox.FormattingEnabled = True
        Me.MultipleValuesSeperatorComboBox.Items.AddRange(New Object() {Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ҳ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ҹ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ҹ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Һ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.һ()})
        Me.MultipleValuesSeperatorComboBox.Location = New System.Drawing.Point(142, 48)
        Me.MultipleValuesSeperatorComboBox.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ә()
        Me.MultipleValuesSeperatorComboBox.Size = New System.Drawing.Size(105, 21)
        Me.MultipleValuesSeperatorComboBox.TabIndex = 58
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Έ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(7, 51)
        Me.Label7.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ә()
        Me.Label7.Size = New System.Drawing.Size(131, 13)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ө()
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Έ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(7, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ң()
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ө()
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cboTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeFormat.FormattingEnabled = True
        Me.cboTimeFormat.Items.AddRange(New Object() {Global.Pelvera.Dockit.UIManagement.Dialogs.bo.nu(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.nv(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.nw(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.nx(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ny(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.nz(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oa(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ob(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oc(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.od(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oe(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.of(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.og(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oh(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oi()})
        Me.cboTimeFormat.Location = New System.Drawing.Point(256, 12)
        Me.cboTimeFormat.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboTimeFormat.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oj()
        Me.cboTimeFormat.Size = New System.Drawing.Size(83, 21)
        Me.cboTimeFormat.TabIndex = 60
        '
        'cboDateFormat
        '
        Me.cboDateFormat.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cboDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Items.AddRange(New Object() {Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ok(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ol(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.om(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oo(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.op(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oq(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.os(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ot(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ou(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ov(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ow(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ox(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oy(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.oz(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pa(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pb(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pc(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pd(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pe(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pf(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pg(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ph(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pi(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pj()})
        Me.cboDateFormat.Location = New System.Drawing.Point(141, 12)
        Me.cboDateFormat.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cboDateFormat.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pk()
        Me.cboDateFormat.Size = New System.Drawing.Size(110, 21)
        Me.cboDateFormat.TabIndex = 59
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Έ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 85)
        Me.Label2.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ni()
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pl()
        '
        'PathSeperatorComboBox
        '
        Me.PathSeperatorComboBox.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PathSeperatorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PathSeperatorComboBox.FormattingEnabled = True
        Me.PathSeperatorComboBox.Items.AddRange(New Object() {Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ҳ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ҹ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ҹ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Һ(), Global.Pelvera.Dockit.UIManagement.Dialogs.bo.һ()})
        Me.PathSeperatorComboBox.Location = New System.Drawing.Point(142, 82)
        Me.PathSeperatorComboBox.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pm()
        Me.PathSeperatorComboBox.Size = New System.Drawing.Size(105, 21)
        Me.PathSeperatorComboBox.TabIndex = 63
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(264, 142)
        Me.CancelButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.с()
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 64
        Me.CancelButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.Ё()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(183, 142)
        Me.OKButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.п()
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 65
        Me.OKButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ќ()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'AdvancedSettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 174)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PathSeperatorComboBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.MultipleValuesSeperatorComboBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboTimeFormat)
        Me.Controls.Add(Me.cboDateFormat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.pn()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.po()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MultipleValuesSeperatorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PathSeperatorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
End Namespace
