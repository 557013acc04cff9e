' The credential prompt's view (ICredentialsView), declared nowhere in the first commit: written from the members that
' its implementers bind to it (MetadataViewer.CredentialsForm; ActivityLogExport.CredentialsControl names a part of
' them). Both name it unqualified from namespaces of their own, so it stands in the global namespace.
Imports Pelvera.SharePoint.Remoting.RequestManagement

Public Interface ICredentialsView
    Property UserName() As String
    Property SelectedUser() As String
    Property SiteUrl() As String
    Property UseCurrentUserContext() As Boolean
    WriteOnly Property BannerText() As String
    Sub ConfigurePrompt(ByVal objectName As String, ByVal objectPath As String, ByVal objectType As String, ByVal errorMessage As String, ByVal allowUseCurrentUserContext As Boolean)
    Property AuthenticationMode() As SPAuthenticationMode
    Property StoreCurrentUserCredential() As Boolean
    Property CredentialChanged() As Boolean
End Interface
