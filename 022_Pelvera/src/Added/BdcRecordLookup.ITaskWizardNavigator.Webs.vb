' The navigator's site, destination and list that the other version's wizard pages (SiteWizard/SiteConnectionView,
' ItemUpdateView) set and read through ITaskWizardNavigator; both DocKitTaskNavigation navigators hold them.
Namespace BdcRecordLookup
    Partial Public Interface ITaskWizardNavigator
        Property SourceWeb() As Pelvera.SharePoint.Remoting.SPWeb
        Property DestinationWeb() As Pelvera.SharePoint.Remoting.SPWeb
        Property ConnectedList() As Pelvera.SharePoint.Remoting.SPList
    End Interface
End Namespace
