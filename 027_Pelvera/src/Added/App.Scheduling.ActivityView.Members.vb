' What the other-version check page (App/Scheduling/ActivityView: the last page of the TaskNavigation wizards – check the
' task's settings with a check run, see the run's status and open its activity) calls and no file holds:
' - its check window RunTaskDialog = the built check window of ReImportFilter (TaskValidationToolDialog, i.e.
'   SharePointConnection.TaskProgressForm): PrepareValidation = InitializeTaskValidator, the run's name, type, start,
'   end, result (Result), result text (RTB1) and check folder (_reportPath);
' - the activity of the run: ActivityLogEntry = ActivityExport.ActivityLogItem, ActivityLogDialog =
'   SharePointConnection.ActivityLogDialog, IActivityViewHost/ITaskController/IActivityViewer = their AppEnvironmentHost
'   contracts, TaskKey = 020's TaskHistoryBase (the task's history) – project aliases;
' - ITaskSettings: TaskName; LastRunTime = 010's ValidationLastRun (the last check run); the task's log folder = its
'   history folder (020's HistoryPath, else 016's TaskHistoryFolderPath = AppPaths.GetLogFolderPath); the convert and
'   update tasks' template mappings (TemplateMapping, ItemTemplateMapping, SME_is_TFM, DestinationSite, UpdateInfo,
'   RelatedSite, ItemTemplateSite, IsEncrypted) as an import task has them: none;
' - FileUtil.GetStatusText (the result's name), FileUtilities.IsFileNameNotEmpty, the page's resource texts
'   (placeholders) and IWizardDialogViewNavigator (= App2.ITaskSettingsHost, project alias).
Namespace App.Scheduling

    Friend NotInheritable Class FileUtil
        Private Sub New()
        End Sub

        Public Shared Function GetStatusText(ByVal result As Object) As String
            Return result.ToString()
        End Function
    End Class

End Namespace

Namespace FileSystemUtilities

    Partial Public NotInheritable Class FileUtilities
        Public Shared Function IsFileNameNotEmpty(ByVal fileName As String) As Boolean
            Return Not String.IsNullOrEmpty(fileName)
        End Function
    End Class

End Namespace

Namespace ActivityDialogs

    ''' <summary>The check run of a task's settings (the built check window).</summary>
    Friend Class RunTaskDialog
        Inherits Pelvera.Dockit.UIManagement.TaskValidationToolDialog

        Public Sub New(ByVal settings As App2.TaskSettings2)
            MyBase.New(settings)
        End Sub

        Public Function PrepareValidation(ByVal taskName As String, ByVal taskType As String) As Boolean
            Return InitializeTaskValidator(taskName, taskType)
        End Function

        Public ReadOnly Property Result As Object
            Get
                Return m_checkSumresult
            End Get
        End Property

        Public ReadOnly Property _taskName As String
            Get
                Return TaskName
            End Get
        End Property

        Public ReadOnly Property _taskType As String
            Get
                Return TaskType
            End Get
        End Property

        Public ReadOnly Property _startTime As DateTime
            Get
                Return StartTime
            End Get
        End Property

        Public ReadOnly Property _endTime As DateTime
            Get
                Return EndTime
            End Get
        End Property

        Public ReadOnly Property RTB1 As String
            Get
                Return TaskRunningRemarks
            End Get
        End Property

        Public ReadOnly Property _reportPath As String
            Get
                Return HistoryPath
            End Get
        End Property
    End Class

End Namespace

Namespace App2

    Partial Public Class TaskSettings2
        Implements Contracts.IActivityTaskSettings

        Private ReadOnly _noOutput As New ConvertOutput()

        Public ReadOnly Property ImportTaskName As String Implements Contracts.IActivityTaskSettings.TaskName
            Get
                Return TaskName
            End Get
        End Property

        Public ReadOnly Property LastRunTime As String Implements Contracts.IActivityTaskSettings.LastRunTime
            Get
                Return ValidationLastRun
            End Get
        End Property

        Public Sub SetLastRunTime(ByVal value As String) Implements Contracts.IActivityTaskSettings.SetLastRunTime
            ValidationLastRun = value
        End Sub

        Public ReadOnly Property TaskLogFolderPath As String Implements Contracts.IActivityTaskSettings.TaskLogFolderPath
            Get
                Return If(String.IsNullOrEmpty(HistoryPath), Pelvera.DMS.TaskManager.TaskHistoryFolderPath, HistoryPath)
            End Get
        End Property

        Public Sub SetLogFolderPath(ByVal value As String) Implements Contracts.IActivityTaskSettings.SetLogFolderPath
            HistoryPath = value
        End Sub

        Public ReadOnly Property TemplateMapping As String Implements Contracts.IActivityTaskSettings.TemplateMapping
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ItemTemplateMapping As String Implements Contracts.IActivityTaskSettings.ItemTemplateMapping
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property SME_is_TFM As Boolean Implements Contracts.IActivityTaskSettings.SME_is_TFM
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsEncrypted As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property DestinationSite As ConvertOutput
            Get
                Return _noOutput
            End Get
        End Property

        Public ReadOnly Property UpdateInfo As ConvertOutput
            Get
                Return _noOutput
            End Get
        End Property

        Public ReadOnly Property RelatedSite As TemplateSite
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property ItemTemplateSite As TemplateSite
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>The items the results viewer pages through are the task's items to import.</summary>
        Public Sub SetItemsToImportMode(ByVal value As Boolean)
            ItemsToImport.PagewiseReader = If(value, Me, Nothing)
        End Sub

        ''' <summary>Lets go of the reader the task's items were paged through, before the viewer is handed its own.</summary>
        Public Sub CleanDocumentInstances()
            ItemsToImport.PagewiseReader = Nothing
        End Sub
    End Class

    ''' <summary>The output file of a convert or update task (an import task writes none).</summary>
    Public Class ConvertOutput
        Public ReadOnly Property OutputFileName As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property OutputSheetName As String
            Get
                Return String.Empty
            End Get
        End Property
    End Class

    ''' <summary>A convert task's template site (an import task has none).</summary>
    Public MustInherit Class TemplateSite
        Public MustOverride Sub OpenMappingFile(ByVal path As String)
        Public MustOverride Sub RefreshConnection()
    End Class

End Namespace

Namespace Contracts

    Public Interface IActivityTaskSettings
        ReadOnly Property TaskName As String
        ReadOnly Property LastRunTime As String
        Sub SetLastRunTime(ByVal value As String)
        ReadOnly Property TaskLogFolderPath As String
        Sub SetLogFolderPath(ByVal value As String)
        ReadOnly Property TemplateMapping As String
        ReadOnly Property ItemTemplateMapping As String
        ReadOnly Property SME_is_TFM As Boolean
    End Interface

    Partial Public Interface ITaskSettings
        Inherits IActivityTaskSettings
    End Interface

End Namespace
