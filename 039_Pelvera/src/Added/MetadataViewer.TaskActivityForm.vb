' What the task run's activity viewer (MetadataViewer.TaskActivityForm, opened by ExportWizard.TaskRunView's "View Task
' Log") calls and no file holds, written from that form and the log tables that derive from its viewer base
' (ActivityLogExport.ActivityLogReport*):
'  - the form's fields: the run (AppHost.IActivityLogController), its pages (AppHost.IActivityLogViewer) and the same
'    viewer as the save/open-folder handler (AppHost.ExportTaskBase); its class constants (placeholders: each its own
'    name) and the two flags it hands the progress reporter to tell a page's load from its save;
'  - GridControls.ActivityPage: a page of the viewer (part 012's App.Grid.IPageView: name, description, loaded flag,
'    view and content view), which the form puts on a tab each;
'  - AppHost.ExportTaskBase: the viewers' base (the task, its log folder, the pages, the host's progress reporter,
'    load, cancel, save and the log folder), as the migrator's built TaskActivityViewerBase; Partial, so the log tables'
'    own needs join it;
'  - AccountSettingsStore.ApplicationStartUpPath: the program's folder, where the save dialog starts;
'  - the progress reporter's calls: SetCurrentView runs the page's step on the status dialog (the form's StatusChanged
'    handler gets the flag and the page back), SetPageUpdatingFlag, and the cancel request's answer (SetStatus).
Imports WizardViews

Namespace MetadataViewer

    Partial Public Class TaskActivityForm

        ''' <summary>The run whose values the form shows, and the navigation over the task's runs.</summary>
        Private ActivityLogFetcher As AppHost.IActivityLogController
        ''' <summary>The run's log pages.</summary>
        Private TaskActivityLogger As AppHost.IActivityLogViewer
        ''' <summary>The same viewer: saves a page, opens the log folder.</summary>
        Private CachedActivityFileHandler As AppHost.ExportTaskBase

        Private Const TASK_TYPE_MANAGEMENT As String = NameOf(TASK_TYPE_MANAGEMENT)
        Private Const PAGEVIEW_NAME_COMPLIANCE As String = NameOf(PAGEVIEW_NAME_COMPLIANCE)
        Private Const PAGEVIEW_NAME_COMPLIANCE_FOR_INTERNAL_AUDIT As String = NameOf(PAGEVIEW_NAME_COMPLIANCE_FOR_INTERNAL_AUDIT)
        Private Const PAGEVIEW_NAME_LOGON_INFORMATION As String = NameOf(PAGEVIEW_NAME_LOGON_INFORMATION)
        Private Const PAGEVIEW_NAME_DISTRIBUTION_SHARE_DETAIL As String = NameOf(PAGEVIEW_NAME_DISTRIBUTION_SHARE_DETAIL)
        Private Const PAGEVIEW_NAME_MIGRATION_SHARE_DETAIL As String = NameOf(PAGEVIEW_NAME_MIGRATION_SHARE_DETAIL)
        Private Const PAGEVIEW_NAME_MAIL_BOX_OUT_OFF_OFFICE_DETAILS As String = NameOf(PAGEVIEW_NAME_MAIL_BOX_OUT_OFF_OFFICE_DETAILS)
        Private Const PAGEVIEW_NAME_HOMEBASE_LOCATION As String = NameOf(PAGEVIEW_NAME_HOMEBASE_LOCATION)
        Private Const PAGEVIEW_NAME_REPLICATE_COPY_SPACE_LIMIT As String = NameOf(PAGEVIEW_NAME_REPLICATE_COPY_SPACE_LIMIT)
        Private Const PAGEVIEW_NAME_REPLICATE_COPY_ACTIVE_SYNC_DEVICE As String = NameOf(PAGEVIEW_NAME_REPLICATE_COPY_ACTIVE_SYNC_DEVICE)

        ''' <summary>The step that loads a page.</summary>
        Private Shared Function RaiseExtractionStatusEventFlag() As String
            Return NameOf(RaiseExtractionStatusEventFlag)
        End Function

        ''' <summary>The step that saves a page to the chosen file.</summary>
        Private Shared Function RaiseImportExportToFileViewEventFlag() As String
            Return NameOf(RaiseImportExportToFileViewEventFlag)
        End Function

    End Class

End Namespace

Namespace GridControls

    ''' <summary>A page of a task's activity viewer (012's page view).</summary>
    Public Interface ActivityPage
        Inherits App.Grid.IPageView
    End Interface

End Namespace

Namespace AppHost

    ''' <summary>The base of a task's activity log tables: the task, its log folder, its pages, the host's reporter.</summary>
    Partial Public Class ExportTaskBase
        Implements IActivityLogViewer

        ''' <summary>The pages, in the order they are shown.</summary>
        Protected m_pageViews As List(Of GridControls.ActivityPage)

        ''' <summary>Set by CancelLoad; a page loader stops at its next row when it is set.</summary>
        Protected m_cancelLoad As Boolean

        ''' <summary>The host's progress reporter, through which the pages report while they load.</summary>
        Protected m_progressReporter As ProgressReporter

        Public Property TaskName() As String Implements IActivityLogViewer.TaskName
        Public Property TaskType() As String Implements IActivityLogViewer.TaskType

        ''' <summary>The folder of the run's activity logs.</summary>
        Public Property ActivityLogPath() As String Implements IActivityLogViewer.ActivityLogPath

        Public Property TaskActivityPages() As List(Of GridControls.ActivityPage)
            Get
                Return m_pageViews
            End Get
            Set(ByVal value As List(Of GridControls.ActivityPage))
                m_pageViews = value
            End Set
        End Property

        ''' <summary>The pages as 012's viewer hands them on (each page is one of 012's page views).</summary>
        Private Property PageViews() As List(Of App.Grid.IPageView) Implements IActivityLogViewer.TaskActivityPages
            Get
                Return If(m_pageViews Is Nothing, Nothing, m_pageViews.Cast(Of App.Grid.IPageView)().ToList())
            End Get
            Set(ByVal value As List(Of App.Grid.IPageView))
                m_pageViews = If(value Is Nothing, Nothing, value.Cast(Of GridControls.ActivityPage)().ToList())
            End Set
        End Property

        ''' <summary>The activity viewer that shows the pages.</summary>
        Public Property ActivityDialog() As Form Implements IActivityLogViewer.ActivityDialog

        Public Sub SetUpdator(ByVal reporter As ProgressReporter)
            m_progressReporter = reporter
        End Sub

        Public Overridable Sub Initialize(ByVal pageViewName As String) Implements IActivityLogViewer.Initialize
            m_cancelLoad = False
        End Sub

        Public Overridable Sub Load(ByVal pageViewName As String) Implements IActivityLogViewer.Load
        End Sub

        Public Overridable Function CancelLoad(ByVal pageViewName As String) As Boolean Implements IActivityLogViewer.CancelLoad
            m_cancelLoad = True
            Return True
        End Function

        Public Overridable Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        End Sub

        ''' <summary>Whether a page can be saved to a file (the Save button).</summary>
        Public Overridable Function IsExportAllowed() As Boolean
            Return True
        End Function

        ''' <summary>Whether the run's log folder can be opened (the Open log folder button).</summary>
        Public Overridable Function IsImportAllowed() As Boolean
            Return Not String.IsNullOrEmpty(ActivityLogPath)
        End Function

        Public Sub OpenContainingFolder()
            Process.Start(ActivityLogPath)
        End Sub

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>The program's folder (the save dialog starts there).</summary>
        Public Shared Function ApplicationStartUpPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class ProgressReporter

        ''' <summary>True while a page's step runs.</summary>
        Public ReadOnly Property IsPageUpdating() As Boolean

        Public Sub SetPageUpdatingFlag(ByVal updating As Boolean)
            _IsPageUpdating = updating
        End Sub

        ''' <summary>Runs a page's step on the status dialog: StatusChanged gets the step's flag and the page.</summary>
        Public Sub SetCurrentView(ByVal sender As Object, ByVal eventFlag As String, ByVal page As Object)
            _IsPageUpdating = True
            Run(sender, eventFlag, page)
        End Sub

    End Class

    Partial Public Class StatusEventArgs

        Public Function GetEventFlag() As String
            Return Key
        End Function

        Public ReadOnly Property TaskActivityPage() As Object
            Get
                Return Argument
            End Get
        End Property

    End Class

    Partial Public Class ProcessCancelEventArgs

        ''' <summary>Whether the page's load took the cancel request.</summary>
        Public ReadOnly Property Status() As Boolean

        Public Sub SetStatus(ByVal accepted As Boolean)
            _Status = accepted
        End Sub

    End Class

End Namespace
