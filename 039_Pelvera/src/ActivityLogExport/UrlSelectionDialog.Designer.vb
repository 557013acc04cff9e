Namespace ActivityLogExport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UrlSelectionDialog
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
    Me.BannerPanel = New System.Windows.Forms.Panel
    Me.BannerLabel = New System.Windows.Forms.Label
    Me.FooterPanel = New System.Windows.Forms.Panel
    Me.OkBtn = New System.Windows.Forms.Button
    Me.CloseBtn = New System.Windows.Forms.Button
    Me.ListGroup = New System.Windows.Forms.GroupBox
    Me.SelectAllCheck = New System.Windows.Forms.CheckBox
    Me.UrlList = New System.Windows.Forms.CheckedListBox
    Me.ListLabel = New System.Windows.Forms.Label
    Me.BannerPanel.SuspendLayout()
    Me.FooterPanel.SuspendLayout()
    Me.ListGroup.SuspendLayout()
    Me.SuspendLayout()
    '
    'BannerPanel
    '
    Me.BannerPanel.Controls.Add(Me.BannerLabel)
    Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
    Me.BannerPanel.Name = "BannerPanel"
    Me.BannerPanel.Size = New System.Drawing.Size(315, 37)
    Me.BannerPanel.TabIndex = 7
    '
    'BannerLabel
    '
    Me.BannerLabel.Location = New System.Drawing.Point(11, 4)
    Me.BannerLabel.Name = "BannerLabel"
    Me.BannerLabel.Size = New System.Drawing.Size(296, 28)
    Me.BannerLabel.TabIndex = 0
    Me.BannerLabel.Text = "Select the sub web site from which you want to retrieve the list:"
    '
    'FooterPanel
    '
    Me.FooterPanel.Controls.Add(Me.OkBtn)
    Me.FooterPanel.Controls.Add(Me.CloseBtn)
    Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.FooterPanel.Location = New System.Drawing.Point(0, 223)
    Me.FooterPanel.Name = "Panel2"
    Me.FooterPanel.Size = New System.Drawing.Size(315, 37)
    Me.FooterPanel.TabIndex = 8
    '
    'OkBtn
    '
    Me.OkBtn.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.OkBtn.Location = New System.Drawing.Point(148, 7)
    Me.OkBtn.Name = "OKButton"
    Me.OkBtn.Size = New System.Drawing.Size(75, 23)
    Me.OkBtn.TabIndex = 8
    Me.OkBtn.Text = "&OK"
    Me.OkBtn.UseVisualStyleBackColor = True
    '
    'CloseBtn
    '
    Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CloseBtn.Location = New System.Drawing.Point(229, 7)
    Me.CloseBtn.Name = "CloseButton"
    Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
    Me.CloseBtn.TabIndex = 9
    Me.CloseBtn.Text = "&Close"
    Me.CloseBtn.UseVisualStyleBackColor = True
    '
    'ListGroup
    '
    Me.ListGroup.Controls.Add(Me.SelectAllCheck)
    Me.ListGroup.Controls.Add(Me.UrlList)
    Me.ListGroup.Controls.Add(Me.ListLabel)
    Me.ListGroup.Location = New System.Drawing.Point(-6, 34)
    Me.ListGroup.Name = "GroupBox1"
    Me.ListGroup.Size = New System.Drawing.Size(325, 190)
    Me.ListGroup.TabIndex = 9
    Me.ListGroup.TabStop = False
    '
    'SelectAllCheck
    '
    Me.SelectAllCheck.AutoSize = True
    Me.SelectAllCheck.Location = New System.Drawing.Point(17, 167)
    Me.SelectAllCheck.Name = "SelectAllCheckBox"
    Me.SelectAllCheck.Size = New System.Drawing.Size(69, 17)
    Me.SelectAllCheck.TabIndex = 14
    Me.SelectAllCheck.Text = "Select All"
    Me.SelectAllCheck.UseVisualStyleBackColor = True
    '
    'UrlList
    '
    Me.UrlList.FormattingEnabled = True
    Me.UrlList.Location = New System.Drawing.Point(17, 33)
    Me.UrlList.Name = "SelectedURLListBox"
    Me.UrlList.Size = New System.Drawing.Size(292, 132)
    Me.UrlList.TabIndex = 13
    '
    'ListLabel
    '
    Me.ListLabel.AutoSize = True
    Me.ListLabel.Location = New System.Drawing.Point(17, 17)
    Me.ListLabel.Name = "ListUrlLabel"
    Me.ListLabel.Size = New System.Drawing.Size(49, 13)
    Me.ListLabel.TabIndex = 12
    Me.ListLabel.Text = "Sub site:"
    '
    'UrlSelectionDialog
    '
    Me.AcceptButton = Me.OkBtn
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.CloseBtn
    Me.ClientSize = New System.Drawing.Size(315, 260)
    Me.Controls.Add(Me.ListGroup)
    Me.Controls.Add(Me.FooterPanel)
    Me.Controls.Add(Me.BannerPanel)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "ListSelectorForm"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Sub Webs"
    Me.BannerPanel.ResumeLayout(False)
    Me.FooterPanel.ResumeLayout(False)
    Me.ListGroup.ResumeLayout(False)
    Me.ListGroup.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents BannerPanel As System.Windows.Forms.Panel
  Friend WithEvents BannerLabel As System.Windows.Forms.Label
  Friend WithEvents FooterPanel As System.Windows.Forms.Panel
  Friend WithEvents OkBtn As System.Windows.Forms.Button
  Friend WithEvents CloseBtn As System.Windows.Forms.Button
  Friend WithEvents ListGroup As System.Windows.Forms.GroupBox
  Friend WithEvents SelectAllCheck As System.Windows.Forms.CheckBox
  Friend WithEvents UrlList As System.Windows.Forms.CheckedListBox
  Friend WithEvents ListLabel As System.Windows.Forms.Label
End Class
End Namespace
