' Builds the form's designer controls, then attaches each control event to its handler method, so
' all user interaction on the form flows through the handlers wired here.
Namespace MappingWizard
Partial Class MappingWizardForm

    Public Sub New()
        InitializeComponent()
        ' Handlers are attached only after InitializeComponent, because the controls do not exist
        ' before it runs.
        AddHandler EditButton.Click, AddressOf EditMappingClick
        AddHandler ResetAllButton.Click, AddressOf ReloadMappingData
        AddHandler DeleteButton.Click, AddressOf RunPrimaryAction
        AddHandler btnLoadSourceDomain.Click, AddressOf OnLoadDomainsClick
        AddHandler SourceDomainListview.ItemSelectionChanged, AddressOf OnItemSelectionChanged
        AddHandler SourceDomainListview.ItemChecked, AddressOf OnItemChecked
        AddHandler DestinationDomainListView.SelectedIndexChanged, AddressOf OnDestinationDomainSelected
        AddHandler btnMapDomain.Click, AddressOf OnAddDomainMappingClick
        ' CellEndEdit fires once per committed cell edit, not on each keystroke.
        AddHandler DomainGridView.CellEndEdit, AddressOf OnDomainGridCellValueChanged
        AddHandler btnDeleteAllDomain.Click, AddressOf OnClearDomainsClick
        AddHandler btnDeleteDomain.Click, AddressOf OnRemoveDomainClick
        ' Both help links share one handler, which receives the clicked link as its sender.
        AddHandler lnksourceDomain.LinkClicked, AddressOf OnHelpLinkClicked
        AddHandler lnkDestinationDomain.LinkClicked, AddressOf OnHelpLinkClicked
        ' Navigating is raised before the browser loads a page, so the handler can still cancel
        ' it.
        AddHandler MappingBrowser.Navigating, AddressOf HandleBrowserNavigation
        AddHandler btnCustomProperties.Click, AddressOf ImportCustomProperties
        ' TextChanged fires on every change to the text box, including text set from code.
        AddHandler RtxtCustomProperties.TextChanged, AddressOf ApplyColumnSettings
        AddHandler LoadFromButton.Click, AddressOf EditPrimaryGrid
        AddHandler btnMapUsers.Click, AddressOf OnAddUserMappingClick
        ' Source users can be loaded from two links and two menu items, each wired to its own
        ' handler.
        AddHandler lnkUserFromDC.LinkClicked, AddressOf OnLoadSourceUsersLinkClickedFromPanel
        AddHandler lnkuserFromNetwork.LinkClicked, AddressOf OnLoadSourceUsersLinkClicked
        AddHandler NetworkToolStripMenuItem.Click, AddressOf OnLoadSourceUsersButtonClick
        AddHandler DomainControllerToolStripMenuItem.Click, AddressOf OnLoadSourceUsersClick
        AddHandler SourceUsersListView.SelectedIndexChanged, AddressOf OnSourceUserSelected
        ' Destination users likewise have two links and one menu item, each with a separate
        ' handler.
        AddHandler lnkSPusersFromDC.LinkClicked, AddressOf OnLoadDestinationUsersLinkClicked
        AddHandler lnkSPusersFromsite.LinkClicked, AddressOf OnLoadTargetUsersLinkClicked
        AddHandler SPsitetoolstripitem.Click, AddressOf OnLoadTargetUsersClick
    End Sub

End Class
End Namespace
