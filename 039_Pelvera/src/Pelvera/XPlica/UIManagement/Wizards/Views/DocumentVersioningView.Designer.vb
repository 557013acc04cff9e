Imports My.Resources
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocumentVersioningView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocumentVersioningView))
        Me.UseSourceVersioningRadioButton = New System.Windows.Forms.RadioButton()
        Me.MajorCheckinRadioButton = New System.Windows.Forms.RadioButton()
        Me.MinorCheckinRadioButton = New System.Windows.Forms.RadioButton()
        Me.FileOptionTitleLabel = New System.Windows.Forms.Label()
        Me.LeaveAsIsRadioButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'UseSourceVersioningRadioButton
        '
        Me.UseSourceVersioningRadioButton.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.UseSourceVersioningRadioButton.Location = New System.Drawing.Point(28, 82)
        Me.UseSourceVersioningRadioButton.Name = "UseSourceVersioningRadioButton"
        Me.UseSourceVersioningRadioButton.Size = New System.Drawing.Size(461, 30)
        Me.UseSourceVersioningRadioButton.TabIndex = 3
        Me.UseSourceVersioningRadioButton.Text = Messages.FileOptionUseSourceVersioning
        Me.UseSourceVersioningRadioButton.UseVisualStyleBackColor = True
        '
        'MajorCheckinRadioButton
        '
        Me.MajorCheckinRadioButton.AutoSize = True
        Me.MajorCheckinRadioButton.Location = New System.Drawing.Point(28, 130)
        Me.MajorCheckinRadioButton.Name = "MajorCheckinRadioButton"
        Me.MajorCheckinRadioButton.Size = New System.Drawing.Size(278, 17)
        Me.MajorCheckinRadioButton.TabIndex = 4
        Me.MajorCheckinRadioButton.Text = Messages.FileOptionMajorcheckin
        Me.MajorCheckinRadioButton.UseVisualStyleBackColor = True
        '
        'MinorCheckinRadioButton
        '
        Me.MinorCheckinRadioButton.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.MinorCheckinRadioButton.Location = New System.Drawing.Point(28, 163)
        Me.MinorCheckinRadioButton.Name = "MinorCheckinRadioButton"
        Me.MinorCheckinRadioButton.Size = New System.Drawing.Size(423, 30)
        Me.MinorCheckinRadioButton.TabIndex = 5
        Me.MinorCheckinRadioButton.Text = Messages.FileOptionMinorcheckin
        Me.MinorCheckinRadioButton.UseVisualStyleBackColor = True
        '
        'FileOptionTitleLabel
        '
        Me.FileOptionTitleLabel.Location = New System.Drawing.Point(3, 0)
        Me.FileOptionTitleLabel.Name = "FileOptionTitleLabel"
        Me.FileOptionTitleLabel.Size = New System.Drawing.Size(565, 33)
        Me.FileOptionTitleLabel.TabIndex = 1
        Me.FileOptionTitleLabel.Text = resources.GetString("FileOptionTitleLabel.Text")
        '
        'LeaveAsIsRadioButton
        '
        Me.LeaveAsIsRadioButton.AutoSize = True
        Me.LeaveAsIsRadioButton.Checked = True
        Me.LeaveAsIsRadioButton.Location = New System.Drawing.Point(28, 50)
        Me.LeaveAsIsRadioButton.Name = "LeaveAsIsRadioButton"
        Me.LeaveAsIsRadioButton.Size = New System.Drawing.Size(239, 17)
        Me.LeaveAsIsRadioButton.TabIndex = 2
        Me.LeaveAsIsRadioButton.TabStop = True
        Me.LeaveAsIsRadioButton.Text = Messages.FileOptionLeveAsIs
        Me.LeaveAsIsRadioButton.UseVisualStyleBackColor = True
        '
        'DocumentVersioningView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LeaveAsIsRadioButton)
        Me.Controls.Add(Me.FileOptionTitleLabel)
        Me.Controls.Add(Me.UseSourceVersioningRadioButton)
        Me.Controls.Add(Me.MajorCheckinRadioButton)
        Me.Controls.Add(Me.MinorCheckinRadioButton)
        Me.Description = Messages.DocumentVersioningViewDescription
        Me.Font = New System.Drawing.Font(Messages.Font, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = Messages.DocumentVersioningView
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = Messages.FormTitleForm
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UseSourceVersioningRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MajorCheckinRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MinorCheckinRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FileOptionTitleLabel As System.Windows.Forms.Label
    Friend WithEvents LeaveAsIsRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
