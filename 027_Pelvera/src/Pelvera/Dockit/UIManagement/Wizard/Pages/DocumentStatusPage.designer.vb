Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Class DocumentStatusPage
    Inherits Pelvera.DocKIT.Controls.Page

    'Form overrides dispose to clean up the component list.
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
        Me.PublishDocumentOption.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmz()
        Me.PublishDocumentOption.Size = New System.Drawing.Size(223, 17)
        Me.PublishDocumentOption.TabIndex = 22
        Me.PublishDocumentOption.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cna()
        Me.PublishDocumentOption.UseVisualStyleBackColor = True
        Me.PublishDocumentOption.Visible = False
        '
        'CheckInDocumentOption
        '
        Me.CheckInDocumentOption.AutoSize = True
        Me.CheckInDocumentOption.Checked = True
        Me.CheckInDocumentOption.Location = New System.Drawing.Point(16, 15)
        Me.CheckInDocumentOption.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnb()
        Me.CheckInDocumentOption.Size = New System.Drawing.Size(135, 17)
        Me.CheckInDocumentOption.TabIndex = 21
        Me.CheckInDocumentOption.TabStop = True
        Me.CheckInDocumentOption.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnc()
        Me.CheckInDocumentOption.UseVisualStyleBackColor = True
        '
        'LeaveAsIsOption
        '
        Me.LeaveAsIsOption.AutoSize = True
        Me.LeaveAsIsOption.Location = New System.Drawing.Point(229, 38)
        Me.LeaveAsIsOption.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnd()
        Me.LeaveAsIsOption.Size = New System.Drawing.Size(186, 17)
        Me.LeaveAsIsOption.TabIndex = 19
        Me.LeaveAsIsOption.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cne()
        Me.LeaveAsIsOption.UseVisualStyleBackColor = True
        Me.LeaveAsIsOption.Visible = False
        '
        'CheckOutDocumentOption
        '
        Me.CheckOutDocumentOption.AutoSize = True
        Me.CheckOutDocumentOption.Location = New System.Drawing.Point(16, 38)
        Me.CheckOutDocumentOption.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnf()
        Me.CheckOutDocumentOption.Size = New System.Drawing.Size(143, 17)
        Me.CheckOutDocumentOption.TabIndex = 20
        Me.CheckOutDocumentOption.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cng()
        Me.CheckOutDocumentOption.UseVisualStyleBackColor = True
        '
        'lblCheckInComments
        '
        Me.lblCheckInComments.AutoSize = True
        Me.lblCheckInComments.Location = New System.Drawing.Point(13, 76)
        Me.lblCheckInComments.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnh()
        Me.lblCheckInComments.Size = New System.Drawing.Size(139, 13)
        Me.lblCheckInComments.TabIndex = 23
        Me.lblCheckInComments.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cni()
        '
        'CheckInCommentsTextBox
        '
        Me.CheckInCommentsTextBox.Location = New System.Drawing.Point(154, 71)
        Me.CheckInCommentsTextBox.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnj()
        Me.CheckInCommentsTextBox.Size = New System.Drawing.Size(312, 21)
        Me.CheckInCommentsTextBox.TabIndex = 24
        Me.CheckInCommentsTextBox.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnk()
        '
        'ShowMacroBuilderButton
        '
        Me.ShowMacroBuilderButton.Location = New System.Drawing.Point(472, 71)
        Me.ShowMacroBuilderButton.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmy()
        Me.ShowMacroBuilderButton.Size = New System.Drawing.Size(27, 23)
        Me.ShowMacroBuilderButton.TabIndex = 25
        Me.ShowMacroBuilderButton.Text = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ч()
        Me.ShowMacroBuilderButton.UseVisualStyleBackColor = True
        '
        'DocumentStatusPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.ShowMacroBuilderButton)
        Me.Controls.Add(Me.CheckInCommentsTextBox)
        Me.Controls.Add(Me.lblCheckInComments)
        Me.Controls.Add(Me.PublishDocumentOption)
        Me.Controls.Add(Me.CheckInDocumentOption)
        Me.Controls.Add(Me.LeaveAsIsOption)
        Me.Controls.Add(Me.CheckOutDocumentOption)
        Me.Description = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cnl()
        Me.Name = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.cmx()
        Me.Size = New System.Drawing.Size(630, 307)
        Me.Title = Global.Pelvera.Dockit.UIManagement.Dialogs.bo.ckt()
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
