' The webs that the task wizard's navigators hold, which no file declares: written from their callers (the navigators
' and pages read the address and the request manager that reaches the web, with its credentials).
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

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>The webs of the task, which the pages read from their navigator.</summary>
    Partial Public Interface ITaskContext
        ReadOnly Property SourceWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor
        ReadOnly Property DestinationWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor
    End Interface

End Namespace

Namespace Pelvera.XPlica.UIManagement.Wizards.Navigators

    Partial Public Class DefaultTaskNavigator
        Private ReadOnly Property TaskSourceWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor Implements ITaskContext.SourceWeb
            Get
                Return SourceWeb
            End Get
        End Property
        Private ReadOnly Property TaskDestinationWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor Implements ITaskContext.DestinationWeb
            Get
                Return DestinationWeb
            End Get
        End Property
    End Class

    Partial Public Class BatchTaskNavigator
        Private ReadOnly Property TaskSourceWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor Implements ITaskContext.SourceWeb
            Get
                Return SourceWeb
            End Get
        End Property
        Private ReadOnly Property TaskDestinationWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor Implements ITaskContext.DestinationWeb
            Get
                Return DestinationWeb
            End Get
        End Property
    End Class

    Partial Public Class BulkTaskNavigator
        Private ReadOnly Property TaskSourceWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor Implements ITaskContext.SourceWeb
            Get
                Return SourceWeb
            End Get
        End Property
        Private ReadOnly Property TaskDestinationWeb() As Pelvera.SharePoint.Remoting.IServiceAccessor Implements ITaskContext.DestinationWeb
            Get
                Return DestinationWeb
            End Get
        End Property
    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement.Wizards.Views

    Partial Class ItemOptionsView
        ' The task's webs, which the page takes from its navigator when it loads.
        Private _sourceWeb As Pelvera.SharePoint.Remoting.IServiceAccessor
        Private _destinationWeb As Pelvera.SharePoint.Remoting.IServiceAccessor
    End Class

End Namespace
