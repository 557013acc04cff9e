' The task context's connected webs and list, which its navigators (Wizards/Navigators DefaultTaskNavigator,
' BatchTaskNavigator) implement and the quick-update pages (QuickUpdateViews/UrlSelectionView) read.
Namespace Pelvera.Dockit.AllList.UIManagement

    Partial Public Interface ITaskContext
        Property SourceWeb As DocKitWeb
        Property DestinationWeb As DocKitWeb
        Property ConnectedList As DocKitList
    End Interface
End Namespace
