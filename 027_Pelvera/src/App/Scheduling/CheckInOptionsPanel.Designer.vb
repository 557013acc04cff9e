Namespace App.Scheduling
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckInOptionsPanel
    Inherits Controls2.WizardPageBase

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
        Me.PublishDocumentOption = New System.Windows.Forms.RadioButton()
        Me.CheckInDocumentOption = New System.Windows.Forms.RadioButton()
        Me.LeaveAsIsOption = New System.Windows.Forms.RadioButton()
        Me.CheckOutDocumentOption = New System.Windows.Forms.RadioButton()
        Me.lblCheckInComments = New System.Windows.Forms.Label()
        Me.CheckInCommentsTextBox = New System.Windows.Forms.TextBox()
        Me.ShowMacroBuilderButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PublishDocumentOption
        '
        Me.PublishDocumentOption.AutoSize = True
        Me.PublishDocumentOption.Location = New System.Drawing.Point(229, 15)
        Me.PublishDocumentOption.Name = TaskWizard.ResourceStrings.gmc()
        Me.PublishDocumentOption.Size = New System.Drawing.Size(223, 17)
        Me.PublishDocumentOption.TabIndex = 22
        Me.PublishDocumentOption.Text = TaskWizard.ResourceStrings.gmd()
        Me.PublishDocumentOption.UseVisualStyleBackColor = True
        Me.PublishDocumentOption.Visible = False
        '
        'CheckInDocumentOption
        '
        Me.CheckInDocumentOption.AutoSize = True
        Me.CheckInDocumentOption.Checked = True
        Me.CheckInDocumentOption.Location = New System.Drawing.Point(16, 15)
        Me.CheckInDocumentOption.Name = TaskWizard.ResourceStrings.gme()
        Me.CheckInDocumentOption.Size = New System.Drawing.Size(135, 17)
        Me.CheckInDocumentOption.TabIndex = 21
        Me.CheckInDocumentOption.TabStop = True
        Me.CheckInDocumentOption.Text = TaskWizard.ResourceStrings.gmf()
        Me.CheckInDocumentOption.UseVisualStyleBackColor = True
        '
        'LeaveAsIsOption
        '
        Me.LeaveAsIsOption.AutoSize = True
        Me.LeaveAsIsOption.Location = New System.Drawing.Point(229, 38)
        Me.LeaveAsIsOption.Name = TaskWizard.ResourceStrings.gmg()
        Me.LeaveAsIsOption.Size = New System.Drawing.Size(186, 17)
        Me.LeaveAsIsOption.TabIndex = 19
        Me.LeaveAsIsOption.Text = TaskWizard.ResourceStrings.gmh()
        Me.LeaveAsIsOption.UseVisualStyleBackColor = True
        Me.LeaveAsIsOption.Visible = False
        '
        'CheckOutDocumentOption
        '
        Me.CheckOutDocumentOption.AutoSize = True
        Me.CheckOutDocumentOption.Location = New System.Drawing.Point(16, 38)
        Me.CheckOutDocumentOption.Name = TaskWizard.ResourceStrings.gmi()
        Me.CheckOutDocumentOption.Size = New System.Drawing.Size(143, 17)
        Me.CheckOutDocumentOption.TabIndex = 20
        Me.CheckOutDocumentOption.Text = TaskWizard.ResourceStrings.gmj()
        Me.CheckOutDocumentOption.UseVisualStyleBackColor = True
        '
        'lblCheckInComments
        '
        Me.lblCheckInComments.AutoSize = True
        Me.lblCheckInComments.Location = New System.Drawing.Point(13, 76)
        Me.lblCheckInComments.Name = TaskWizard.ResourceStrings.gmk()
        Me.lblCheckInComments.Size = New System.Drawing.Size(139, 13)
        Me.lblCheckInComments.TabIndex = 23
        Me.lblCheckInComments.Text = TaskWizard.ResourceStrings.gml()
        '
        'CheckInCommentsTextBox
        '
        Me.CheckInCommentsTextBox.Location = New System.Drawing.Point(154, 71)
        Me.CheckInCommentsTextBox.Name = TaskWizard.ResourceStrings.gmm()
        Me.CheckInCommentsTextBox.Size = New System.Drawing.Size(312, 21)
        Me.CheckInCommentsTextBox.TabIndex = 24
        Me.CheckInCommentsTextBox.Text = TaskWizard.ResourceStrings.gmn()
        '
        'ShowMacroBuilderButton
        '
        Me.ShowMacroBuilderButton.Location = New System.Drawing.Point(472, 71)
        Me.ShowMacroBuilderButton.Name = TaskWizard.ResourceStrings.gmb()
        Me.ShowMacroBuilderButton.Size = New System.Drawing.Size(27, 23)
        Me.ShowMacroBuilderButton.TabIndex = 25
        Me.ShowMacroBuilderButton.Text = TaskWizard.ResourceStrings.dph()
        Me.ShowMacroBuilderButton.UseVisualStyleBackColor = True
        '
        'CheckInOptionsPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.ShowMacroBuilderButton)
        Me.Controls.Add(Me.CheckInCommentsTextBox)
        Me.Controls.Add(Me.lblCheckInComments)
        Me.Controls.Add(Me.PublishDocumentOption)
        Me.Controls.Add(Me.CheckInDocumentOption)
        Me.Controls.Add(Me.LeaveAsIsOption)
        Me.Controls.Add(Me.CheckOutDocumentOption)
        Me.__n7fc9f99984959c3a45b80cfe(TaskWizard.ResourceStrings.gmo())
        Me.Name = TaskWizard.ResourceStrings.gma()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.BYMBGZ(TaskWizard.ResourceStrings.gkq())
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PublishDocumentOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckInDocumentOption As System.Windows.Forms.RadioButton
    Friend WithEvents LeaveAsIsOption As System.Windows.Forms.RadioButton
    Friend WithEvents CheckOutDocumentOption As System.Windows.Forms.RadioButton
    Friend WithEvents lblCheckInComments As System.Windows.Forms.Label
    Friend WithEvents CheckInCommentsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ShowMacroBuilderButton As System.Windows.Forms.Button
End Class
End Namespace
