' Written: the other half of SiteWizard/SiteConnectionView (Partial; not in the first commit) – the connected site and
' list and the connection that the page's Validate sets and Save hands to its navigator, and the page's message texts
' (placeholders, each its own name; constAlterPassword is the stand-in text that marks "use the stored password").
' The named-pipe address is the one its sibling page ItemUpdateView asks the SSO assistant at.
Namespace SiteWizard
    Partial Public Class SiteConnectionView
        Private SPWeb As Pelvera.SharePoint.Remoting.SPWeb
        Private ConnectedList As Pelvera.SharePoint.Remoting.SPList
        Private siteConnector As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

        Private Const constAlterPassword As String = NameOf(constAlterPassword)
        Private Const Caption As String = NameOf(Caption)
        Private Const IncorrectUrl As String = NameOf(IncorrectUrl)
        Private Const Error_Title_SiteValidation As String = NameOf(Error_Title_SiteValidation)
        Private Const Error_Title_ProfileSelection As String = NameOf(Error_Title_ProfileSelection)
        Private Const Error_Title_CopyList As String = NameOf(Error_Title_CopyList)
        Private Const constLoadingError As String = NameOf(constLoadingError)
        Private Const URLisEmpty As String = NameOf(URLisEmpty)
        Private Const ItemCouldnotFound As String = NameOf(ItemCouldnotFound)
        Private Const InvalidUserContext As String = NameOf(InvalidUserContext)
        Private Const UpdateUserContextType As String = NameOf(UpdateUserContextType)
        Private Const ValidatingForm As String = NameOf(ValidatingForm)
        Private Const ContentTargetingCurrentUser As String = NameOf(ContentTargetingCurrentUser)
        Private Const ContextUserProfile As String = NameOf(ContextUserProfile)
        Private Const Office365User As String = NameOf(Office365User)
        Private Const ContextUserService As String = NameOf(ContextUserService)
        Private Const StartedContextUserService As String = NameOf(StartedContextUserService)
        Private Const Office365UserContextService As String = "net.pipe://localhost/ActivityService"
    End Class
End Namespace
