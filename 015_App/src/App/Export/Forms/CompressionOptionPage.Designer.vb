Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompressionOptionPage
    Inherits WizardViews.WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.lbTitle = New System.Windows.Forms.Label()
        Me.PanelCompressionOption = New System.Windows.Forms.Panel()
        Me.chkAttachmentCompression = New System.Windows.Forms.CheckBox()
        Me.chkFileVersionsCompression = New System.Windows.Forms.CheckBox()
        Me.chkDocumentSetPackaging = New System.Windows.Forms.CheckBox()
        Me.rbDoNotPackage = New System.Windows.Forms.RadioButton()
        Me.rbPackage = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCompressionOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbTitle
        '
        Me.lbTitle.AutoSize = True
        Me.lbTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitle.Location = New System.Drawing.Point(14, 10)
        Me.lbTitle.Name = "lbTitle"
        Me.lbTitle.Size = New System.Drawing.Size(121, 13)
        Me.lbTitle.TabIndex = 0
        Me.lbTitle.Text = "Packaging Settings"
        '
        'PanelCompressionOption
        '
        Me.PanelCompressionOption.Controls.Add(Me.chkAttachmentCompression)
        Me.PanelCompressionOption.Controls.Add(Me.chkFileVersionsCompression)
        Me.PanelCompressionOption.Controls.Add(Me.chkDocumentSetPackaging)
        Me.PanelCompressionOption.Location = New System.Drawing.Point(56, 89)
        Me.PanelCompressionOption.Name = "PanelCompressionOption"
        Me.PanelCompressionOption.Size = New System.Drawing.Size(521, 103)
        Me.PanelCompressionOption.TabIndex = 3
        '
        'chkAttachmentCompression
        '
        Me.chkAttachmentCompression.AutoSize = True
        Me.chkAttachmentCompression.Location = New System.Drawing.Point(13, 74)
        Me.chkAttachmentCompression.Name = "chkAttachmentCompression"
        Me.chkAttachmentCompression.Size = New System.Drawing.Size(453, 17)
        Me.chkAttachmentCompression.TabIndex = 9
        Me.chkAttachmentCompression.Text = "Export Attachments compressed in a revisioned Zip package identified by the acti" &
    "vity month"
        Me.chkAttachmentCompression.UseVisualStyleBackColor = True
        '
        'chkFileVersionsCompression
        '
        Me.chkFileVersionsCompression.Location = New System.Drawing.Point(13, 28)
        Me.chkFileVersionsCompression.Name = "chkFileVersionsCompression"
        Me.chkFileVersionsCompression.Size = New System.Drawing.Size(494, 40)
        Me.chkFileVersionsCompression.TabIndex = 8
        Me.chkFileVersionsCompression.Text = "Package  the Item export package when the Version count is greater than 10 (This" &
    " feature works only for the Item level export files.))"
        Me.chkFileVersionsCompression.UseVisualStyleBackColor = True
        '
        'chkDocumentSetPackaging
        '
        Me.chkDocumentSetPackaging.AutoSize = True
        Me.chkDocumentSetPackaging.Checked = True
        Me.chkDocumentSetPackaging.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDocumentSetPackaging.Location = New System.Drawing.Point(13, 5)
        Me.chkDocumentSetPackaging.Name = "chkDocumentSetPackaging"
        Me.chkDocumentSetPackaging.Size = New System.Drawing.Size(426, 17)
        Me.chkDocumentSetPackaging.TabIndex = 7
        Me.chkDocumentSetPackaging.Text = "Compress bigger Folders unto a revisioned Zip package identified by the activity " &
    "month"
        Me.chkDocumentSetPackaging.UseVisualStyleBackColor = True
        '
        'rbDoNotPackage
        '
        Me.rbDoNotPackage.AutoSize = True
        Me.rbDoNotPackage.Checked = True
        Me.rbDoNotPackage.Location = New System.Drawing.Point(40, 35)
        Me.rbDoNotPackage.Name = "rbDoNotPackage"
        Me.rbDoNotPackage.Size = New System.Drawing.Size(246, 17)
        Me.rbDoNotPackage.TabIndex = 1
        Me.rbDoNotPackage.TabStop = True
        Me.rbDoNotPackage.Text = "Do not package my checklist export content"
        Me.rbDoNotPackage.UseVisualStyleBackColor = True
        '
        'rbPackage
        '
        Me.rbPackage.AutoSize = True
        Me.rbPackage.Location = New System.Drawing.Point(40, 64)
        Me.rbPackage.Name = "rbPackage"
        Me.rbPackage.Size = New System.Drawing.Size(182, 17)
        Me.rbPackage.TabIndex = 2
        Me.rbPackage.Text = "Package my checklist export"
        Me.rbPackage.UseVisualStyleBackColor = True
        '
        'PackageControlView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rbPackage)
        Me.Controls.Add(Me.rbDoNotPackage)
        Me.Controls.Add(Me.PanelCompressionOption)
        Me.Controls.Add(Me.lbTitle)
        Me.ErrorProviderAvailable = True
        Me.Name = "PackageControlView"
        Me.Size = New System.Drawing.Size(630, 268)
        Me.Subtitle = Resources.Labels.ViewSubTitle20
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCompressionOption.ResumeLayout(False)
        Me.PanelCompressionOption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbTitle As System.Windows.Forms.Label
    Friend WithEvents PanelCompressionOption As System.Windows.Forms.Panel
    Friend WithEvents rbDoNotPackage As System.Windows.Forms.RadioButton
    Friend WithEvents rbPackage As System.Windows.Forms.RadioButton
    Friend WithEvents chkFileVersionsCompression As System.Windows.Forms.CheckBox
    Friend WithEvents chkDocumentSetPackaging As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttachmentCompression As System.Windows.Forms.CheckBox
End Class
End Namespace
