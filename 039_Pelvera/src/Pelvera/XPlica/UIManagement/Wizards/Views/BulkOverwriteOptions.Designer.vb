Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkOverwriteOptions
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OverWriteOption = New System.Windows.Forms.RadioButton()
        Me.IgnoreVersionOption = New System.Windows.Forms.RadioButton()
        Me.AppendVersion = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Select one of the following:"
        '
        'OverWriteOption
        '
        Me.OverWriteOption.AutoSize = True
        Me.OverWriteOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OverWriteOption.Location = New System.Drawing.Point(153, 126)
        Me.OverWriteOption.Name = "OverWriteOption"
        Me.OverWriteOption.Size = New System.Drawing.Size(81, 17)
        Me.OverWriteOption.TabIndex = 5
        Me.OverWriteOption.TabStop = True
        Me.OverWriteOption.Text = "Overwrite"
        Me.OverWriteOption.UseVisualStyleBackColor = True
        '
        'IgnoreVersionOption
        '
        Me.IgnoreVersionOption.AutoSize = True
        Me.IgnoreVersionOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IgnoreVersionOption.Location = New System.Drawing.Point(153, 5)
        Me.IgnoreVersionOption.Name = "IgnoreVersionOption"
        Me.IgnoreVersionOption.Size = New System.Drawing.Size(120, 17)
        Me.IgnoreVersionOption.TabIndex = 1
        Me.IgnoreVersionOption.TabStop = True
        Me.IgnoreVersionOption.Text = "Ignore version(s)"
        Me.IgnoreVersionOption.UseVisualStyleBackColor = True
        '
        'AppendVersion
        '
        Me.AppendVersion.AutoSize = True
        Me.AppendVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppendVersion.Location = New System.Drawing.Point(153, 57)
        Me.AppendVersion.Name = "AppendVersion"
        Me.AppendVersion.Size = New System.Drawing.Size(68, 17)
        Me.AppendVersion.TabIndex = 3
        Me.AppendVersion.TabStop = True
        Me.AppendVersion.Text = "Append"
        Me.AppendVersion.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(169, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(341, 29)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "If a document already exists, then its new version will be appended to the existi" & _
    "ng version with all properties of the new version assigned to the existing one."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(169, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(383, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "If a document already exists, then its version will be ignored and the document w" & _
    "ill be overwritten with the current version."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(169, 146)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(366, 34)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "If a document already exists, then the existing document will be overwritten by t" & _
    "he imported document pipe with its associated versions and properties."
        '
        'BulkOverwriteOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.OverWriteOption)
        Me.Controls.Add(Me.IgnoreVersionOption)
        Me.Controls.Add(Me.AppendVersion)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Description = "Options for bulk overwrite operation"
        Me.Name = "BulkOverwriteOptions"
        Me.Size = New System.Drawing.Size(630, 310)
        Me.Title = "Bulk Overwrite Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OverWriteOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents AppendVersion As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
End Namespace
