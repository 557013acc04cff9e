Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class EndPage
    Inherits ReportData.WizardPageBase


    'Visual Basic Form overrides dispose to clean up the component list.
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

    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Visual Basic Form Designer
    'It can be modified using the Visual Basic Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label1 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EndPage))
        Me.lblDescription = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.pnlResult = New System.Windows.Forms.Panel
        Me.btnViewDetails = New System.Windows.Forms.Button
        Me.lblResult = New System.Windows.Forms.Label
        Me.txtPercentage = New System.Windows.Forms.TextBox
        Me.rbPercentage = New System.Windows.Forms.RadioButton
        Me.rbAllDocuments = New System.Windows.Forms.RadioButton
        Me.lblNote = New System.Windows.Forms.Label
        Label1 = New System.Windows.Forms.Label
        Me.pnlResult.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(305, 106)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(86, 13)
        Label1.TabIndex = 5
        Label1.Text = "% of documents."
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(616, 68)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(438, 89)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(111, 23)
        Me.btnStart.TabIndex = 3
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'pnlResult
        '
        Me.pnlResult.Controls.Add(Me.btnViewDetails)
        Me.pnlResult.Controls.Add(Me.lblResult)
        Me.pnlResult.Location = New System.Drawing.Point(3, 168)
        Me.pnlResult.Name = "pnlResult"
        Me.pnlResult.Size = New System.Drawing.Size(546, 59)
        Me.pnlResult.TabIndex = 2
        Me.pnlResult.Visible = False
        '
        'btnViewDetails
        '
        Me.btnViewDetails.Location = New System.Drawing.Point(435, 31)
        Me.btnViewDetails.Name = "btnViewDetails"
        Me.btnViewDetails.Size = New System.Drawing.Size(111, 23)
        Me.btnViewDetails.TabIndex = 1
        Me.btnViewDetails.Text = "View Details..."
        Me.btnViewDetails.UseVisualStyleBackColor = True
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(0, 0)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(525, 28)
        Me.lblResult.TabIndex = 0
        Me.lblResult.Text = "Required"
        Me.lblResult.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtPercentage
        '
        Me.txtPercentage.Location = New System.Drawing.Point(225, 103)
        Me.txtPercentage.Name = "txtPercentage"
        Me.txtPercentage.Size = New System.Drawing.Size(75, 21)
        Me.txtPercentage.TabIndex = 2
        Me.txtPercentage.Text = "100"
        '
        'rbPercentage
        '
        Me.rbPercentage.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.rbPercentage.Location = New System.Drawing.Point(29, 103)
        Me.rbPercentage.Name = "rbPercentage"
        Me.rbPercentage.Size = New System.Drawing.Size(201, 21)
        Me.rbPercentage.TabIndex = 1
        Me.rbPercentage.TabStop = True
        Me.rbPercentage.Text = "Extract/Evaluate Percentage:"
        Me.rbPercentage.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.rbPercentage.UseVisualStyleBackColor = True
        '
        'rbAllDocuments
        '
        Me.rbAllDocuments.AutoSize = True
        Me.rbAllDocuments.Checked = True
        Me.rbAllDocuments.Font = New System.Drawing.Font(Global.App.Wizard.Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAllDocuments.Location = New System.Drawing.Point(29, 80)
        Me.rbAllDocuments.Name = "rbAllDocuments"
        Me.rbAllDocuments.Size = New System.Drawing.Size(412, 17)
        Me.rbAllDocuments.TabIndex = 0
        Me.rbAllDocuments.TabStop = True
        Me.rbAllDocuments.Text = "Extract/Evaluate All Documents"
        Me.rbAllDocuments.UseVisualStyleBackColor = True
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(3, 152)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(413, 13)
        Me.lblNote.TabIndex = 6
        Me.lblNote.Text = "* Dates and Content Type fields will be evaluated only for Added Documents."
        '
        'EndPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.pnlResult)
        Me.Controls.Add(Me.txtPercentage)
        Me.Controls.Add(Me.rbPercentage)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.rbAllDocuments)
        Me.SetHelpKeyword(Global.App.Wizard.Strings2.elv())
        Me.Name = "EndPage"
        Me.Size = New System.Drawing.Size(630, 307)
        Me.SetPageTitle(Global.App.Wizard.Strings2.elx())
        Me.pnlResult.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents pnlResult As System.Windows.Forms.Panel
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents btnViewDetails As System.Windows.Forms.Button
    Friend WithEvents rbAllDocuments As System.Windows.Forms.RadioButton
    Friend WithEvents txtPercentage As System.Windows.Forms.TextBox
    Friend WithEvents rbPercentage As System.Windows.Forms.RadioButton
    Friend WithEvents lblNote As System.Windows.Forms.Label
End Class
End Namespace
