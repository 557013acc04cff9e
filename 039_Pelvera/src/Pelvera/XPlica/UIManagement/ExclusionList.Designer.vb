Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExclusionList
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
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FeatureList = New System.Windows.Forms.RichTextBox()
        Me.TipLabel = New System.Windows.Forms.Label()
        Me.ExcludeRadioButton = New System.Windows.Forms.RadioButton()
        Me.IncludeRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BannerPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.GroupBox2)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(314, 38)
        Me.BannerPanel.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 36)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(314, 2)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(8, 4)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(296, 28)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "+ Click Enter to input."
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.OKButton)
        Me.Panel2.Controls.Add(Me.CloseButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 311)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(314, 37)
        Me.Panel2.TabIndex = 8
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(148, 7)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 8
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(229, 7)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 9
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FeatureList)
        Me.GroupBox1.Location = New System.Drawing.Point(-6, 65)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(315, 190)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'FeatureList
        '
        Me.FeatureList.Location = New System.Drawing.Point(16, 9)
        Me.FeatureList.Name = "FeatureList"
        Me.FeatureList.Size = New System.Drawing.Size(289, 174)
        Me.FeatureList.TabIndex = 0
        Me.FeatureList.Text = ""
        '
        'TipLabel
        '
        Me.TipLabel.Location = New System.Drawing.Point(8, 258)
        Me.TipLabel.Name = "TipLabel"
        Me.TipLabel.Size = New System.Drawing.Size(296, 15)
        Me.TipLabel.TabIndex = 10
        Me.TipLabel.Text = "Please initialize your exclusion list here."
        '
        'ExcludeRadioButton
        '
        Me.ExcludeRadioButton.AutoSize = True
        Me.ExcludeRadioButton.Location = New System.Drawing.Point(10, 43)
        Me.ExcludeRadioButton.Name = "ExcludeRadioButton"
        Me.ExcludeRadioButton.Size = New System.Drawing.Size(88, 17)
        Me.ExcludeRadioButton.TabIndex = 11
        Me.ExcludeRadioButton.Text = "Exclude these"
        Me.ExcludeRadioButton.UseVisualStyleBackColor = True
        '
        'IncludeRadioButton
        '
        Me.IncludeRadioButton.AutoSize = True
        Me.IncludeRadioButton.Location = New System.Drawing.Point(114, 43)
        Me.IncludeRadioButton.Name = "IncludeRadioButton"
        Me.IncludeRadioButton.Size = New System.Drawing.Size(86, 17)
        Me.IncludeRadioButton.TabIndex = 12
        Me.IncludeRadioButton.Text = "Include these"
        Me.IncludeRadioButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 278)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 30)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "To separate the item, a line break is required."
        '
        'ExclusionList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(314, 348)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.IncludeRadioButton)
        Me.Controls.Add(Me.ExcludeRadioButton)
        Me.Controls.Add(Me.TipLabel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExclusionList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Feature Exclusion"
        Me.BannerPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents FeatureList As RichTextBox
    Friend WithEvents TipLabel As Label
    Friend WithEvents ExcludeRadioButton As RadioButton
    Friend WithEvents IncludeRadioButton As RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As Label
End Class
End Namespace
