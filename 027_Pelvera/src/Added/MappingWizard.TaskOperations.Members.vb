' What MappingWizard/TaskOperations (the other version's scheduler API over the saved tasks: copy a task, look a
' task or template name up, list the tasks' statuses) calls and no built file holds: its contract, its log context,
' the repository's status names and file extension, and the members it reads on the importer's task model
' (App2.TaskSettings2 = 010's Pelvera.Dockit.Importing.Model.TaskSettings).
Imports Pelvera.Windows.Application.Schedule

Namespace Contracts

    ''' <summary>The scheduler operations TaskOperations implements.</summary>
    Public Interface ITaskOperations
        Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean
        Function IsScheduleTaskNameExists(ByVal taskName As String) As Boolean
        Function HasTaskWithTemplate(ByVal templateName As String) As Boolean
        Function GetTaskStatuses() As Dictionary(Of String, String)
        Function HasTaskMatching(ByVal taskOrTemplateName As String, ByVal [option] As Integer) As Boolean
    End Interface

End Namespace

Namespace RepositoryAPIs

    ''' <summary>The statuses a saved task reports (TaskSettings2.GetStatus).</summary>
    Public NotInheritable Class JobStatus
        Public Const Enabled As String = "Enabled"
        Public Const Disabled As String = "Disabled"
        Public Const TaskRunning As String = "TaskRunning"
        Public Const Remove As String = "Remove"
    End Class

    Public NotInheritable Class ScheduleSettings
        ''' <summary>The format a task's schedule start time is kept in.</summary>
        Public Const SCHDUELE_TIME_TO_STRING As String = "HH:mm"
    End Class

    Public NotInheritable Class RepositoryUtility
        ''' <summary>The extension of a task's status file, which a task copy leaves behind.</summary>
        Public Const TEXT_FILE_EXTENSION As String = ".txt"
    End Class

End Namespace

Namespace MappingWizard

    Partial Public Class TaskOperations
        Private Const LOG_CONTEXT_NAME As String = NameOf(TaskOperations)
    End Class

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        ''' <summary>The settings' document: the data set the task's settings are read into.</summary>
        Public ReadOnly Property XMLDocument() As IDisposable
            Get
                Return Dataset
            End Get
        End Property

        ''' <summary>This version reads the settings into the data set; no XML reader stays open.</summary>
        Public ReadOnly Property XMLManager() As IDisposable
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>This version reads the settings into the data set; no XML navigator stays open.</summary>
        Public ReadOnly Property xmlnavignavig() As IDisposable
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The task's status: empty when no importer task of that name is saved (the task is then
        ''' another kind, read through its own model), else whether its schedule is enabled.
        ''' </summary>
        Public Function GetStatus() As String
            If String.IsNullOrEmpty(TaskName) OrElse Not IO.File.Exists(TaskSettingsFile) Then
                Return String.Empty
            End If
            Return If(ScheduleTaskSettings.IsTaskEnabled(TaskName), RepositoryAPIs.JobStatus.Enabled, RepositoryAPIs.JobStatus.Disabled)
        End Function

        ''' <summary>The settings, read from the source task, are saved as a copy of it (under TaskName).</summary>
        Public Sub CloneTaskSettings(ByVal sourceTaskName As String)
            SourceTaskName = sourceTaskName
        End Sub

        ''' <summary>The task's mapping template: its metadata mapping (TemplateName).</summary>
        Public ReadOnly Property Lookup() As Pelvera.Dockit.Importing.Model.Metadata
            Get
                Return MappingMetadata
            End Get
        End Property

        ''' <summary>
        ''' The copy's last run result (a copy starts without one): this version keeps the task's last
        ''' unattended (validation) run in ValidationLastRun.
        ''' </summary>
        Public Sub SetSilentSuccess(ByVal value As String)
            ValidationLastRun = value
        End Sub

        ''' <summary>
        ''' The other version's template names per destination kind. This version's importer task keeps one
        ''' mapping template for its one destination, so each kind names that template.
        ''' </summary>
        Public ReadOnly Property TemplateNames() As TaskTemplateNames
            Get
                Return New TaskTemplateNames(MappingMetadata.TemplateName)
            End Get
        End Property

        ''' <summary>The other version's Project Online lookup: the task's one mapping template.</summary>
        Public ReadOnly Property ProjectOnlineLookup() As TaskLookup
            Get
                Return New TaskLookup(MappingMetadata.TemplateName)
            End Get
        End Property

        ''' <summary>The other version's Project Office Server 2007 lookup: the task's one mapping template.</summary>
        Public ReadOnly Property ProjectOfficeServer2007Lookup() As TaskLookup
            Get
                Return New TaskLookup(MappingMetadata.TemplateName)
            End Get
        End Property

    End Class

    ''' <summary>A task's template names by destination kind (TaskSettings2.TemplateNames).</summary>
    Public Class TaskTemplateNames
        Private ReadOnly _templateName As String

        Public Sub New(ByVal templateName As String)
            _templateName = templateName
        End Sub

        Public ReadOnly Property ProjectServer() As String
            Get
                Return _templateName
            End Get
        End Property

        Public ReadOnly Property ProjectOnline() As String
            Get
                Return _templateName
            End Get
        End Property

        Public ReadOnly Property ProjectOfficeServer2007() As String
            Get
                Return _templateName
            End Get
        End Property
    End Class

    ''' <summary>A task's lookup by its name (TaskSettings2.ProjectOnlineLookup and ProjectOfficeServer2007Lookup).</summary>
    Public Class TaskLookup
        Private ReadOnly _name As String

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
    End Class

End Namespace
