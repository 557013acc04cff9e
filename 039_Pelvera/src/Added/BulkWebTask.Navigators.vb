' The navigator base's site fields under the names App\ExportTasks\WebCopyAndBulkTaskViews.vb's navigators (WebCopyTaskView,
' BulkWebTaskView) read and set them by, declared in no file: the sites the connection pages hand to the navigator
' (ExportViewBase's SourceLocation/DestinationLocation, which ExportTaskView's SourceWeb/DestinationWeb use).
Namespace WizardViews

Partial Public Class ExportViewBase

    Protected Property SourceSiteConnection() As SiteConnection
        Get
            Return SourceLocation
        End Get
        Set(ByVal value As SiteConnection)
            SourceLocation = value
        End Set
    End Property

    Protected Property DestinationSiteConnection() As SiteConnection
        Get
            Return DestinationLocation
        End Get
        Set(ByVal value As SiteConnection)
            DestinationLocation = value
        End Set
    End Property

    Protected Property TargetSiteConnection() As SiteConnection
        Get
            Return DestinationLocation
        End Get
        Set(ByVal value As SiteConnection)
            DestinationLocation = value
        End Set
    End Property

End Class

End Namespace
