Namespace MappingWizard
Partial Class MappingWizardForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents SPDomainControllerToolStripItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinationUsersListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel41 As System.Windows.Forms.Panel
    Friend WithEvents UserGridView As System.Windows.Forms.DataGridView
    Friend SourceUsers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend DestinationUsers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel48 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnRemoveAlluser As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnDeleteuser As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel42 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PermissionTab As System.Windows.Forms.TabPage
    Friend WithEvents PermissionMappingpanel As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel36 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer8 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel38 As System.Windows.Forms.Panel
    Friend WithEvents pnlLoadPermission As System.Windows.Forms.Panel
    Friend WithEvents lnkLoadSourcePermissionsFromnetwork As System.Windows.Forms.LinkLabel
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Panel56 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip7 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton3 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents sourcePermissionFromNetwork As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourcePermissionListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel46 As System.Windows.Forms.Panel
    Friend WithEvents pnlLoadTargetPermission As System.Windows.Forms.Panel
    Friend WithEvents lnkLoadPermissionsFromSP As System.Windows.Forms.LinkLabel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Panel57 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip8 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton4 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TargetPermissionsFromSP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinationPermissionListView As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel45 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer11 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtSourcePermission As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ButtonLoadMappedPermission As System.Windows.Forms.Button
    Friend WithEvents btnMappermissions As System.Windows.Forms.Button
    Friend WithEvents txtDestinationPermission As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Panel35 As System.Windows.Forms.Panel
    Friend WithEvents Panel47 As System.Windows.Forms.Panel
    Friend WithEvents permissionsGridview As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel43 As System.Windows.Forms.Panel
    Friend WithEvents chkMapDependents As System.Windows.Forms.CheckBox
    Friend WithEvents Panel50 As System.Windows.Forms.Panel
    Friend WithEvents ToolStrip6 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnDeleteAllPermission As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnDeletePermission As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel49 As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
End Namespace
