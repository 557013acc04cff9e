' The task activity viewer's contracts and base (job: a task's activity log in TaskActivityViewer, shown by
' Dialogs/ActivityLogViewerDialog), which no file holds, written from their callers:
'  - Pelvera.XPlica.ITask/ITaskHistory/ITaskHistoryManager/ITaskActivityController/ITaskActivityViewer: the task, its run
'    and the navigation over its runs, as part 012's App.Core activity-log contracts (ITaskInfo, IActivityLogEntry,
'    IActivityLogNavigator) with the members this part adds (the destination account, the parent node, opening the
'    viewer dialog); the viewer's pages are the page views below.
'  - Pelvera.XPlica.Controls: the page views under the names the viewer creates them by, part 035's App.Views pages
'    (AdvancedActivityPageView, FilterableActivityPageView, BrowserActivityPageView) with their page, banner and filter
'    contracts, and the page's control (View) and content control (ContentView: the grid or the browser).
'  - Pelvera.XPlica.UIManagement.TaskActivityViewerBase: what the viewers derive from (the task, its log folder, the pages,
'    the host's progress updater, load and cancel).
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica

    Public Interface ITask
        Inherits App.Core.ITaskInfo
    End Interface

    Public Interface ITaskHistory
        Inherits ITask, App.Core.IActivityLogEntry
        ReadOnly Property DestinationDomainUserName() As String
        Property ParentNode() As String
        Sub LoadActivityLogViewerDialog(ByVal controller As ITaskActivityController, ByVal viewer As ITaskActivityViewer)
    End Interface

    Public Interface ITaskHistoryManager
        Function CanMoveNext() As Boolean
        Function CanMovePrevious() As Boolean
        Function DoNext() As Boolean
        Function DoPrevious() As Boolean
        Sub SetFlagAsRead()
        ReadOnly Property UnreadItemCount() As Integer
    End Interface

    ''' <summary>The run whose log the viewer dialog shows, with the navigation to the task's other runs.</summary>
    Public Interface ITaskActivityController
        Inherits ITaskHistory, ITaskHistoryManager
    End Interface

    ''' <summary>The log pages of a task, which the viewer dialog initializes and loads by page name.</summary>
    Public Interface ITaskActivityViewer
        Property TaskName() As String
        Property TaskType() As String
        Property ActivityLogPath() As String
        Property TaskActivityPages() As List(Of Controls.IActivityPageView)
        Sub Initialize(ByVal pageViewName As String)
        Sub Load(ByVal pageViewName As String)
        Function CancelLoad(ByVal pageViewName As String) As Boolean
    End Interface

End Namespace

Namespace Pelvera.XPlica.Controls

    Public Interface IActivityPageView
        Inherits App.Views.IPageView
        ReadOnly Property View() As Object
        ReadOnly Property ContentView() As Object
    End Interface

    Public Interface IAdvancedActivityPageView
        Inherits IActivityPageView, App.Views.IBannerPage
    End Interface

    Public Interface IFilterableActivityPageView
        Inherits IAdvancedActivityPageView, App.Views.IAdvancedPageView
    End Interface

    Public Class AdvancedActivityPageView
        Inherits App.Views.AdvancedActivityPageView
        Implements IAdvancedActivityPageView

        Public Sub New(ByVal pageViewName As String)
            MyBase.New(pageViewName)
        End Sub

        Public ReadOnly Property View() As Object Implements IActivityPageView.View
            Get
                Return PageView
            End Get
        End Property

        Public ReadOnly Property ContentView() As Object Implements IActivityPageView.ContentView
            Get
                Return Grid
            End Get
        End Property
    End Class

    Public Class FilterableActivityPageView
        Inherits App.Views.FilterableActivityPageView
        Implements IFilterableActivityPageView

        Public Sub New(ByVal pageViewName As String)
            MyBase.New(pageViewName)
        End Sub

        Public ReadOnly Property View() As Object Implements IActivityPageView.View
            Get
                Return Page
            End Get
        End Property

        Public ReadOnly Property ContentView() As Object Implements IActivityPageView.ContentView
            Get
                Return Grid
            End Get
        End Property
    End Class

    Public Class ActivityPageBrowserView
        Inherits App.Views.BrowserActivityPageView
        Implements IAdvancedActivityPageView

        Public Sub New(ByVal pageViewName As String)
            MyBase.New(pageViewName)
        End Sub

        Public ReadOnly Property View() As Object Implements IActivityPageView.View
            Get
                Return Page
            End Get
        End Property

        Public ReadOnly Property ContentView() As Object Implements IActivityPageView.ContentView
            Get
                Return Content
            End Get
        End Property
    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement

    Public Class TaskActivityViewerBase
        Implements ITaskActivityViewer

        ''' <summary>The viewer's pages, in the order they are shown.</summary>
        Protected _taskActivityPages As List(Of Controls.IActivityPageView)

        ''' <summary>Set by CancelLoad; a page loader stops at its next row when it is set.</summary>
        Protected _cancelLoad As Boolean

        ''' <summary>The host's progress window, through which the pages report while they load.</summary>
        Protected processStatusUpdater As ProcessStatusUpdater

        Public Property TaskName() As String Implements ITaskActivityViewer.TaskName
        Public Property TaskType() As String Implements ITaskActivityViewer.TaskType

        ''' <summary>The folder of the task's activity logs, ending with a separator: the viewers append file names.</summary>
        Public Property ActivityLogPath() As String Implements ITaskActivityViewer.ActivityLogPath

        Public Property CanSerialize() As Boolean
        Public Property CanOpenLogFolder() As Boolean

        Public Property TaskActivityPages() As List(Of Controls.IActivityPageView) Implements ITaskActivityViewer.TaskActivityPages
            Get
                Return _taskActivityPages
            End Get
            Set(ByVal value As List(Of Controls.IActivityPageView))
                _taskActivityPages = value
            End Set
        End Property

        Public Sub SetProcessStatusUpdater(ByVal updater As ProcessStatusUpdater)
            processStatusUpdater = updater
        End Sub

        Public Overridable Sub Initialize(ByVal pageViewName As String) Implements ITaskActivityViewer.Initialize
        End Sub

        Public Overridable Sub Load(ByVal pageViewName As String) Implements ITaskActivityViewer.Load
        End Sub

        Public Overridable Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        End Sub

        Public Overridable Function CancelLoad(ByVal pageViewName As String) As Boolean Implements ITaskActivityViewer.CancelLoad
            _cancelLoad = True
            Return True
        End Function

        Public Sub OpenActivityLogFolder()
            Process.Start(ActivityLogPath)
        End Sub

    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>
    ''' The engine's library settings schema (018's Schema.LibrarySettings) under the name the activity viewers read it by,
    ''' with the filter prefixes and column names of its content type and library column tables that they select with.
    ''' The schema keeps one name per column, so a column's internal name is its name.
    ''' </summary>
    Public Class LibrarySettings
        Inherits Pelvera.XPlica.Exporting.Schema.LibrarySettings

        Public Shadows NotInheritable Class ContentType
            Public Const COLUMN_LIBRARYNAME As String = "Library_ID = "
            Public Const COLUMN_NAME As String = "Name"
        End Class

        Public Shadows NotInheritable Class LibraryColumn
            Public Const COLUMN_LIBRARYNAME As String = "Library_ID = "
            Public Const COLUMN_COLUMNNAME As String = "Name"
            Public Const COLUMN_INTERNALCOLUMNNAME As String = "Name"
        End Class
    End Class

End Namespace
