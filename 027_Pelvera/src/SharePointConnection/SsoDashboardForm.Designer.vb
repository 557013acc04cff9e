Imports TaskWizard

Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SsoDashboardForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SsoDashboardForm))
        Me.TitlePanel = New System.Windows.Forms.Panel
        Me.BannerSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.WebServiceStatusBox = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.URLTextBox = New System.Windows.Forms.TextBox
        Me.URLLabel = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.WebSsoDashboardView = New System.Windows.Forms.DataGridView
        Me.SiteUrlColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.IndicatorColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.SharedCredentialColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.VerifyAllButton = New System.Windows.Forms.Button
        Me.ConnectButton = New System.Windows.Forms.Button
        Me.FooterPanel = New System.Windows.Forms.Panel
        Me.FooterSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TitlePanel.SuspendLayout()
        CType(Me.WebServiceStatusBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.WebSsoDashboardView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FooterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.White
        Me.TitlePanel.Controls.Add(Me.BannerSeperatorGroupBox)
        Me.TitlePanel.Controls.Add(Me.WebServiceStatusBox)
        Me.TitlePanel.Controls.Add(Me.Label1)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = UiText.ddg()
        Me.TitlePanel.Size = New System.Drawing.Size(464, 58)
        Me.TitlePanel.TabIndex = 0
        '
        'BannerSeperatorGroupBox
        '
        Me.BannerSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BannerSeperatorGroupBox.Location = New System.Drawing.Point(0, 55)
        Me.BannerSeperatorGroupBox.Name = UiText.eys()
        Me.BannerSeperatorGroupBox.Size = New System.Drawing.Size(464, 3)
        Me.BannerSeperatorGroupBox.TabIndex = 3
        Me.BannerSeperatorGroupBox.TabStop = False
        '
        'WebServiceStatusBox
        '
        Me.WebServiceStatusBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebServiceStatusBox.Image = Global.My.Resources.Resources.WS_Green
        Me.WebServiceStatusBox.Location = New System.Drawing.Point(412, 11)
        Me.WebServiceStatusBox.Name = UiText.epy()
        Me.WebServiceStatusBox.Size = New System.Drawing.Size(40, 40)
        Me.WebServiceStatusBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.WebServiceStatusBox.TabIndex = 2
        Me.WebServiceStatusBox.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(12, 11)
        Me.Label1.Name = UiText.csd()
        Me.Label1.Size = New System.Drawing.Size(384, 36)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = UiText.ghy()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(371, 7)
        Me.Cancel_Button.Name = UiText.ctt()
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = UiText.dbq()
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(8, 66)
        Me.Label3.Name = UiText.cos()
        Me.Label3.Size = New System.Drawing.Size(444, 43)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = resources.GetString(UiText.ghz())
        '
        'URLTextBox
        '
        Me.URLTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.URLTextBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.URLTextBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.URLTextBox.Location = New System.Drawing.Point(46, 119)
        Me.URLTextBox.Name = UiText.day()
        Me.URLTextBox.Size = New System.Drawing.Size(319, 21)
        Me.URLTextBox.TabIndex = 3
        '
        'URLLabel
        '
        Me.URLLabel.AutoSize = True
        Me.URLLabel.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.URLLabel.Location = New System.Drawing.Point(8, 122)
        Me.URLLabel.Name = UiText.eqa()
        Me.URLLabel.Size = New System.Drawing.Size(35, 13)
        Me.URLLabel.TabIndex = 2
        Me.URLLabel.Text = UiText.eqb()
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.WebSsoDashboardView)
        Me.Panel3.Controls.Add(Me.RemoveButton)
        Me.Panel3.Controls.Add(Me.VerifyAllButton)
        Me.Panel3.Location = New System.Drawing.Point(39, 146)
        Me.Panel3.Name = UiText.ς()
        Me.Panel3.Size = New System.Drawing.Size(413, 186)
        Me.Panel3.TabIndex = 5
        '
        'WebSsoDashboardView
        '
        Me.WebSsoDashboardView.AllowUserToAddRows = False
        Me.WebSsoDashboardView.AllowUserToDeleteRows = False
        Me.WebSsoDashboardView.AllowUserToResizeRows = False
        Me.WebSsoDashboardView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebSsoDashboardView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        Me.WebSsoDashboardView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SiteUrlColumn, Me.IndicatorColumn, Me.SharedCredentialColumn})
        Me.WebSsoDashboardView.Location = New System.Drawing.Point(7, 0)
        Me.WebSsoDashboardView.MultiSelect = False
        Me.WebSsoDashboardView.Name = UiText.gia()
        Me.WebSsoDashboardView.RowHeadersVisible = False
        Me.WebSsoDashboardView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.WebSsoDashboardView.Size = New System.Drawing.Size(400, 154)
        Me.WebSsoDashboardView.TabIndex = 0
        '
        'SiteUrlColumn
        '
        Me.SiteUrlColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SiteUrlColumn.DataPropertyName = UiText.ghv()
        Me.SiteUrlColumn.HeaderText = UiText.gib()
        Me.SiteUrlColumn.Name = UiText.ghp()
        Me.SiteUrlColumn.ReadOnly = True
        Me.SiteUrlColumn.Width = 250
        '
        'IndicatorColumn
        '
        Me.IndicatorColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
        Me.IndicatorColumn.HeaderText = ""
        Me.IndicatorColumn.Image = Global.My.Resources.Resources.CON_Inactive
        Me.IndicatorColumn.Name = UiText.gic()
        Me.IndicatorColumn.Width = 5
        '
        'SharedCredentialColumn
        '
        Me.SharedCredentialColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SharedCredentialColumn.DataPropertyName = UiText.ghw()
        Me.SharedCredentialColumn.HeaderText = UiText.cwf()
        Me.SharedCredentialColumn.Name = UiText.gid()
        Me.SharedCredentialColumn.ReadOnly = True
        Me.SharedCredentialColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SharedCredentialColumn.Width = 63
        '
        'RemoveButton
        '
        Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveButton.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.RemoveButton.Location = New System.Drawing.Point(332, 160)
        Me.RemoveButton.Name = UiText.ctf()
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 2
        Me.RemoveButton.Text = UiText.ctg()
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'VerifyAllButton
        '
        Me.VerifyAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.VerifyAllButton.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.VerifyAllButton.Location = New System.Drawing.Point(7, 160)
        Me.VerifyAllButton.Name = UiText.gie()
        Me.VerifyAllButton.Size = New System.Drawing.Size(75, 23)
        Me.VerifyAllButton.TabIndex = 1
        Me.VerifyAllButton.Text = UiText.gif()
        Me.VerifyAllButton.UseVisualStyleBackColor = True
        '
        'ConnectButton
        '
        Me.ConnectButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConnectButton.Location = New System.Drawing.Point(371, 117)
        Me.ConnectButton.Name = UiText.gig()
        Me.ConnectButton.Size = New System.Drawing.Size(75, 23)
        Me.ConnectButton.TabIndex = 4
        Me.ConnectButton.Text = UiText.gih()
        Me.ConnectButton.UseVisualStyleBackColor = True
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.FooterSeperatorGroupBox)
        Me.FooterPanel.Controls.Add(Me.Cancel_Button)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, 335)
        Me.FooterPanel.Name = UiText.gii()
        Me.FooterPanel.Size = New System.Drawing.Size(464, 38)
        Me.FooterPanel.TabIndex = 6
        '
        'FooterSeperatorGroupBox
        '
        Me.FooterSeperatorGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.FooterSeperatorGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.FooterSeperatorGroupBox.Name = UiText.gij()
        Me.FooterSeperatorGroupBox.Size = New System.Drawing.Size(464, 3)
        Me.FooterSeperatorGroupBox.TabIndex = 7
        Me.FooterSeperatorGroupBox.TabStop = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn1.DataPropertyName = UiText.ghv()
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = UiText.gib()
        Me.DataGridViewTextBoxColumn1.Name = UiText.cua()
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 250
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn2.DataPropertyName = UiText.ghw()
        Me.DataGridViewTextBoxColumn2.HeaderText = UiText.cwf()
        Me.DataGridViewTextBoxColumn2.Name = UiText.cuc()
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'SsoDashboardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(464, 373)
        Me.Controls.Add(Me.FooterPanel)
        Me.Controls.Add(Me.ConnectButton)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.URLTextBox)
        Me.Controls.Add(Me.URLLabel)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = UiText.ggh()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = UiText.gik()
        Me.TitlePanel.ResumeLayout(False)
        CType(Me.WebServiceStatusBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.WebSsoDashboardView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FooterPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents WebServiceStatusBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents URLTextBox As System.Windows.Forms.TextBox
    Private WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents VerifyAllButton As System.Windows.Forms.Button
    Friend WithEvents WebSsoDashboardView As System.Windows.Forms.DataGridView
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Private WithEvents BannerSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Private WithEvents FooterSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SiteUrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IndicatorColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents SharedCredentialColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
