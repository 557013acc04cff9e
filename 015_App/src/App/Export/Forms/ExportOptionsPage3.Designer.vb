Imports App.Export.Forms.ReportStrings


Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportOptionsPage3
    Inherits WizardViews.WizardPageBase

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ExportPhysicalAndMetadataOption = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ExportPhysicalOnlyOption = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ExportMetadataOnlyOption = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(djt(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = djm()
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = gaq()
        '
        'ExportPhysicalAndMetadataOption
        '
        Me.ExportPhysicalAndMetadataOption.AutoSize = True
        Me.ExportPhysicalAndMetadataOption.Checked = True
        Me.ExportPhysicalAndMetadataOption.Font = New System.Drawing.Font(djt(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportPhysicalAndMetadataOption.Location = New System.Drawing.Point(29, 26)
        Me.ExportPhysicalAndMetadataOption.Name = gar()
        Me.ExportPhysicalAndMetadataOption.Size = New System.Drawing.Size(218, 17)
        Me.ExportPhysicalAndMetadataOption.TabIndex = 1
        Me.ExportPhysicalAndMetadataOption.TabStop = True
        Me.ExportPhysicalAndMetadataOption.Text = gas()
        Me.ExportPhysicalAndMetadataOption.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(45, 47)
        Me.Label2.Name = gia()
        Me.Label2.Size = New System.Drawing.Size(509, 28)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = gat()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(45, 98)
        Me.Label3.Name = djq()
        Me.Label3.Size = New System.Drawing.Size(509, 31)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = gau()
        '
        'ExportPhysicalOnlyOption
        '
        Me.ExportPhysicalOnlyOption.AutoSize = True
        Me.ExportPhysicalOnlyOption.Font = New System.Drawing.Font(djt(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportPhysicalOnlyOption.Location = New System.Drawing.Point(29, 78)
        Me.ExportPhysicalOnlyOption.Name = gav()
        Me.ExportPhysicalOnlyOption.Size = New System.Drawing.Size(247, 17)
        Me.ExportPhysicalOnlyOption.TabIndex = 3
        Me.ExportPhysicalOnlyOption.Text = gaw()
        Me.ExportPhysicalOnlyOption.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(45, 152)
        Me.Label4.Name = ech()
        Me.Label4.Size = New System.Drawing.Size(491, 32)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = gax()
        '
        'ExportMetadataOnlyOption
        '
        Me.ExportMetadataOnlyOption.AutoSize = True
        Me.ExportMetadataOnlyOption.Font = New System.Drawing.Font(djt(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportMetadataOnlyOption.Location = New System.Drawing.Point(29, 132)
        Me.ExportMetadataOnlyOption.Name = gay()
        Me.ExportMetadataOnlyOption.Size = New System.Drawing.Size(148, 17)
        Me.ExportMetadataOnlyOption.TabIndex = 5
        Me.ExportMetadataOnlyOption.Text = gaz()
        Me.ExportMetadataOnlyOption.UseVisualStyleBackColor = True
        '
        'ExportOptionsPage3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ExportMetadataOnlyOption)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ExportPhysicalOnlyOption)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ExportPhysicalAndMetadataOption)
        Me.Controls.Add(Me.Label1)
        Me.__n7fc9f99984959c3a45b80cfe(gba())
        Me.Name = gap()
        Me.Size = New System.Drawing.Size(582, 301)
        Me.BYMBGZ(gbb())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ExportPhysicalAndMetadataOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ExportPhysicalOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ExportMetadataOnlyOption As System.Windows.Forms.RadioButton

End Class
End Namespace
