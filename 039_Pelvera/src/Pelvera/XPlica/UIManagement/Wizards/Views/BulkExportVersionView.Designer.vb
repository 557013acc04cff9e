Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkExportVersionView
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
        Me.AllVersionOption = New System.Windows.Forms.RadioButton()
        Me.CurrentVersionOption = New System.Windows.Forms.RadioButton()
        Me.LastMajorVersionOption = New System.Windows.Forms.RadioButton()
        Me.LastMajorAndMinorOption = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AllVersionOption
        '
        Me.AllVersionOption.AutoSize = True
        Me.AllVersionOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AllVersionOption.Location = New System.Drawing.Point(111, 6)
        Me.AllVersionOption.Name = "AllVersionOption"
        Me.AllVersionOption.Size = New System.Drawing.Size(136, 17)
        Me.AllVersionOption.TabIndex = 1
        Me.AllVersionOption.TabStop = True
        Me.AllVersionOption.Text = "All Major && Minor"
        Me.AllVersionOption.UseVisualStyleBackColor = True
        '
        'CurrentVersionOption
        '
        Me.CurrentVersionOption.AutoSize = True
        Me.CurrentVersionOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentVersionOption.Location = New System.Drawing.Point(111, 58)
        Me.CurrentVersionOption.Name = "CurrentVersionOption"
        Me.CurrentVersionOption.Size = New System.Drawing.Size(186, 17)
        Me.CurrentVersionOption.TabIndex = 3
        Me.CurrentVersionOption.TabStop = True
        Me.CurrentVersionOption.Text = "Current Major && Minor"
        Me.CurrentVersionOption.UseVisualStyleBackColor = True
        '
        'LastMajorVersionOption
        '
        Me.LastMajorVersionOption.AutoSize = True
        Me.LastMajorVersionOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastMajorVersionOption.Location = New System.Drawing.Point(111, 110)
        Me.LastMajorVersionOption.Name = "LastMajorVersionOption"
        Me.LastMajorVersionOption.Size = New System.Drawing.Size(202, 17)
        Me.LastMajorVersionOption.TabIndex = 5
        Me.LastMajorVersionOption.TabStop = True
        Me.LastMajorVersionOption.Text = "Last Major Version Only"
        Me.LastMajorVersionOption.UseVisualStyleBackColor = True
        '
        'LastMajorAndMinorOption
        '
        Me.LastMajorAndMinorOption.AutoSize = True
        Me.LastMajorAndMinorOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LastMajorAndMinorOption.Location = New System.Drawing.Point(111, 170)
        Me.LastMajorAndMinorOption.Name = "LastMajorAndMinorOption"
        Me.LastMajorAndMinorOption.Size = New System.Drawing.Size(241, 17)
        Me.LastMajorAndMinorOption.TabIndex = 7
        Me.LastMajorAndMinorOption.TabStop = True
        Me.LastMajorAndMinorOption.Text = "Last Major && Minor(Latest Version)"
        Me.LastMajorAndMinorOption.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(7, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Export Version"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(127, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(268, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Exports all versions of all files."
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(127, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Exports current version of file with all previous property versions."
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(127, 137)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(305, 23)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Exports the last major version of the file with all previous property versions."
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(127, 197)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(368, 17)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Exports both the last major and minor version of file with latest property version" & _
    "."
        '
        'BulkExportVersionView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LastMajorAndMinorOption)
        Me.Controls.Add(Me.LastMajorVersionOption)
        Me.Controls.Add(Me.CurrentVersionOption)
        Me.Controls.Add(Me.AllVersionOption)
        Me.Description = "Export version options"
        Me.Name = "BulkExportVersionView"
        Me.Size = New System.Drawing.Size(630, 310)
        Me.Title = "Export All Version"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AllVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents LastMajorVersionOption As System.Windows.Forms.RadioButton
    Friend WithEvents LastMajorAndMinorOption As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

End Class
End Namespace
