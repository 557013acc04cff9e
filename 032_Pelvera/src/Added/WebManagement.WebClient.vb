' The connected web under the name the list updater's wizard manager (022's Wizards/TaskWizardManager.Web) gives it:
' 032's SPWeb implements it, so the web a wizard connected to is handed back as is.
Namespace Pelvera.SharePoint.Remoting.WebManagement

    Public Interface WebClient
    End Interface
End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb
        Implements WebManagement.WebClient
    End Class
End Namespace
