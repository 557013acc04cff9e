' The base of the task result viewers (missing from the first commit), written from its callers: this part's
' UpdateTaskActivityViewer and 027's TaskActivityViewer derive from it (Pelvera.DMS.Controls), and 039's
' ActivityLogViewerDialog is the host that hands in its progress updater and asks a viewer to initialize, load
' and save its pages; this part's CredentialDialogs.TaskActivityForm is another version of that host (through
' CredentialHelpers.IViewerController).
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.DMS.Controls

    Public Class TaskActivityViewerBase
        Implements CredentialHelpers.IViewerController

        ''' <summary>The source name under which the viewers write to the error log.</summary>
        Protected Shared ReadOnly myAssemblyName As String = GetType(TaskActivityViewerBase).Assembly.GetName().Name

        ''' <summary>The viewer's pages, in the order they are shown.</summary>
        Protected _taskActivityPages As List(Of IActivityPageView)

        ''' <summary>Set by CancelLoad; a page loader stops at its next row when it is set.</summary>
        Protected _cancelLoad As Boolean

        ''' <summary>The host's progress window, through which the pages report while they load.</summary>
        Protected processStatusUpdater As ProcessStatusUpdater

        Public Property TaskName As String
        Public Property TaskType As String

        ''' <summary>The folder of the task's activity logs, ending with a separator: the viewers append file names.</summary>
        Public Property ActivityLogPath As String

        Public Property CanSerialize As Boolean
        Public Property CanOpenLogFolder As Boolean

        ''' <summary>CanSerialize and CanOpenLogFolder as the task activity window asks them.</summary>
        Public Function HasSerializeSupport() As Boolean Implements CredentialHelpers.IViewerController.HasSerializeSupport
            Return CanSerialize
        End Function

        Public Function HasActivityOpenLogFolderSupport() As Boolean Implements CredentialHelpers.IViewerController.HasActivityOpenLogFolderSupport
            Return CanOpenLogFolder
        End Function

        Public Property TaskActivityPages As List(Of IActivityPageView)
            Get
                Return _taskActivityPages
            End Get
            Set(ByVal value As List(Of IActivityPageView))
                _taskActivityPages = value
            End Set
        End Property

        Public Sub SetProcessStatusUpdater(ByVal updater As ProcessStatusUpdater) Implements CredentialHelpers.IViewerController.SetProcessStatusUpdater
            processStatusUpdater = updater
        End Sub

        Public Overridable Sub Initialize(ByVal pageViewName As String)
        End Sub

        Public Overridable Sub Load(ByVal pageViewName As String)
        End Sub

        Public Overridable Sub Serialize(ByVal pageViewName As String, ByVal fileName As String) Implements CredentialHelpers.IViewerController.Serialize
        End Sub

        Public Overridable Function CancelLoad(ByVal pageViewName As String) As Boolean
            _cancelLoad = True
            Return True
        End Function

        Public Sub OpenActivityLogFolder() Implements CredentialHelpers.IViewerController.OpenActivityLogFolder
            Process.Start(ActivityLogPath)
        End Sub

    End Class

End Namespace
