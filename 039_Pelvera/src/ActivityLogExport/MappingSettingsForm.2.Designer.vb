Namespace ActivityLogExport
Partial Class MappingSettingsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ServerPanel As System.Windows.Forms.Panel
    Friend WithEvents UserMappingGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SiteComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ListComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SourceColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TargetColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValueColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SettingsTab As System.Windows.Forms.TabPage
    Friend WithEvents AccountPanel As System.Windows.Forms.Panel
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LoginColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescriptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusLabel2 As System.Windows.Forms.Label
    Friend WithEvents LoginBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents BrowserPanel As System.Windows.Forms.Panel
    Friend WithEvents MappingPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents ListPanel As System.Windows.Forms.Panel
    Friend WithEvents FooterPanel2 As System.Windows.Forms.Panel
    Friend WithEvents SummaryPanel As System.Windows.Forms.Panel
    Friend WithEvents ProgressPanel As System.Windows.Forms.Panel
    Friend WithEvents LogPanel As System.Windows.Forms.Panel
    Friend WithEvents SiteListGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ConnectButton As System.Windows.Forms.Button
    Friend WithEvents UrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CredentialsPanel As System.Windows.Forms.Panel
    Friend WithEvents TopPanel2 As System.Windows.Forms.Panel
    Friend WithEvents NavigationPanel As System.Windows.Forms.Panel
    Friend WithEvents MainToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents SaveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RunButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ServerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SiteColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ReportPanel As System.Windows.Forms.Panel
    Friend WithEvents SourceListView As System.Windows.Forms.ListView
    Friend WithEvents ListHostPanel As System.Windows.Forms.Panel
    Friend WithEvents TargetListView As System.Windows.Forms.ListView
    Friend WithEvents StatusStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents NameHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SizeHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents HelpLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ModeComboBox As System.Windows.Forms.ComboBox
End Class
End Namespace
