' The activity-log contracts of the importer's other version (AppEnvironmentHost.*), missing from the first commit,
' written from their callers: ActivityExport.ActivityLogItem implements the entry, SharePointConnection.ActivityLogDialog
' shows it with a viewer, and the viewers derive from FormBase. Where part 020 holds the same contract under its own
' name (ITaskHistory, ITaskActivityController, ITaskActivityViewer), these inherit it. The dialog's page type,
' WizardFramework.GridContainer, is in 020 (Added/WizardFramework.GridContainer.cs).
Imports Pelvera.Windows.Application.UI

Namespace AppEnvironmentHost

    ''' <summary>One run of a task as the activity log lists it.</summary>
    Public Interface IActivityLogRecord
        Inherits Pelvera.DocKIT.ITaskHistory
        ReadOnly Property IsManagementTaskType() As Boolean
    End Interface

    ''' <summary>Moves between the runs of the log.</summary>
    Public Interface IActivityLogNavigator
        Inherits IActivityLogRecord
        Function CanMoveNext() As Boolean
        Function CanMovePrevious() As Boolean
        Function DoNext() As Boolean
        Function DoPrevious() As Boolean
    End Interface

    ''' <summary>The entry that the activity-log dialog shows and moves through.</summary>
    Public Interface IActivityLogController
        Inherits IActivityLogNavigator, Pelvera.DocKIT.ITaskActivityController
        Sub SetFlagAsRead()
        ReadOnly Property UnreadItemCount() As Integer
    End Interface

    ''' <summary>Opens the activity-log dialog for an entry and a viewer.</summary>
    Public Interface IActivityLogEntry
        Sub LoadActivityLogViewerDialog(ByVal controller As IActivityLogController, ByVal viewer As IActivityLogViewer)
    End Interface

    ''' <summary>Fills the pages of the activity-log dialog.</summary>
    Public Interface IActivityLogViewer
        Inherits Pelvera.DocKIT.ITaskActivityViewer
    End Interface

    ''' <summary>
    ''' The base of the activity-log viewers: the pages, the progress window that they report to while they load,
    ''' and the save and log-folder commands of the dialog.
    ''' </summary>
    Public Class FormBase
        Implements IActivityLogViewer

        Protected processStatusUpdater As ProcessStatusUpdater
        Private _taskActivityPages As New List(Of Pelvera.DocKIT.Controls.IActivityPageView)

        Public Property TaskName() As String Implements Pelvera.DocKIT.ITaskActivityViewer.TaskName
        Public Property TaskType() As String Implements Pelvera.DocKIT.ITaskActivityViewer.TaskType

        ''' <summary>The folder of the task's activity logs, ending with a separator.</summary>
        Public Property ActivityLogPath() As String Implements Pelvera.DocKIT.ITaskActivityViewer.ActivityLogPath

        Public Property TaskActivityPages() As List(Of Pelvera.DocKIT.Controls.IActivityPageView) Implements Pelvera.DocKIT.ITaskActivityViewer.TaskActivityPages
            Get
                Return _taskActivityPages
            End Get
            Set(ByVal value As List(Of Pelvera.DocKIT.Controls.IActivityPageView))
                _taskActivityPages = value
            End Set
        End Property

        Public Sub Subscribe(ByVal updater As ProcessStatusUpdater)
            processStatusUpdater = updater
        End Sub

        Public Overridable Sub Initialize(ByVal pageViewName As String) Implements Pelvera.DocKIT.ITaskActivityViewer.Initialize
        End Sub

        Public Overridable Sub Load(ByVal pageViewName As String) Implements Pelvera.DocKIT.ITaskActivityViewer.Load
        End Sub

        Public Overridable Function CancelLoad(ByVal pageViewName As String) As Boolean Implements Pelvera.DocKIT.ITaskActivityViewer.CancelLoad
            Return True
        End Function

        Public Overridable Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        End Sub

        Public Overridable Function CanSaveAs() As Boolean
            Return False
        End Function

        Public Overridable Function CanBrowseLogFolder() As Boolean
            Return Not String.IsNullOrEmpty(ActivityLogPath) AndAlso IO.Directory.Exists(ActivityLogPath)
        End Function

        Public Sub BrowseLogFolder()
            Process.Start(ActivityLogPath)
        End Sub

    End Class

    Partial Public NotInheritable Class CredentialLookup
        Private Sub New()
        End Sub

        ''' <summary>The folder of the program, where the dialogs return the working directory after a file dialog.</summary>
        Public Shared Function DirectoryPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function
    End Class

End Namespace

Namespace SharePointConnection
    ''' <summary>Names of the processes that the dialogs of this folder start on their progress updater and handle themselves.</summary>
    Public Module Constants
        Public Const LoadActivityProcess As String = "LoadActivityProcess"
        Public Const SaveAsHTMLActivityProcess As String = "SaveAsHTMLActivityProcess"
    End Module

    Partial Public Class ActivityLogDialog
        ' The entry, its viewer and the viewer as FormBase, as the constructor sets them.
        Private ActivityManager As AppEnvironmentHost.IActivityLogController
        Private ActivityViewManager As AppEnvironmentHost.IActivityLogViewer
        Private ActivityViewBase As AppEnvironmentHost.FormBase
    End Class
End Namespace
