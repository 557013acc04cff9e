Imports AllListUpdatingWizard
Namespace BdcRecordLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DestinationFieldEditor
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
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.txtdestination = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TitleLabel)
        Me.Panel1.Location = New System.Drawing.Point(3, 12)
        Me.Panel1.Name = ResourceStrings.bep()
        Me.Panel1.Size = New System.Drawing.Size(303, 20)
        Me.Panel1.TabIndex = 1
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(3, 4)
        Me.TitleLabel.Name = ResourceStrings.dse()
        Me.TitleLabel.Size = New System.Drawing.Size(293, 13)
        Me.TitleLabel.TabIndex = 1
        Me.TitleLabel.Text = ResourceStrings.dqm()
        '
        'txtdestination
        '
        Me.txtdestination.Location = New System.Drawing.Point(9, 38)
        Me.txtdestination.MaxLength = Integer.MaxValue
        Me.txtdestination.Multiline = True
        Me.txtdestination.Name = ResourceStrings.dqn()
        Me.txtdestination.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtdestination.Size = New System.Drawing.Size(290, 115)
        Me.txtdestination.TabIndex = 1
        Me.txtdestination.WordWrap = False
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(224, 159)
        Me.btnOk.Name = ResourceStrings.dqo()
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = ResourceStrings.dqp()
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'DestinationFieldEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(310, 187)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtdestination)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceStrings.dqq()
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ResourceStrings.dqr()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents txtdestination As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
End Namespace
