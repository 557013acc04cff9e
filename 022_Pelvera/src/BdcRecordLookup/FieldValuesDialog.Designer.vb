Namespace BdcRecordLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldValuesDialog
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
        Me.FieldValuesListBox = New System.Windows.Forms.ListBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelMetadataButton = New System.Windows.Forms.Button
        Me.FieldValuesCheckedListBox = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'FieldValuesListBox
        '
        Me.FieldValuesListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FieldValuesListBox.FormattingEnabled = True
        Me.FieldValuesListBox.Location = New System.Drawing.Point(7, 7)
        Me.FieldValuesListBox.Name = "FieldValuesListBox"
        Me.FieldValuesListBox.Size = New System.Drawing.Size(284, 290)
        Me.FieldValuesListBox.TabIndex = 0
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(135, 307)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelMetadataButton
        '
        Me.CancelMetadataButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelMetadataButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelMetadataButton.Location = New System.Drawing.Point(216, 307)
        Me.CancelMetadataButton.Name = "CancelMetadataButton"
        Me.CancelMetadataButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelMetadataButton.TabIndex = 2
        Me.CancelMetadataButton.Text = "Cancel"
        Me.CancelMetadataButton.UseVisualStyleBackColor = True
        '
        'FieldValuesCheckedListBox
        '
        Me.FieldValuesCheckedListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FieldValuesCheckedListBox.FormattingEnabled = True
        Me.FieldValuesCheckedListBox.Location = New System.Drawing.Point(7, 7)
        Me.FieldValuesCheckedListBox.Name = "FieldValuesCheckedListBox"
        Me.FieldValuesCheckedListBox.Size = New System.Drawing.Size(284, 292)
        Me.FieldValuesCheckedListBox.TabIndex = 3
        '
        'FieldValuesDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelMetadataButton
        Me.ClientSize = New System.Drawing.Size(298, 335)
        Me.Controls.Add(Me.FieldValuesCheckedListBox)
        Me.Controls.Add(Me.CancelMetadataButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.FieldValuesListBox)
        Me.Font = New System.Drawing.Font(Global.My.Resources.Resources.DialogFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(306, 369)
        Me.Name = "FieldValuesDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LookupListStatusDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FieldValuesListBox As System.Windows.Forms.ListBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelMetadataButton As System.Windows.Forms.Button
    Friend WithEvents FieldValuesCheckedListBox As System.Windows.Forms.CheckedListBox
End Class
End Namespace
