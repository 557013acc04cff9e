' The credential prompt's view (ICredentialsView), declared nowhere in the first commit: written from the members that
' its implementer binds to it (MetadataViewer.CredentialsForm, which names it unqualified from a namespace of its own, so
' it stands in the global namespace). It extends the smaller view of another version's credentials control
' (ActivityLogExport.ICredentialsView, which ActivityLogExport.CredentialsControl implements).
Imports Pelvera.SharePoint.Remoting.RequestManagement

Public Interface ICredentialsView
    Inherits ActivityLogExport.ICredentialsView
    Property SelectedUser() As String
    Property SiteUrl() As String
    WriteOnly Property BannerText() As String
    Sub ConfigurePrompt(ByVal objectName As String, ByVal objectPath As String, ByVal objectType As String, ByVal errorMessage As String, ByVal allowUseCurrentUserContext As Boolean)
    Property AuthenticationMode() As SPAuthenticationMode
End Interface
