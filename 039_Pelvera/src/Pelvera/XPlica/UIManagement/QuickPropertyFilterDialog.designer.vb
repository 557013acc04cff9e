Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickPropertyFilterDialog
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
        Me.FieldCombo = New System.Windows.Forms.ComboBox()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Dim label1 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Me.SuspendLayout
        '
        'label1
        '
        label1.AutoSize = true
        label1.Location = New System.Drawing.Point(12, 25)
        label1.Name = "label1"
        label1.Size = New System.Drawing.Size(63, 13)
        label1.TabIndex = 1
        label1.Text = "Property :"
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = true
        Me.FieldCombo.Location = New System.Drawing.Point(81, 22)
        Me.FieldCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.FieldCombo.Name = "FieldCombo"
        Me.FieldCombo.Size = New System.Drawing.Size(167, 21)
        Me.FieldCombo.TabIndex = 2
        '
        'lblValue
        '
        Me.lblValue.AutoSize = true
        Me.lblValue.Location = New System.Drawing.Point(12, 50)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(37, 13)
        Me.lblValue.TabIndex = 6
        Me.lblValue.Text = "Value"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(173, 74)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 11
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = true
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(81, 47)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(167, 21)
        Me.txtValue.TabIndex = 12
        '
        'QuickPropertyFilterDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 103)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.FieldCombo)
        Me.Controls.Add(label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "QuickPropertyFilterDialog"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Property Filter"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
End Class
End Namespace
