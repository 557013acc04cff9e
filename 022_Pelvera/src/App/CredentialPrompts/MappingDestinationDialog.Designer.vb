Namespace App.CredentialPrompts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingDestinationDialog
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
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblDestinationName = New System.Windows.Forms.Label
        Me.cboDestination = New System.Windows.Forms.ComboBox
        Me.Separator2 = New System.Windows.Forms.GroupBox
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Separator2)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Global.App.FieldMapping.FormulaStrings.cia()
        Me.BannerPanel.Size = New System.Drawing.Size(324, 56)
        Me.BannerPanel.TabIndex = 11
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font(Global.App.FieldMapping.FormulaStrings.bop(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = Global.App.FieldMapping.FormulaStrings.czb()
        Me.BannerLabel.Size = New System.Drawing.Size(308, 40)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Global.App.FieldMapping.FormulaStrings.dok()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 99)
        Me.ActionPanel.Name = Global.App.FieldMapping.FormulaStrings.Ϋ()
        Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
        Me.ActionPanel.TabIndex = 20
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = Global.App.FieldMapping.FormulaStrings.cyy()
        Me.Seperator1.Size = New System.Drawing.Size(324, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(242, 8)
        Me.cmdCancel.Name = Global.App.FieldMapping.FormulaStrings.dol()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = Global.App.FieldMapping.FormulaStrings.chu()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(162, 8)
        Me.cmdOK.Name = Global.App.FieldMapping.FormulaStrings.cyz()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = Global.App.FieldMapping.FormulaStrings.dom()
        '
        'lblDestinationName
        '
        Me.lblDestinationName.AutoSize = True
        Me.lblDestinationName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDestinationName.Location = New System.Drawing.Point(6, 67)
        Me.lblDestinationName.Name = Global.App.FieldMapping.FormulaStrings.don()
        Me.lblDestinationName.Size = New System.Drawing.Size(88, 13)
        Me.lblDestinationName.TabIndex = 21
        Me.lblDestinationName.Text = Global.App.FieldMapping.FormulaStrings.doo()
        Me.lblDestinationName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cboDestination
        '
        Me.cboDestination.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboDestination.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDestination.FormattingEnabled = True
        Me.cboDestination.Location = New System.Drawing.Point(89, 64)
        Me.cboDestination.Name = Global.App.FieldMapping.FormulaStrings.dop()
        Me.cboDestination.Size = New System.Drawing.Size(228, 21)
        Me.cboDestination.TabIndex = 22
        '
        'Separator2
        '
        Me.Separator2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Separator2.Location = New System.Drawing.Point(0, 52)
        Me.Separator2.Name = Global.App.FieldMapping.FormulaStrings.doq()
        Me.Separator2.Size = New System.Drawing.Size(324, 4)
        Me.Separator2.TabIndex = 1
        Me.Separator2.TabStop = False
        '
        'MappingDestinationDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 135)
        Me.Controls.Add(Me.cboDestination)
        Me.Controls.Add(Me.lblDestinationName)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.App.FieldMapping.FormulaStrings.doi()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Global.App.FieldMapping.FormulaStrings.dor()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents lblDestinationName As System.Windows.Forms.Label
    Friend WithEvents cboDestination As System.Windows.Forms.ComboBox
    Private WithEvents Separator2 As System.Windows.Forms.GroupBox

End Class
End Namespace
