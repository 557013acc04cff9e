Imports Pelvera.Dockit.UIManagement.Dialogs

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterConditionsPage
    Inherits Windows.Application.UI.FormView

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterConditionsPage))
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BasicRadioButton = New System.Windows.Forms.RadioButton()
        Me.AdvancedApplyRadioButton = New System.Windows.Forms.RadioButton()
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.RulesPanel = New System.Windows.Forms.Panel()
        Me.tbItemQuery = New System.Windows.Forms.TextBox()
        Me.tbFolderQuery = New System.Windows.Forms.TextBox()
        Me.FolderRuleListBox = New System.Windows.Forms.ListBox()
        Me.FileRuleListBox = New System.Windows.Forms.ListBox()
        Me.FolderCondition = New System.Windows.Forms.Button()
        Me.FileCondition = New System.Windows.Forms.Button()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RulesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject(bo.bju()), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, bo.bjv())
        Me.AdvancedFilterImageList.Images.SetKeyName(1, bo.bjw())
        Me.AdvancedFilterImageList.Images.SetKeyName(2, bo.bjx())
        Me.AdvancedFilterImageList.Images.SetKeyName(3, bo.bjy())
        Me.AdvancedFilterImageList.Images.SetKeyName(4, bo.bjz())
        Me.AdvancedFilterImageList.Images.SetKeyName(5, bo.bka())
        '
        'BasicRadioButton
        '
        Me.BasicRadioButton.AutoSize = True
        Me.BasicRadioButton.Checked = True
        Me.BasicRadioButton.Location = New System.Drawing.Point(7, 0)
        Me.BasicRadioButton.Name = bo.ªр()
        Me.BasicRadioButton.Size = New System.Drawing.Size(56, 17)
        Me.BasicRadioButton.TabIndex = 0
        Me.BasicRadioButton.TabStop = True
        Me.BasicRadioButton.Text = bo.ªс()
        Me.BasicRadioButton.UseVisualStyleBackColor = True
        '
        'AdvancedApplyRadioButton
        '
        Me.AdvancedApplyRadioButton.AutoSize = True
        Me.AdvancedApplyRadioButton.Location = New System.Drawing.Point(69, 0)
        Me.AdvancedApplyRadioButton.Name = bo.ªт()
        Me.AdvancedApplyRadioButton.Size = New System.Drawing.Size(84, 17)
        Me.AdvancedApplyRadioButton.TabIndex = 1
        Me.AdvancedApplyRadioButton.Text = bo.ªу()
        Me.AdvancedApplyRadioButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(5, 2)
        Me.NavigatorSeperatorGroupBox.Name = bo.bjq()
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(633, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 56
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'RulesPanel
        '
        Me.RulesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesPanel.Controls.Add(Me.tbItemQuery)
        Me.RulesPanel.Controls.Add(Me.tbFolderQuery)
        Me.RulesPanel.Controls.Add(Me.FolderRuleListBox)
        Me.RulesPanel.Controls.Add(Me.FileRuleListBox)
        Me.RulesPanel.Controls.Add(Me.FolderCondition)
        Me.RulesPanel.Controls.Add(Me.FileCondition)
        Me.RulesPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.RulesPanel.Location = New System.Drawing.Point(0, 23)
        Me.RulesPanel.Name = bo.bix()
        Me.RulesPanel.Size = New System.Drawing.Size(642, 313)
        Me.RulesPanel.TabIndex = 2
        '
        'tbItemQuery
        '
        Me.tbItemQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbItemQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbItemQuery.Location = New System.Drawing.Point(88, 171)
        Me.tbItemQuery.Multiline = True
        Me.tbItemQuery.Name = bo.ªф()
        Me.tbItemQuery.ReadOnly = True
        Me.tbItemQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbItemQuery.Size = New System.Drawing.Size(537, 134)
        Me.tbItemQuery.TabIndex = 66
        '
        'tbFolderQuery
        '
        Me.tbFolderQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbFolderQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbFolderQuery.Location = New System.Drawing.Point(88, 22)
        Me.tbFolderQuery.Multiline = True
        Me.tbFolderQuery.Name = bo.ªч()
        Me.tbFolderQuery.ReadOnly = True
        Me.tbFolderQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbFolderQuery.Size = New System.Drawing.Size(537, 134)
        Me.tbFolderQuery.TabIndex = 65
        '
        'FolderRuleListBox
        '
        Me.FolderRuleListBox.FormattingEnabled = True
        Me.FolderRuleListBox.Location = New System.Drawing.Point(88, 22)
        Me.FolderRuleListBox.Name = bo.ªж()
        Me.FolderRuleListBox.Size = New System.Drawing.Size(537, 134)
        Me.FolderRuleListBox.TabIndex = 64
        '
        'FileRuleListBox
        '
        Me.FileRuleListBox.FormattingEnabled = True
        Me.FileRuleListBox.Location = New System.Drawing.Point(88, 171)
        Me.FileRuleListBox.Name = bo.ªз()
        Me.FileRuleListBox.Size = New System.Drawing.Size(537, 134)
        Me.FileRuleListBox.TabIndex = 63
        '
        'FolderCondition
        '
        Me.FolderCondition.Location = New System.Drawing.Point(7, 22)
        Me.FolderCondition.Name = bo.ªи()
        Me.FolderCondition.Size = New System.Drawing.Size(75, 134)
        Me.FolderCondition.TabIndex = 62
        Me.FolderCondition.Text = bo.ªц()
        Me.FolderCondition.UseVisualStyleBackColor = True
        '
        'FileCondition
        '
        Me.FileCondition.Location = New System.Drawing.Point(7, 171)
        Me.FileCondition.Name = bo.ªк()
        Me.FileCondition.Size = New System.Drawing.Size(75, 134)
        Me.FileCondition.TabIndex = 61
        Me.FileCondition.Text = bo.eaa()
        Me.FileCondition.UseVisualStyleBackColor = True
        '
        'FilterConditionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.RulesPanel)
        Me.Controls.Add(Me.BasicRadioButton)
        Me.Controls.Add(Me.AdvancedApplyRadioButton)
        Me.Description = bo.ªш()
        Me.Name = bo.ªщ()
        Me.Size = New System.Drawing.Size(643, 346)
        Me.Title = bo.ªп()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RulesPanel.ResumeLayout(False)
        Me.RulesPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents BasicRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AdvancedApplyRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RulesPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderCondition As System.Windows.Forms.Button
    Friend WithEvents FileCondition As System.Windows.Forms.Button
    Friend WithEvents FolderRuleListBox As System.Windows.Forms.ListBox
    Friend WithEvents FileRuleListBox As System.Windows.Forms.ListBox

    Friend WithEvents tbFolderQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbItemQuery As System.Windows.Forms.TextBox
End Class
End Namespace
