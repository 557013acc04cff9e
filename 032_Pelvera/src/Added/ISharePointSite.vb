' The webs that 039's task wizard (its navigators, pages and task wizard manager) holds, which no file declares: written
' from their callers (the address and the request manager that reaches the web, with its credentials). The web that the
' default wizard connects to is the SPWeb itself, which ItemsExportView and SelectItemsDialog read back as such.
Namespace Pelvera.SharePoint.Remoting

    ''' <summary>A web that the bulk and batch wizards reach.</summary>
    Public Interface IServiceAccessor
        ReadOnly Property Url() As String
        ReadOnly Property RequestManager() As RequestManagement.HttpRequestManager
    End Interface

    ''' <summary>A SharePoint web that the default wizard connected to.</summary>
    Public Interface ISharePointSite
        Inherits IServiceAccessor
    End Interface

    Partial Public Class SPWeb
        Implements ISharePointSite

        Private ReadOnly Property AccessorUrl() As String Implements IServiceAccessor.Url
            Get
                Return Url
            End Get
        End Property

        Private ReadOnly Property AccessorRequestManager() As RequestManagement.HttpRequestManager Implements IServiceAccessor.RequestManager
            Get
                Return RequestManager
            End Get
        End Property
    End Class

End Namespace
