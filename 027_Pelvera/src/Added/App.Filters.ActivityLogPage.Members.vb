' What the other version's activity-log page (App/Filters/ActivityLogPage, the last page that the TaskWizard2
' navigators add: it prepares the task's activity-log and e-mail settings and tests them with a run) calls and no
' file holds, written from the page's calls:
' - DocKITTasksettings (project alias) = ImportModel.ContentSource, the navigator's task; ImportModel.ImportWizard =
'   the navigator holding the task (ITaskSettingsOwner inherits it); the page's Wizard = the navigator that added it
'   (INavigatorPage), its Controller = the wizard's session (TaskConfigurator, the navigator's WizardBaseObject);
' - the task's activity-log and e-mail settings: no part holds them, so they are kept with the task in its own table
'   of the task's settings file (ActivityLogPath, ActivityLogLevel, LogLevel, DoProcessFiles, ActionOnSourceDocument,
'   UserMailAddress), with the log settings (SetLogLevel/Initialize) and the e-mail settings (AssignAction/Initialize)
'   that the page prepares from them; ApplicationPath = the program's folder;
' - CredentialLookup.GetDirectoryPath = the root of the runs' activity folders; the page's busy mark Status;
' - TaskProgressForm's outcome (Result, ActivityLogFile, ActivityLogFormat, StartTime, EndTime, OutputPath,
'   ResultMessage) = the run's fields; ActivityExport.ActivityLogViewerArgs = the activity-log viewer
'   (MappingWizard.ActivityLogExporter) of a name and kind;
' - Pelvera.DocKIT.UIManagement.Resources Caption/Messages/Resources: hidden strings, placeholders (their own names).
Imports System.Data

Namespace ImportModel

    ''' <summary>The navigator holding the task, as the activity-log page reads it.</summary>
    Public Interface ImportWizard
        Inherits ITaskSettingsReceiver
    End Interface

    Partial Public Interface ITaskSettingsOwner
        Inherits ImportWizard
    End Interface

    Partial Public Class ContentSource

        Private Const ActivityLogSettingsTableName As String = "ActivityLogSettings"
        Private _activityLogSettings As DataTable
        Private _logSettings As TaskLogSettings
        Private _emailSettings As TaskEmailSettings

        ''' <summary>The task's tables, with its activity-log and e-mail settings (saved and read with the task).</summary>
        Public Overrides Sub GenerateStructure()
            MyBase.GenerateStructure()
            _activityLogSettings = New DataTable(ActivityLogSettingsTableName)
            For Each column As String In New String() {"ActivityLogPath", "ActivityLogLevel", "LogLevel", "ActionOnSourceDocument", "UserMailAddress"}
                _activityLogSettings.Columns.Add(New DataColumn(column, GetType(String), "", MappingType.Attribute))
            Next
            _activityLogSettings.Columns.Add(New DataColumn("DoProcessFiles", GetType(Boolean), "", MappingType.Attribute))
            Dataset.Tables.Add(_activityLogSettings)
        End Sub

        Private Function GetActivityLogSetting(ByVal column As String) As Object
            If _activityLogSettings.Rows.Count = 0 Then Return Nothing
            Dim value As Object = _activityLogSettings.Rows(0)(column)
            If value Is DBNull.Value Then Return Nothing
            Return value
        End Function

        Private Sub SetActivityLogSetting(ByVal column As String, ByVal value As Object)
            If _activityLogSettings.Rows.Count = 0 Then _activityLogSettings.Rows.Add(_activityLogSettings.NewRow())
            _activityLogSettings.Rows(0)(column) = If(value, DBNull.Value)
        End Sub

        ''' <summary>The folder of the task's activity logs.</summary>
        Public Property ActivityLogPath As String
            Get
                Return CStr(If(GetActivityLogSetting("ActivityLogPath"), String.Empty))
            End Get
            Set(ByVal value As String)
                SetActivityLogSetting("ActivityLogPath", value)
            End Set
        End Property

        ''' <summary>What the activity log of a run keeps.</summary>
        Public Property ActivityLogLevel As String
            Get
                Return CStr(If(GetActivityLogSetting("ActivityLogLevel"), String.Empty))
            End Get
            Set(ByVal value As String)
                SetActivityLogSetting("ActivityLogLevel", value)
            End Set
        End Property

        ''' <summary>The level of the error log that a run writes.</summary>
        Public Property LogLevel As String
            Get
                Return CStr(If(GetActivityLogSetting("LogLevel"), String.Empty))
            End Get
            Set(ByVal value As String)
                SetActivityLogSetting("LogLevel", value)
            End Set
        End Property

        ''' <summary>Whether the run processes the source documents (the e-mail settings then say what it does with them).</summary>
        Public Property DoProcessFiles As Boolean
            Get
                Return CBool(If(GetActivityLogSetting("DoProcessFiles"), False))
            End Get
            Set(ByVal value As Boolean)
                SetActivityLogSetting("DoProcessFiles", value)
            End Set
        End Property

        ''' <summary>What the run does with a source document once it is processed.</summary>
        Public Property ActionOnSourceDocument As String
            Get
                Return CStr(If(GetActivityLogSetting("ActionOnSourceDocument"), String.Empty))
            End Get
            Set(ByVal value As String)
                SetActivityLogSetting("ActionOnSourceDocument", value)
            End Set
        End Property

        ''' <summary>The address the run's notifications go to.</summary>
        Public Property UserMailAddress As String
            Get
                Return CStr(If(GetActivityLogSetting("UserMailAddress"), String.Empty))
            End Get
            Set(ByVal value As String)
                SetActivityLogSetting("UserMailAddress", value)
            End Set
        End Property

        ''' <summary>The folder of the program that runs the task.</summary>
        Public ReadOnly Property ApplicationPath As String
            Get
                Return AppEnvironmentHost.CredentialLookup.GetApplicationPath()
            End Get
        End Property

        Public ReadOnly Property Logsettings As TaskLogSettings
            Get
                If _logSettings Is Nothing Then _logSettings = New TaskLogSettings(Me)
                Return _logSettings
            End Get
        End Property

        Public ReadOnly Property Emailsettings As TaskEmailSettings
            Get
                If _emailSettings Is Nothing Then _emailSettings = New TaskEmailSettings(Me)
                Return _emailSettings
            End Get
        End Property

    End Class

    ''' <summary>The error log of the task's runs: its level, and the folder it is written to once initialized.</summary>
    Public Class TaskLogSettings
        Private ReadOnly _task As ContentSource

        Public Sub New(ByVal task As ContentSource)
            _task = task
        End Sub

        Public ReadOnly Property Level As String
        Public ReadOnly Property LogFolder As String

        Public Sub SetLogLevel(ByVal level As String)
            _Level = level
        End Sub

        ''' <summary>Takes the task's activity-log folder as the folder of the log.</summary>
        Public Sub Initialize()
            _LogFolder = _task.ActivityLogPath
        End Sub
    End Class

    ''' <summary>The e-mail notification of the task's runs: the action on the source documents it reports, and its recipient once initialized.</summary>
    Public Class TaskEmailSettings
        Private ReadOnly _task As ContentSource

        Public Sub New(ByVal task As ContentSource)
            _task = task
        End Sub

        Public ReadOnly Property Action As String
        Public ReadOnly Property Recipient As String

        Public Sub AssignAction(ByVal action As String)
            _Action = action
        End Sub

        ''' <summary>Takes the task's mail address as the recipient.</summary>
        Public Sub Initialize()
            _Recipient = _task.UserMailAddress
        End Sub
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>The folder of the runs' activity logs.</summary>
        Public Shared Function GetDirectoryPath() As String
            Return GetActivityRoot()
        End Function
    End Class

End Namespace

Namespace App.Filters

    Friend Module NavigatorSession
        ''' <summary>The wizard's session that opened the navigator (TaskConfigurator).</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function Controller(ByVal navigator As AppEnvironmentHost.IWizardPageNavigator) As TaskWizard.TaskConfigurator
            Return TryCast(navigator.WizardBaseObject, TaskWizard.TaskConfigurator)
        End Function
    End Module

    Partial Class ActivityLogPage
        Implements AppEnvironmentHost.INavigatorPage

        Public Property Wizard As AppEnvironmentHost.IWizardPageNavigator Implements AppEnvironmentHost.INavigatorPage.TaskItem

        ''' <summary>Marks the page busy (wait cursor) from its check until its values are written back.</summary>
        Private Sub Status(ByVal busy As Boolean)
            UseWaitCursor = busy
        End Sub
    End Class

End Namespace

Namespace ActivityExport

    ''' <summary>The activity-log viewer of a log's name and kind, as the activity-log page opens it.</summary>
    Public Class ActivityLogViewerArgs
        Inherits MappingWizard.ActivityLogExporter

        Public Sub New(ByVal activityLogName As String, ByVal activityLogKind As String)
            MyBase.New(activityLogName, activityLogKind)
        End Sub
    End Class

End Namespace

Namespace SharePointConnection

    Partial Public Class TaskProgressForm
        ''' <summary>The outcome of the run.</summary>
        Public ReadOnly Property Result As Pelvera.DocKIT.RunTaskResult
            Get
                Return m_checkSumresult
            End Get
        End Property

        ''' <summary>The name the run's activity log is kept under (the name StartTask was given).</summary>
        Public ReadOnly Property ActivityLogFile As String
            Get
                Return m_taskName
            End Get
        End Property

        ''' <summary>The kind of the run's activity log (the kind StartTask was given).</summary>
        Public ReadOnly Property ActivityLogFormat As String
            Get
                Return m_operationType
            End Get
        End Property

        Public ReadOnly Property StartTime As DateTime
            Get
                Return m_prepExecuteStartTime
            End Get
        End Property

        ''' <summary>The time of the run's last status, its end once the run is over.</summary>
        Public ReadOnly Property EndTime As DateTime
            Get
                Return m_checkSumExecuteStartTime
            End Get
        End Property

        ''' <summary>The run's activity folder.</summary>
        Public ReadOnly Property OutputPath As String
            Get
                Return m_checkSumFolder
            End Get
        End Property

        Public ReadOnly Property ResultMessage As String
            Get
                Return m_errorMessage
            End Get
        End Property
    End Class

End Namespace

Namespace Pelvera.DocKIT.UIManagement.Resources

    ' Hidden strings of the page (placeholders: their own names).
    Public NotInheritable Class Caption
        Public Shared Function ACTIVITYLOGDIALOGCAPTIONS() As String
            Return NameOf(ACTIVITYLOGDIALOGCAPTIONS)
        End Function
    End Class

    Public NotInheritable Class Messages
        Public Shared Function ACTIVITYLOG() As String
            Return NameOf(ACTIVITYLOG)
        End Function

        Public Shared Function EMAILTEST_RESULT() As String
            Return NameOf(EMAILTEST_RESULT)
        End Function

        Public Shared Function EMAILTEST_RESULT_STATISTICS() As String
            Return NameOf(EMAILTEST_RESULT_STATISTICS)
        End Function

        Public Shared Function EMAILTEST_RESULT_STATISTICS_DURATION() As String
            Return NameOf(EMAILTEST_RESULT_STATISTICS_DURATION)
        End Function
    End Class

End Namespace

Namespace App.Filters.Resources

    ''' <summary>The page's Resources.X (found first in the page's own namespace): its hidden log-level name, a placeholder.</summary>
    Friend Module ActivityLogPageResources
        Public Function LOG_LEVEL_ERROR_LOGS() As String
            Return NameOf(LOG_LEVEL_ERROR_LOGS)
        End Function
    End Module

End Namespace
