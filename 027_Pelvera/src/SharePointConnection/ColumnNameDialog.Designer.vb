Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnNameDialog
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
        Me.lblcolumn = New System.Windows.Forms.Label
        Me.lblgroup = New System.Windows.Forms.Label
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.groupComboBox = New System.Windows.Forms.ComboBox
        Me.txtColumnName = New System.Windows.Forms.TextBox
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblcolumn
        '
        Me.lblcolumn.AutoSize = True
        Me.lblcolumn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblcolumn.Location = New System.Drawing.Point(10, 79)
        Me.lblcolumn.Name = "lblcolumn"
        Me.lblcolumn.Size = New System.Drawing.Size(46, 13)
        Me.lblcolumn.TabIndex = 3
        Me.lblcolumn.Text = "Column:"
        Me.lblcolumn.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblgroup
        '
        Me.lblgroup.AutoSize = True
        Me.lblgroup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblgroup.Location = New System.Drawing.Point(10, 52)
        Me.lblgroup.Name = "lblgroup"
        Me.lblgroup.Size = New System.Drawing.Size(40, 13)
        Me.lblgroup.TabIndex = 1
        Me.lblgroup.Text = "Group:"
        Me.lblgroup.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(299, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(217, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.GroupBox1)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(299, 42)
        Me.BannerPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(299, 4)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(289, 28)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Custom Column:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(137, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 114)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(299, 36)
        Me.ActionPanel.TabIndex = 7
        '
        'groupComboBox
        '
        Me.groupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.groupComboBox.FormattingEnabled = True
        Me.groupComboBox.Items.AddRange(New Object() {"Custom", "Service Column"})
        Me.groupComboBox.Location = New System.Drawing.Point(69, 49)
        Me.groupComboBox.Name = "groupComboBox"
        Me.groupComboBox.Size = New System.Drawing.Size(205, 21)
        Me.groupComboBox.TabIndex = 8
        '
        'txtColumnName
        '
        Me.txtColumnName.Location = New System.Drawing.Point(69, 76)
        Me.txtColumnName.Name = "txtColumnName"
        Me.txtColumnName.Size = New System.Drawing.Size(205, 21)
        Me.txtColumnName.TabIndex = 9
        '
        'CustomColumnDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(299, 150)
        Me.Controls.Add(Me.txtColumnName)
        Me.Controls.Add(Me.groupComboBox)
        Me.Controls.Add(Me.lblcolumn)
        Me.Controls.Add(Me.lblgroup)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomColumnDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Custom Column"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblcolumn As System.Windows.Forms.Label
    Friend WithEvents lblgroup As System.Windows.Forms.Label
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents groupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents txtColumnName As System.Windows.Forms.TextBox
End Class
End Namespace
