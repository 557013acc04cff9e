' The credential prompt's contract that the collect requests' credential dialog (CollectRequests\CredentialDialog)
' implements, declared nowhere; written from that dialog, in the namespace of part 032's ICredentialDialog that the
' dialog imports: the user or stored profile, the site, the current user's context, the banner, and the prompt shown
' for a product and site.
Namespace Pelvera.SharePoint.Remoting.UI.Utilities

    Public Interface ICredentialDialogAdvanced
        Property UserName() As String
        Property SelectedProfile() As String
        Property Url() As String
        Property UseCurrentUserContext() As Boolean
        WriteOnly Property BannerText() As String
        Sub ShowCredentialPrompt(ByVal productName As String, ByVal productVersion As String, ByVal url As String, ByVal connectionHint As String, Optional ByVal isAnonymousLogin As Boolean = False)
    End Interface

End Namespace
