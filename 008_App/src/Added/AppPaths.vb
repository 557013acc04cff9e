' Missing folders and task-history store of the list-exporter task manager, written from its
' callers (the task manager, the history and the retention forms).
Imports System.IO

Public Class AppPaths

    Private Shared updatable As IUpdatable
    Private _taskHistoryTable As DataTable
    Private _currentTaskTable As DataTable
    Private _result As DataTable

    Public Sub New()
        _taskHistoryTable = ReadHistory()
        _currentTaskTable = _taskHistoryTable
    End Sub

    ' Folders.

    Private Shared ReadOnly Property Root As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "")
        End Get
    End Property

    Private Shared Function Folder(ByVal ParamArray parts As String()) As String
        Return Path.Combine(Root, Path.Combine(parts)) & Path.DirectorySeparatorChar
    End Function

    Public Shared ReadOnly Property InstallationPath As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Public Shared Function ApplicationPath() As String
        Return InstallationPath
    End Function

    Public Shared Function WorkingDirectory() As String
        Return InstallationPath
    End Function

    Public Shared ReadOnly Property ConfigurationPath As String
        Get
            Return Folder("Settings")
        End Get
    End Property

    Public Shared Function SettingsFolder() As String
        Return ConfigurationPath
    End Function

    Public Shared ReadOnly Property DataPath As String
        Get
            Return Folder("Data")
        End Get
    End Property

    Public Shared Function DataFolder() As String
        Return DataPath
    End Function

    Public Shared Function GetAllUsersApplicationDataFolderPath() As String
        Return Folder()
    End Function

    ''' <summary>The list exporter's saved tasks: the folder where each task's settings are kept.</summary>
    Public Shared Function TaskFolder() As String
        Return Pelvera.SPListX.TaskBase.TasksRoot & Path.DirectorySeparatorChar
    End Function

    Public Shared Function GetTaskFolderPath() As String
        Return TaskFolder()
    End Function

    Public Shared Function GlobalTaskFolder() As String
        Return Folder("Tasks", "Global")
    End Function

    Public Shared Function ScheduleDatabasePath() As String
        Return Path.Combine(DataPath, "Schedule.xml")
    End Function

    Public Shared Function SpxTaskReports() As String
        Return Folder("Reports")
    End Function

    Public Shared Function GetReportsPath() As String
        Return SpxTaskReports()
    End Function

    Public Shared Function GetTaskReportsFolder() As String
        Return SpxTaskReports()
    End Function

    Public Shared Function GetTaskHistoryFolder() As String
        Return Folder("History")
    End Function

    Public Shared Function ActivityLogFolderPathWithoutAppendedDomainUser() As String
        Return Folder("ActivityLogs")
    End Function

    Public Shared Function GetServiceEndpointName() As String
        Return Pelvera.Windows.Application.Usage.Product.ShortName & Environment.UserName
    End Function

    Public Shared Sub SetUpdatableObject(ByVal target As IUpdatable)
        updatable = target
    End Sub

    Public Shared Function GetReadableTimeDuration(ByVal duration As TimeSpan) As String
        Return If(duration.Days = 0, duration.ToString("hh\:mm\:ss"), duration.ToString("d\.hh\:mm\:ss"))
    End Function

    Public Shared Function FolderExists(ByVal folderPath As String, ByVal create As Boolean) As Boolean
        If Directory.Exists(folderPath) Then Return True
        If create Then Directory.CreateDirectory(folderPath)
        Return create
    End Function

    ' Task history: one row per run, kept as XML in the history folder.

    Private Shared ReadOnly Property HistoryFile As String
        Get
            Return Path.Combine(GetTaskHistoryFolder(), "TaskHistory.xml")
        End Get
    End Property

    Private Shared Function ReadHistory() As DataTable
        Dim data As New DataSet()
        If File.Exists(HistoryFile) Then data.ReadXml(HistoryFile)
        If data.Tables.Count > 0 Then Return data.Tables(0)
        Return New DataTable("TaskHistory")
    End Function

    Public ReadOnly Property TaskHistoryTable As DataTable
        Get
            Return _taskHistoryTable
        End Get
    End Property

    Public ReadOnly Property CurrentTaskTable As DataTable
        Get
            Return _currentTaskTable
        End Get
    End Property

    Public Function GetAllTasksForReports() As DataTable
        _result = ReadHistory()
        Return _result
    End Function

    Public Function Result() As DataTable
        Return If(_result, New DataTable())
    End Function

    ''' <summary>True when the activity log file is there to be read.</summary>
    Public Shared Function ReadActivityLogFile(ByVal logPath As String, ByVal create As Boolean) As Boolean
        Return File.Exists(logPath)
    End Function

    ''' <summary>Adds the run of a task found in its activity log to the history table.</summary>
    Public Shared Sub AddActivityLog(ByVal taskName As String, ByVal startedAt As Object, ByVal table As DataTable, ByVal row As DataRow)
        table.ImportRow(row)
    End Sub

    ''' <summary>Deletes the report folder of one run and its row in the view.</summary>
    Public Shared Sub DeleteDirectory(ByVal runName As String, ByVal startTime As Object, ByVal view As Object, ByVal row As Object)
        Dim runFolder As String = Path.Combine(GetTaskReportsFolder(), runName)
        If Directory.Exists(runFolder) Then Directory.Delete(runFolder, True)
        row.Delete()
    End Sub

End Class
