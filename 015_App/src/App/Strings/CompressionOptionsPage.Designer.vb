Namespace App.Strings
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompressionOptionsPage
    Inherits WizardViews.FormView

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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents titleLabel As System.Windows.Forms.Label
    Friend WithEvents compressionPanel As System.Windows.Forms.Panel
    Friend WithEvents fileVersionsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents documentSetRadio As System.Windows.Forms.RadioButton
    Friend WithEvents doNotPackageRadio As System.Windows.Forms.RadioButton
    Friend WithEvents packageRadio As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.titleLabel = New System.Windows.Forms.Label
        Me.compressionPanel = New System.Windows.Forms.Panel
        Me.fileVersionsRadio = New System.Windows.Forms.RadioButton
        Me.documentSetRadio = New System.Windows.Forms.RadioButton
        Me.doNotPackageRadio = New System.Windows.Forms.RadioButton
        Me.packageRadio = New System.Windows.Forms.RadioButton
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.compressionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'titleLabel
        '
        Me.titleLabel.AutoSize = True
        Me.titleLabel.Font = New System.Drawing.Font(StringTable.DecodeFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.titleLabel.Location = New System.Drawing.Point(14, 10)
        Me.titleLabel.Name = StringTable.DecodeString394()
        Me.titleLabel.Size = New System.Drawing.Size(121, 13)
        Me.titleLabel.TabIndex = 0
        Me.titleLabel.Text = StringTable.DecodeString395()
        '
        'compressionPanel
        '
        Me.compressionPanel.Controls.Add(Me.fileVersionsRadio)
        Me.compressionPanel.Controls.Add(Me.documentSetRadio)
        Me.compressionPanel.Location = New System.Drawing.Point(56, 89)
        Me.compressionPanel.Name = StringTable.DecodeString396()
        Me.compressionPanel.Size = New System.Drawing.Size(521, 79)
        Me.compressionPanel.TabIndex = 3
        '
        'fileVersionsRadio
        '
        Me.fileVersionsRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.fileVersionsRadio.Location = New System.Drawing.Point(13, 31)
        Me.fileVersionsRadio.Name = StringTable.DecodeString397()
        Me.fileVersionsRadio.Size = New System.Drawing.Size(505, 31)
        Me.fileVersionsRadio.TabIndex = 5
        Me.fileVersionsRadio.Text = StringTable.DecodeString398()
        Me.fileVersionsRadio.UseVisualStyleBackColor = True
        '
        'documentSetRadio
        '
        Me.documentSetRadio.AutoSize = True
        Me.documentSetRadio.Checked = True
        Me.documentSetRadio.Location = New System.Drawing.Point(13, 5)
        Me.documentSetRadio.Name = StringTable.DecodeString399()
        Me.documentSetRadio.Size = New System.Drawing.Size(355, 17)
        Me.documentSetRadio.TabIndex = 4
        Me.documentSetRadio.TabStop = True
        Me.documentSetRadio.Text = StringTable.DecodeString400()
        Me.documentSetRadio.UseVisualStyleBackColor = True
        '
        'doNotPackageRadio
        '
        Me.doNotPackageRadio.AutoSize = True
        Me.doNotPackageRadio.Checked = True
        Me.doNotPackageRadio.Location = New System.Drawing.Point(40, 35)
        Me.doNotPackageRadio.Name = StringTable.DecodeString401()
        Me.doNotPackageRadio.Size = New System.Drawing.Size(190, 17)
        Me.doNotPackageRadio.TabIndex = 1
        Me.doNotPackageRadio.TabStop = True
        Me.doNotPackageRadio.Text = StringTable.DecodeAt27592Len66()
        Me.doNotPackageRadio.UseVisualStyleBackColor = True
        '
        'packageRadio
        '
        Me.packageRadio.AutoSize = True
        Me.packageRadio.Location = New System.Drawing.Point(40, 64)
        Me.packageRadio.Name = StringTable.DecodeString402()
        Me.packageRadio.Size = New System.Drawing.Size(182, 17)
        Me.packageRadio.TabIndex = 2
        Me.packageRadio.Text = StringTable.DecodeString403()
        Me.packageRadio.UseVisualStyleBackColor = True
        '
        'CompressionOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.packageRadio)
        Me.Controls.Add(Me.doNotPackageRadio)
        Me.Controls.Add(Me.compressionPanel)
        Me.Controls.Add(Me.titleLabel)
        Me.SetHeading(StringTable.DecodeString404())
        Me.Name = StringTable.DecodeString405()
        Me.Size = New System.Drawing.Size(630, 268)
        Me.SetDescription(StringTable.DecodeString406())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.compressionPanel.ResumeLayout(False)
        Me.compressionPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
