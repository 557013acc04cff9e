' The webs that the task wizard's navigators and the task wizard manager hold, which no file declares: written from
' their callers (the navigators and pages read the address and the request manager that reaches the web, with its
' credentials).
Namespace Pelvera.SharePoint.Remoting

    ''' <summary>A web that the bulk and batch wizards reach.</summary>
    Public Interface IServiceAccessor
        ReadOnly Property Url() As String
        ReadOnly Property RequestManager() As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager
    End Interface

    ''' <summary>A SharePoint web that the default wizard connected to.</summary>
    Public Interface ISharePointSite
        Inherits IServiceAccessor
    End Interface

End Namespace
