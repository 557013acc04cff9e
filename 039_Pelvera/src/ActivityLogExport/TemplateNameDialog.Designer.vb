Namespace ActivityLogExport

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateNameDialog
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
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.HeaderSeparator = New System.Windows.Forms.GroupBox()
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.TemplateGroup = New System.Windows.Forms.GroupBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.TemplateNameText = New System.Windows.Forms.TextBox()
        Me.HeaderPanel.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.BannerLabel)
        Me.HeaderPanel.Controls.Add(Me.HeaderSeparator)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanel.Name = "Panel1"
        Me.HeaderPanel.Size = New System.Drawing.Size(314, 38)
        Me.HeaderPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.AutoSize = True
        Me.BannerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(5, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(262, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Sorry, Exporter Configuration Manager cannot be used with the supplied configurat" & _
            "ion file. Action chain cannot be retrieved!"
        '
        'HeaderSeparator
        '
        Me.HeaderSeparator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HeaderSeparator.Location = New System.Drawing.Point(0, 34)
        Me.HeaderSeparator.Name = "GroupBox1"
        Me.HeaderSeparator.Size = New System.Drawing.Size(314, 4)
        Me.HeaderSeparator.TabIndex = 0
        Me.HeaderSeparator.TabStop = False
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.CancelBtn)
        Me.BodyPanel.Controls.Add(Me.SaveBtn)
        Me.BodyPanel.Controls.Add(Me.TemplateGroup)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BodyPanel.Location = New System.Drawing.Point(0, 108)
        Me.BodyPanel.Name = "Panel2"
        Me.BodyPanel.Size = New System.Drawing.Size(314, 34)
        Me.BodyPanel.TabIndex = 1
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(231, 8)
        Me.CancelBtn.Name = "btnCancel"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(147, 7)
        Me.SaveBtn.Name = "btnSave"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.TabIndex = 1
        Me.SaveBtn.Text = "&Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'TemplateGroup
        '
        Me.TemplateGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.TemplateGroup.Location = New System.Drawing.Point(0, 0)
        Me.TemplateGroup.Name = "GroupBox2"
        Me.TemplateGroup.Size = New System.Drawing.Size(314, 4)
        Me.TemplateGroup.TabIndex = 0
        Me.TemplateGroup.TabStop = False
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(3, 50)
        Me.NameLabel.Name = "Label2"
        Me.NameLabel.Size = New System.Drawing.Size(125, 13)
        Me.NameLabel.TabIndex = 2
        Me.NameLabel.Text = "Name of the template :"
        '
        'TemplateNameText
        '
        Me.TemplateNameText.Location = New System.Drawing.Point(30, 70)
        Me.TemplateNameText.Name = "txtTemplateName"
        Me.TemplateNameText.Size = New System.Drawing.Size(274, 20)
        Me.TemplateNameText.TabIndex = 3
        '
        'TemplateNameDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(314, 142)
        Me.Controls.Add(Me.TemplateNameText)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.BodyPanel)
        Me.Controls.Add(Me.HeaderPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportWebNameForm"
        Me.Text = "Enter Template Name"
        Me.HeaderPanel.ResumeLayout(False)
        Me.HeaderPanel.PerformLayout()
        Me.BodyPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents TemplateGroup As System.Windows.Forms.GroupBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents TemplateNameText As System.Windows.Forms.TextBox
End Class
End Namespace
