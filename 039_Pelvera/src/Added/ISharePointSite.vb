' The task's webs as the task wizard's pages read them from their navigator (the web contracts: 032's Added/ISharePointSite.vb).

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
