Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConditionPageView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Me.WebConditionListBox = New System.Windows.Forms.ListBox()
        Me.WebRuleButton = New System.Windows.Forms.Button()
        Me.ListConditionListBox = New System.Windows.Forms.ListBox()
        Me.ListRuleButton = New System.Windows.Forms.Button()
        Me.FolderRuleButton = New System.Windows.Forms.Button()
        Me.FolderConditionListBox = New System.Windows.Forms.ListBox()
        Me.ItemRuleButton = New System.Windows.Forms.Button()
        Me.ItemConditionListBox = New System.Windows.Forms.ListBox()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tbSiteQuery = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tbListQuery = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.tbFolderQuery = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.tbItemQuery = New System.Windows.Forms.TextBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.btnAdvanced = New System.Windows.Forms.RadioButton()
        Me.btnBasic = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebConditionListBox
        '
        Me.WebConditionListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.WebConditionListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WebConditionListBox.FormattingEnabled = True
        Me.WebConditionListBox.Location = New System.Drawing.Point(124, 3)
        Me.WebConditionListBox.Name = ba.brl()
        Me.WebConditionListBox.Size = New System.Drawing.Size(595, 106)
        Me.WebConditionListBox.TabIndex = 24
        '
        'WebRuleButton
        '
        Me.WebRuleButton.Location = New System.Drawing.Point(3, 3)
        Me.WebRuleButton.Name = ba.brm()
        Me.WebRuleButton.Size = New System.Drawing.Size(106, 106)
        Me.WebRuleButton.TabIndex = 26
        Me.WebRuleButton.Text = ba.brn()
        Me.WebRuleButton.UseVisualStyleBackColor = True
        '
        'ListConditionListBox
        '
        Me.ListConditionListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListConditionListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListConditionListBox.FormattingEnabled = True
        Me.ListConditionListBox.Location = New System.Drawing.Point(124, 3)
        Me.ListConditionListBox.Name = ba.bro()
        Me.ListConditionListBox.Size = New System.Drawing.Size(595, 106)
        Me.ListConditionListBox.TabIndex = 0
        '
        'ListRuleButton
        '
        Me.ListRuleButton.Location = New System.Drawing.Point(3, 1)
        Me.ListRuleButton.Name = ba.brp()
        Me.ListRuleButton.Size = New System.Drawing.Size(106, 106)
        Me.ListRuleButton.TabIndex = 11
        Me.ListRuleButton.Text = ba.brq()
        Me.ListRuleButton.UseVisualStyleBackColor = True
        '
        'FolderRuleButton
        '
        Me.FolderRuleButton.Location = New System.Drawing.Point(3, 2)
        Me.FolderRuleButton.Name = ba.brr()
        Me.FolderRuleButton.Size = New System.Drawing.Size(106, 106)
        Me.FolderRuleButton.TabIndex = 2
        Me.FolderRuleButton.Text = ba.brs()
        Me.FolderRuleButton.UseVisualStyleBackColor = True
        '
        'FolderConditionListBox
        '
        Me.FolderConditionListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.FolderConditionListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FolderConditionListBox.FormattingEnabled = True
        Me.FolderConditionListBox.Location = New System.Drawing.Point(124, 1)
        Me.FolderConditionListBox.Name = ba.brt()
        Me.FolderConditionListBox.Size = New System.Drawing.Size(595, 106)
        Me.FolderConditionListBox.TabIndex = 1
        '
        'ItemRuleButton
        '
        Me.ItemRuleButton.Location = New System.Drawing.Point(3, 2)
        Me.ItemRuleButton.Name = ba.bru()
        Me.ItemRuleButton.Size = New System.Drawing.Size(106, 106)
        Me.ItemRuleButton.TabIndex = 2
        Me.ItemRuleButton.Text = ba.brv()
        Me.ItemRuleButton.UseVisualStyleBackColor = True
        '
        'ItemConditionListBox
        '
        Me.ItemConditionListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ItemConditionListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ItemConditionListBox.FormattingEnabled = True
        Me.ItemConditionListBox.Location = New System.Drawing.Point(124, 0)
        Me.ItemConditionListBox.Name = ba.brw()
        Me.ItemConditionListBox.Size = New System.Drawing.Size(595, 106)
        Me.ItemConditionListBox.TabIndex = 1
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.AdvancedFilterImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.RadioButton1)
        Me.TabPage1.Controls.Add(Me.ListBox1)
        Me.TabPage1.Controls.Add(Me.RadioButton2)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.ImageIndex = 2
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = ba.brx()
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(586, 258)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = ba.bry()
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 226)
        Me.Label4.Name = ba.abx()
        Me.Label4.Size = New System.Drawing.Size(462, 23)
        Me.Label4.TabIndex = 24
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 24)
        Me.RadioButton1.Name = ba.brz()
        Me.RadioButton1.Size = New System.Drawing.Size(163, 17)
        Me.RadioButton1.TabIndex = 23
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = ba.bsa()
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(6, 60)
        Me.ListBox1.Name = ba.bsb()
        Me.ListBox1.Size = New System.Drawing.Size(574, 160)
        Me.ListBox1.TabIndex = 0
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(179, 24)
        Me.RadioButton2.Name = ba.bsc()
        Me.RadioButton2.Size = New System.Drawing.Size(129, 17)
        Me.RadioButton2.TabIndex = 22
        Me.RadioButton2.Text = ba.bsd()
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(505, 226)
        Me.Button1.Name = ba.bse()
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = ba.bsf()
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(3, 3)
        Me.Label5.Name = ba.anx()
        Me.Label5.Size = New System.Drawing.Size(546, 27)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = ba.bsg()
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.RadioButton3)
        Me.TabPage2.Controls.Add(Me.RadioButton4)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.ListBox2)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.ImageIndex = 1
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = ba.bsh()
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(552, 274)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = ba.bsi()
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 226)
        Me.Label6.Name = ba.awf()
        Me.Label6.Size = New System.Drawing.Size(462, 24)
        Me.Label6.TabIndex = 5
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(179, 24)
        Me.RadioButton3.Name = ba.bsj()
        Me.RadioButton3.Size = New System.Drawing.Size(129, 17)
        Me.RadioButton3.TabIndex = 4
        Me.RadioButton3.Text = ba.bsd()
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Location = New System.Drawing.Point(6, 24)
        Me.RadioButton4.Name = ba.bsk()
        Me.RadioButton4.Size = New System.Drawing.Size(163, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = ba.bsl()
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(474, 226)
        Me.Button2.Name = ba.bsm()
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = ba.bsn()
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ListBox2
        '
        Me.ListBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(6, 60)
        Me.ListBox2.Name = ba.ebz()
        Me.ListBox2.Size = New System.Drawing.Size(543, 160)
        Me.ListBox2.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 3)
        Me.Label7.Name = ba.bhj()
        Me.Label7.Size = New System.Drawing.Size(425, 23)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = ba.bso()
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.RadioButton5)
        Me.TabPage3.Controls.Add(Me.RadioButton6)
        Me.TabPage3.Controls.Add(Me.Button3)
        Me.TabPage3.Controls.Add(Me.ListBox3)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.ImageIndex = 0
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = ba.bsp()
        Me.TabPage3.Size = New System.Drawing.Size(552, 274)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = ba.bsq()
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 226)
        Me.Label8.Name = ba.awh()
        Me.Label8.Size = New System.Drawing.Size(465, 26)
        Me.Label8.TabIndex = 5
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(179, 24)
        Me.RadioButton5.Name = ba.bsr()
        Me.RadioButton5.Size = New System.Drawing.Size(129, 17)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Text = ba.bss()
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Checked = True
        Me.RadioButton6.Location = New System.Drawing.Point(6, 24)
        Me.RadioButton6.Name = ba.bst()
        Me.RadioButton6.Size = New System.Drawing.Size(163, 17)
        Me.RadioButton6.TabIndex = 3
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Text = ba.bsa()
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(474, 226)
        Me.Button3.Name = ba.bsu()
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = ba.bsv()
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ListBox3
        '
        Me.ListBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.Location = New System.Drawing.Point(6, 60)
        Me.ListBox3.Name = ba.bsw()
        Me.ListBox3.Size = New System.Drawing.Size(543, 160)
        Me.ListBox3.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(3, 3)
        Me.Label9.Name = ba.awn()
        Me.Label9.Size = New System.Drawing.Size(329, 23)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = ba.bsx()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tbSiteQuery)
        Me.Panel1.Controls.Add(Me.WebConditionListBox)
        Me.Panel1.Controls.Add(Me.WebRuleButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = ba.Ь()
        Me.Panel1.Size = New System.Drawing.Size(746, 113)
        Me.Panel1.TabIndex = 27
        '
        'tbSiteQuery
        '
        Me.tbSiteQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbSiteQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbSiteQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbSiteQuery.Location = New System.Drawing.Point(122, 3)
        Me.tbSiteQuery.Multiline = True
        Me.tbSiteQuery.Name = ba.bsy()
        Me.tbSiteQuery.ReadOnly = True
        Me.tbSiteQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbSiteQuery.Size = New System.Drawing.Size(621, 106)
        Me.tbSiteQuery.TabIndex = 28
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tbListQuery)
        Me.Panel2.Controls.Add(Me.ListConditionListBox)
        Me.Panel2.Controls.Add(Me.ListRuleButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 138)
        Me.Panel2.Name = ba.ot()
        Me.Panel2.Size = New System.Drawing.Size(746, 113)
        Me.Panel2.TabIndex = 28
        '
        'tbListQuery
        '
        Me.tbListQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbListQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbListQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbListQuery.Location = New System.Drawing.Point(122, 2)
        Me.tbListQuery.Multiline = True
        Me.tbListQuery.Name = ba.bsz()
        Me.tbListQuery.ReadOnly = True
        Me.tbListQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbListQuery.Size = New System.Drawing.Size(621, 106)
        Me.tbListQuery.TabIndex = 29
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.tbFolderQuery)
        Me.Panel3.Controls.Add(Me.FolderConditionListBox)
        Me.Panel3.Controls.Add(Me.FolderRuleButton)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 251)
        Me.Panel3.Name = ba.ebm()
        Me.Panel3.Size = New System.Drawing.Size(746, 113)
        Me.Panel3.TabIndex = 29
        '
        'tbFolderQuery
        '
        Me.tbFolderQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbFolderQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbFolderQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbFolderQuery.Location = New System.Drawing.Point(122, 3)
        Me.tbFolderQuery.Multiline = True
        Me.tbFolderQuery.Name = ba.bta()
        Me.tbFolderQuery.ReadOnly = True
        Me.tbFolderQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbFolderQuery.Size = New System.Drawing.Size(621, 106)
        Me.tbFolderQuery.TabIndex = 30
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.tbItemQuery)
        Me.Panel4.Controls.Add(Me.ItemConditionListBox)
        Me.Panel4.Controls.Add(Me.ItemRuleButton)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 364)
        Me.Panel4.Name = ba.qy()
        Me.Panel4.Size = New System.Drawing.Size(746, 113)
        Me.Panel4.TabIndex = 30
        '
        'tbItemQuery
        '
        Me.tbItemQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbItemQuery.BackColor = System.Drawing.SystemColors.Window
        Me.tbItemQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbItemQuery.Location = New System.Drawing.Point(122, 0)
        Me.tbItemQuery.Multiline = True
        Me.tbItemQuery.Name = ba.btb()
        Me.tbItemQuery.ReadOnly = True
        Me.tbItemQuery.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbItemQuery.Size = New System.Drawing.Size(621, 106)
        Me.tbItemQuery.TabIndex = 31
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btnAdvanced)
        Me.Panel8.Controls.Add(Me.btnBasic)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = ba.btc()
        Me.Panel8.Size = New System.Drawing.Size(746, 25)
        Me.Panel8.TabIndex = 36
        '
        'btnAdvanced
        '
        Me.btnAdvanced.AutoSize = True
        Me.btnAdvanced.Location = New System.Drawing.Point(96, 5)
        Me.btnAdvanced.Name = ba.btd()
        Me.btnAdvanced.Size = New System.Drawing.Size(84, 17)
        Me.btnAdvanced.TabIndex = 22
        Me.btnAdvanced.Text = ba.bte()
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'btnBasic
        '
        Me.btnBasic.AutoSize = True
        Me.btnBasic.Checked = True
        Me.btnBasic.Location = New System.Drawing.Point(15, 5)
        Me.btnBasic.Name = ba.btf()
        Me.btnBasic.Size = New System.Drawing.Size(56, 17)
        Me.btnBasic.TabIndex = 21
        Me.btnBasic.TabStop = True
        Me.btnBasic.Text = ba.btg()
        Me.btnBasic.UseVisualStyleBackColor = True
        '
        'ConditionPageView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel8)
        Me.Description = ba.bth()
        Me.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = ba.bti()
        Me.Size = New System.Drawing.Size(746, 480)
        Me.Title = ba.btj()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents ListRuleButton As System.Windows.Forms.Button
    Friend WithEvents FolderRuleButton As System.Windows.Forms.Button
    Friend WithEvents FolderConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents ItemRuleButton As System.Windows.Forms.Button
    Friend WithEvents ItemConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents WebConditionListBox As System.Windows.Forms.ListBox
    Friend WithEvents WebRuleButton As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents tbSiteQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbListQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbFolderQuery As System.Windows.Forms.TextBox
    Friend WithEvents tbItemQuery As System.Windows.Forms.TextBox
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents btnAdvanced As System.Windows.Forms.RadioButton
    Friend WithEvents btnBasic As System.Windows.Forms.RadioButton
End Class
End Namespace
