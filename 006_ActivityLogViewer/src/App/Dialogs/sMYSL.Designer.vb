Namespace App.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sMYSL
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(sMYSL))
        Me.ActionLabel = New System.Windows.Forms.Label
        Me.CopyRightLabel = New System.Windows.Forms.Label
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.LicenseInfoLabel = New System.Windows.Forms.Label
        Me.ContentGroupBox = New System.Windows.Forms.GroupBox
        Me.ProductNameLabel = New System.Windows.Forms.Label
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.ContentGroupBox.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ActionLabel
        '
        Me.ActionLabel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(10, 230)
        Me.ActionLabel.Name = "Label3"
        Me.ActionLabel.Size = New System.Drawing.Size(442, 16)
        Me.ActionLabel.TabIndex = 3
        Me.ActionLabel.Text = "All rights reserved."
        '
        'CopyRightLabel
        '
        Me.CopyRightLabel.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CopyRightLabel.Location = New System.Drawing.Point(6, 268)
        Me.CopyRightLabel.Name = "lblCopyRight"
        Me.CopyRightLabel.Size = New System.Drawing.Size(446, 30)
        Me.CopyRightLabel.TabIndex = 4
        Me.CopyRightLabel.Text = "Copyright info goes here...................."
        '
        'VersionLabel
        '
        Me.VersionLabel.AutoSize = True
        Me.VersionLabel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(112, 140)
        Me.VersionLabel.Name = "lblVersion"
        Me.VersionLabel.Size = New System.Drawing.Size(62, 16)
        Me.VersionLabel.TabIndex = 2
        Me.VersionLabel.Text = "Version"
        '
        'LicenseInfoLabel
        '
        Me.LicenseInfoLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LicenseInfoLabel.Location = New System.Drawing.Point(6, 10)
        Me.LicenseInfoLabel.Name = "lblLicenseInfo"
        Me.LicenseInfoLabel.Size = New System.Drawing.Size(454, 80)
        Me.LicenseInfoLabel.TabIndex = 0
        Me.LicenseInfoLabel.UseMnemonic = False
        '
        'ContentGroupBox
        '
        Me.ContentGroupBox.BackColor = System.Drawing.Color.Transparent
        Me.ContentGroupBox.Controls.Add(Me.LicenseInfoLabel)
        Me.ContentGroupBox.Controls.Add(Me.ProductNameLabel)
        Me.ContentGroupBox.Controls.Add(Me.VersionLabel)
        Me.ContentGroupBox.Controls.Add(Me.ActionLabel)
        Me.ContentGroupBox.Controls.Add(Me.CopyRightLabel)
        Me.ContentGroupBox.Controls.Add(Me.LogoPictureBox)
        Me.ContentGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGroupBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContentGroupBox.Location = New System.Drawing.Point(5, 5)
        Me.ContentGroupBox.Name = "GroupBox1"
        Me.ContentGroupBox.Size = New System.Drawing.Size(463, 304)
        Me.ContentGroupBox.TabIndex = 2
        Me.ContentGroupBox.TabStop = False
        '
        'ProductNameLabel
        '
        Me.ProductNameLabel.AutoSize = True
        Me.ProductNameLabel.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.ProductNameLabel.Location = New System.Drawing.Point(112, 116)
        Me.ProductNameLabel.Name = "lblProductName"
        Me.ProductNameLabel.Size = New System.Drawing.Size(175, 18)
        Me.ProductNameLabel.TabIndex = 1
        Me.ProductNameLabel.Text = "Product Name GoesHere"
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Image = Global.My.Resources.Resources.SplashLogo
        Me.LogoPictureBox.Location = New System.Drawing.Point(8, 91)
        Me.LogoPictureBox.Name = "PbLogo"
        Me.LogoPictureBox.Size = New System.Drawing.Size(100, 93)
        Me.LogoPictureBox.TabIndex = 5
        Me.LogoPictureBox.TabStop = False
        '
        'sMYSL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(473, 314)
        Me.ControlBox = False
        Me.Controls.Add(Me.ContentGroupBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "sMYSL"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ContentGroupBox.ResumeLayout(False)
        Me.ContentGroupBox.PerformLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents CopyRightLabel As System.Windows.Forms.Label
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Public WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseInfoLabel As System.Windows.Forms.Label
    Public WithEvents ContentGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ProductNameLabel As System.Windows.Forms.Label
End Class
End Namespace
