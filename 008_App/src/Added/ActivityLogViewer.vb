' The viewer of a run's activity log that 008's windows hand to the per-run activity dialog (015's
' ItemImport.TaskActivityForm, over 012's App.Core.IActivityLogViewer and 015's ItemImport.IProcessStatusHost). The
' list exporter's own viewer (015's ActivityReports.ActivityLogReport, its report pages over the run's database) is
' out of the build, so this one has no pages: the dialog shows the run and opens its log folder.
Imports System.IO

''' <summary>An activity log file.</summary>
Public Class ActivityLogFile
    Implements IActivityLogViewer, ItemImport.IProcessStatusHost

    Public Sub New(ByVal logPath As String)
        Me.ActivityLogPath = logPath
    End Sub

    Public Property TaskName As String Implements IActivityLogViewer.TaskName
    Public Property TaskType As String Implements IActivityLogViewer.TaskType
    Public Property ActivityLogPath As String Implements IActivityLogViewer.ActivityLogPath
    Public Property TaskActivityPages As New List(Of Global.App.Grid.IPageView) Implements IActivityLogViewer.TaskActivityPages
    Public Property ActivityDialog As Form Implements IActivityLogViewer.ActivityDialog

    Public Sub Initialize(ByVal pageViewName As String) Implements IActivityLogViewer.Initialize
    End Sub

    Public Sub Load(ByVal pageViewName As String) Implements IActivityLogViewer.Load
    End Sub

    Public Function CancelLoad(ByVal pageViewName As String) As Boolean Implements IActivityLogViewer.CancelLoad
        Return False
    End Function

    Public Sub [AddHandler](ByVal reporter As ItemImport.TaskActivityForm.ProcessStatusReporter) Implements ItemImport.IProcessStatusHost.AddHandler
    End Sub

    ''' <summary>No page to save.</summary>
    Public Function IsExportEnabled() As Boolean Implements ItemImport.IProcessStatusHost.IsExportEnabled
        Return False
    End Function

    Public Sub Serialize(ByVal pageViewName As String, ByVal folderPath As String, ByVal selectedTasks As Dictionary(Of String, Boolean)) Implements ItemImport.IProcessStatusHost.Serialize
    End Sub

    ''' <summary>The folder of the run's log: the path itself, or the folder that holds the log file.</summary>
    Private ReadOnly Property LogFolder As String
        Get
            Return If(Directory.Exists(ActivityLogPath), ActivityLogPath, Path.GetDirectoryName(ActivityLogPath))
        End Get
    End Property

    Public Function PromptForActivityLogFolderDisplay() As Boolean Implements ItemImport.IProcessStatusHost.PromptForActivityLogFolderDisplay
        Return Not String.IsNullOrEmpty(ActivityLogPath) AndAlso Directory.Exists(LogFolder)
    End Function

    Public Sub OpenLogFolder() Implements ItemImport.IProcessStatusHost.OpenLogFolder
        Process.Start(LogFolder)
    End Sub
End Class
