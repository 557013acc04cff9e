Imports System.Windows.Forms
Imports System.Drawing

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkSecurityView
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
        Me.ImportAllOption = New System.Windows.Forms.RadioButton()
        Me.NoneOption = New System.Windows.Forms.RadioButton()
        Me.SelectedColumnsDescriptionLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkWssOnlyOption = New System.Windows.Forms.CheckBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImportAllOption
        '
        Me.ImportAllOption.AutoSize = True
        Me.ImportAllOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportAllOption.Location = New System.Drawing.Point(114, 53)
        Me.ImportAllOption.Name = "ImportAllOption"
        Me.ImportAllOption.Size = New System.Drawing.Size(364, 17)
        Me.ImportAllOption.TabIndex = 0
        Me.ImportAllOption.TabStop = True
        Me.ImportAllOption.Text = "Import the security assignments as well as the group information."
        Me.ImportAllOption.UseVisualStyleBackColor = True
        '
        'NoneOption
        '
        Me.NoneOption.AutoSize = True
        Me.NoneOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoneOption.Location = New System.Drawing.Point(114, 3)
        Me.NoneOption.Name = "NoneOption"
        Me.NoneOption.Size = New System.Drawing.Size(184, 17)
        Me.NoneOption.TabIndex = 1
        Me.NoneOption.TabStop = True
        Me.NoneOption.Text = "Don't import the security."
        Me.NoneOption.UseVisualStyleBackColor = True
        '
        'SelectedColumnsDescriptionLabel
        '
        Me.SelectedColumnsDescriptionLabel.Location = New System.Drawing.Point(130, 73)
        Me.SelectedColumnsDescriptionLabel.Name = "SelectedColumnsDescriptionLabel"
        Me.SelectedColumnsDescriptionLabel.Size = New System.Drawing.Size(485, 32)
        Me.SelectedColumnsDescriptionLabel.TabIndex = 7
        Me.SelectedColumnsDescriptionLabel.Text = "In the case of import the all security assignments, member of custom group will be" & _
            " added in destination while importing."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(130, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(273, 19)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "All of the existing permission will be cleaned."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Bulk Permissions"
        '
        'chkWssOnlyOption
        '
        Me.chkWssOnlyOption.AutoSize = True
        Me.chkWssOnlyOption.Location = New System.Drawing.Point(133, 108)
        Me.chkWssOnlyOption.Name = "chkWssOnlyOption"
        Me.chkWssOnlyOption.Size = New System.Drawing.Size(242, 17)
        Me.chkWssOnlyOption.TabIndex = 11
        Me.chkWssOnlyOption.Text = "Skip users or groups that exist in the WSS only"
        Me.chkWssOnlyOption.UseVisualStyleBackColor = True
        Me.chkWssOnlyOption.Visible = False
        '
        'BulkSecurityView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkWssOnlyOption)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SelectedColumnsDescriptionLabel)
        Me.Controls.Add(Me.NoneOption)
        Me.Controls.Add(Me.ImportAllOption)
        Me.Description = "Select bulk permission options."
        Me.Name = "BulkSecurityView"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = "Security Assignments"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImportAllOption As System.Windows.Forms.RadioButton
    Friend WithEvents NoneOption As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedColumnsDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkWssOnlyOption As System.Windows.Forms.CheckBox

End Class
End Namespace
