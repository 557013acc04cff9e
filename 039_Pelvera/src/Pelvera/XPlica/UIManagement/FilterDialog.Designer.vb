Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterDialog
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ApplyAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.tbItemQuery = New System.Windows.Forms.TextBox()
        Me.ItemConditionListBox = New System.Windows.Forms.ListBox()
        Me.ItemRuleButton = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.tbFolderQuery = New System.Windows.Forms.TextBox()
        Me.FolderConditionListBox = New System.Windows.Forms.ListBox()
        Me.FolderRuleButton = New System.Windows.Forms.Button()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.tbListQuery = New System.Windows.Forms.TextBox()
        Me.ListConditionListBox = New System.Windows.Forms.ListBox()
        Me.ListRuleButton = New System.Windows.Forms.Button()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.tbSiteQuery = New System.Windows.Forms.TextBox()
        Me.WebConditionListBox = New System.Windows.Forms.ListBox()
        Me.WebRuleButton = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.btnAdvanced = New System.Windows.Forms.RadioButton()
        Me.btnBasic = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(567, 32)
        Me.Panel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Migration with advanced filter options, Click on Add button to add filter"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ApplyAllCheckBox)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 460)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(567, 40)
        Me.Panel2.TabIndex = 1
        '
        'ApplyAllCheckBox
        '
        Me.ApplyAllCheckBox.AutoSize = True
        Me.ApplyAllCheckBox.Location = New System.Drawing.Point(13, 14)
        Me.ApplyAllCheckBox.Name = "ApplyAllCheckBox"
        Me.ApplyAllCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.ApplyAllCheckBox.TabIndex = 4
        Me.ApplyAllCheckBox.Text = "Apply this filter to all migration tasks"
        Me.ApplyAllCheckBox.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(412, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "&Close"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "&Apply"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.Panel6)
        Me.Panel3.Controls.Add(Me.Panel7)
        Me.Panel3.Controls.Add(Me.Panel8)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 32)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(567, 428)
        Me.Panel3.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.tbItemQuery)
        Me.Panel4.Controls.Add(Me.ItemConditionListBox)
        Me.Panel4.Controls.Add(Me.ItemRuleButton)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 325)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(567, 100)
        Me.Panel4.TabIndex = 34
        '
        'tbItemQuery
        '
        Me.tbItemQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbItemQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbItemQuery.Location = New System.Drawing.Point(124, 4)
        Me.tbItemQuery.Multiline = True
        Me.tbItemQuery.Name = "tbItemQuery"
        Me.tbItemQuery.ReadOnly = True
        Me.tbItemQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbItemQuery.Size = New System.Drawing.Size(418, 94)
        Me.tbItemQuery.TabIndex = 28
        '
        'ItemConditionListBox
        '
        Me.ItemConditionListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemConditionListBox.FormattingEnabled = True
        Me.ItemConditionListBox.Location = New System.Drawing.Point(124, 3)
        Me.ItemConditionListBox.Name = "ItemConditionListBox"
        Me.ItemConditionListBox.Size = New System.Drawing.Size(418, 95)
        Me.ItemConditionListBox.TabIndex = 1
        '
        'ItemRuleButton
        '
        Me.ItemRuleButton.BackColor = System.Drawing.Color.SteelBlue
        Me.ItemRuleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ItemRuleButton.ForeColor = System.Drawing.Color.White
        Me.ItemRuleButton.Location = New System.Drawing.Point(11, 3)
        Me.ItemRuleButton.Name = "ItemRuleButton"
        Me.ItemRuleButton.Size = New System.Drawing.Size(107, 95)
        Me.ItemRuleButton.TabIndex = 2
        Me.ItemRuleButton.Text = "Add"
        Me.ItemRuleButton.UseVisualStyleBackColor = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.tbFolderQuery)
        Me.Panel5.Controls.Add(Me.FolderConditionListBox)
        Me.Panel5.Controls.Add(Me.FolderRuleButton)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 225)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(567, 100)
        Me.Panel5.TabIndex = 33
        '
        'tbFolderQuery
        '
        Me.tbFolderQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbFolderQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbFolderQuery.Location = New System.Drawing.Point(124, 4)
        Me.tbFolderQuery.Multiline = True
        Me.tbFolderQuery.Name = "tbFolderQuery"
        Me.tbFolderQuery.ReadOnly = True
        Me.tbFolderQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbFolderQuery.Size = New System.Drawing.Size(418, 94)
        Me.tbFolderQuery.TabIndex = 28
        '
        'FolderConditionListBox
        '
        Me.FolderConditionListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderConditionListBox.FormattingEnabled = True
        Me.FolderConditionListBox.Location = New System.Drawing.Point(124, 3)
        Me.FolderConditionListBox.Name = "FolderConditionListBox"
        Me.FolderConditionListBox.Size = New System.Drawing.Size(418, 95)
        Me.FolderConditionListBox.TabIndex = 1
        '
        'FolderRuleButton
        '
        Me.FolderRuleButton.BackColor = System.Drawing.Color.SteelBlue
        Me.FolderRuleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FolderRuleButton.ForeColor = System.Drawing.Color.White
        Me.FolderRuleButton.Location = New System.Drawing.Point(12, 4)
        Me.FolderRuleButton.Name = "FolderRuleButton"
        Me.FolderRuleButton.Size = New System.Drawing.Size(107, 93)
        Me.FolderRuleButton.TabIndex = 2
        Me.FolderRuleButton.Text = "Add"
        Me.FolderRuleButton.UseVisualStyleBackColor = False
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.tbListQuery)
        Me.Panel6.Controls.Add(Me.ListConditionListBox)
        Me.Panel6.Controls.Add(Me.ListRuleButton)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 125)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(567, 100)
        Me.Panel6.TabIndex = 32
        '
        'tbListQuery
        '
        Me.tbListQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbListQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbListQuery.Location = New System.Drawing.Point(124, 4)
        Me.tbListQuery.Multiline = True
        Me.tbListQuery.Name = "tbListQuery"
        Me.tbListQuery.ReadOnly = True
        Me.tbListQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbListQuery.Size = New System.Drawing.Size(418, 94)
        Me.tbListQuery.TabIndex = 28
        '
        'ListConditionListBox
        '
        Me.ListConditionListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListConditionListBox.FormattingEnabled = True
        Me.ListConditionListBox.Location = New System.Drawing.Point(124, 3)
        Me.ListConditionListBox.Name = "ListConditionListBox"
        Me.ListConditionListBox.Size = New System.Drawing.Size(418, 95)
        Me.ListConditionListBox.TabIndex = 0
        '
        'ListRuleButton
        '
        Me.ListRuleButton.BackColor = System.Drawing.Color.SteelBlue
        Me.ListRuleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ListRuleButton.ForeColor = System.Drawing.Color.White
        Me.ListRuleButton.Location = New System.Drawing.Point(11, 3)
        Me.ListRuleButton.Name = "ListRuleButton"
        Me.ListRuleButton.Size = New System.Drawing.Size(107, 95)
        Me.ListRuleButton.TabIndex = 11
        Me.ListRuleButton.Text = "Add"
        Me.ListRuleButton.UseVisualStyleBackColor = False
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.tbSiteQuery)
        Me.Panel7.Controls.Add(Me.WebConditionListBox)
        Me.Panel7.Controls.Add(Me.WebRuleButton)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 25)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(567, 100)
        Me.Panel7.TabIndex = 31
        '
        'tbSiteQuery
        '
        Me.tbSiteQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbSiteQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbSiteQuery.Location = New System.Drawing.Point(124, 4)
        Me.tbSiteQuery.Multiline = True
        Me.tbSiteQuery.Name = "tbSiteQuery"
        Me.tbSiteQuery.ReadOnly = True
        Me.tbSiteQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbSiteQuery.Size = New System.Drawing.Size(418, 94)
        Me.tbSiteQuery.TabIndex = 27
        '
        'WebConditionListBox
        '
        Me.WebConditionListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebConditionListBox.FormattingEnabled = True
        Me.WebConditionListBox.Location = New System.Drawing.Point(124, 3)
        Me.WebConditionListBox.Name = "WebConditionListBox"
        Me.WebConditionListBox.Size = New System.Drawing.Size(418, 95)
        Me.WebConditionListBox.TabIndex = 24
        '
        'WebRuleButton
        '
        Me.WebRuleButton.BackColor = System.Drawing.Color.SteelBlue
        Me.WebRuleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WebRuleButton.ForeColor = System.Drawing.Color.White
        Me.WebRuleButton.Location = New System.Drawing.Point(11, 3)
        Me.WebRuleButton.Name = "WebRuleButton"
        Me.WebRuleButton.Size = New System.Drawing.Size(107, 95)
        Me.WebRuleButton.TabIndex = 26
        Me.WebRuleButton.Text = "Add"
        Me.WebRuleButton.UseVisualStyleBackColor = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btnAdvanced)
        Me.Panel8.Controls.Add(Me.btnBasic)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(567, 25)
        Me.Panel8.TabIndex = 35
        '
        'btnAdvanced
        '
        Me.btnAdvanced.AutoSize = True
        Me.btnAdvanced.Location = New System.Drawing.Point(96, 5)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Size = New System.Drawing.Size(84, 17)
        Me.btnAdvanced.TabIndex = 22
        Me.btnAdvanced.Text = "Advanced "
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'btnBasic
        '
        Me.btnBasic.AutoSize = True
        Me.btnBasic.Checked = True
        Me.btnBasic.Location = New System.Drawing.Point(15, 5)
        Me.btnBasic.Name = "btnBasic"
        Me.btnBasic.Size = New System.Drawing.Size(56, 17)
        Me.btnBasic.TabIndex = 21
        Me.btnBasic.TabStop = True
        Me.btnBasic.Text = "Basic"
        Me.btnBasic.UseVisualStyleBackColor = True
        '
        'FilterDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 500)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Filter"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ItemConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents ItemRuleButton As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents FolderConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents FolderRuleButton As System.Windows.Forms.Button
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents ListConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents ListRuleButton As System.Windows.Forms.Button
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents WebConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents WebRuleButton As System.Windows.Forms.Button
    Friend WithEvents ApplyAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents btnAdvanced As System.Windows.Forms.RadioButton
    Friend WithEvents btnBasic As System.Windows.Forms.RadioButton
    Friend WithEvents tbItemQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbFolderQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbListQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbSiteQuery As System.Windows.Forms.TextBox
End Class
End Namespace
