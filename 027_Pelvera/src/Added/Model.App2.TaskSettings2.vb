' App2.TaskSettings2: the other version's name of the importer's task model. It is 010's
' Pelvera.Dockit.Importing.Model.TaskSettings (tables, reading, saving), which it inherits; the
' members below are those its callers in 027 use under other names, or that 010's model lacks.
Namespace App2

    Public Class TaskSettings2
        Inherits Pelvera.Dockit.Importing.Model.TaskSettings
        Implements Contracts.ITaskSettings

        Private _existingTaskName As String = String.Empty
        Private _importInProgress As Boolean

        Public Sub New(ByVal taskname As String, ByVal type As String)
            MyBase.New(taskname, type)
        End Sub

        Public Sub New(ByVal taskname As String, ByVal type As String, ByVal tasksettingspath As String)
            MyBase.New(taskname, type, tasksettingspath)
        End Sub

        ''' <summary>The task's file options (010's FileOptions).</summary>
        Public ReadOnly Property FileSettings() As Pelvera.Dockit.Importing.Model.FileOptions
            Get
                Return FileOptions
            End Get
        End Property

        Public ReadOnly Property TaskTypeName() As String Implements Contracts.ITaskSettings.TaskType
            Get
                Return TaskType
            End Get
        End Property

        ''' <summary>The name under which the task is already saved; empty for a new task.</summary>
        Public Property ExistingTaskName() As String Implements Contracts.ITaskSettings.ExistingTaskName
            Get
                Return _existingTaskName
            End Get
            Set(ByVal value As String)
                _existingTaskName = value
            End Set
        End Property

        ''' <summary>The task's file options under the name FileOptionsView calls (010's FileOptions).</summary>
        Public Function ExportSourceUserOptions() As Pelvera.Dockit.Importing.Model.FileOptions
            Return FileOptions
        End Function

        ''' <summary>The task's schedule options: its frequent (incremental) update.</summary>
        Public Function GetScheduleOptions() As Pelvera.Dockit.Importing.Model.IncrementalMigrationDetails
            Return IncrementalMigrationDetails
        End Function

        ''' <summary>
        ''' The fail-safe settings apply to a re-import of the task: where FileOptionsView locks the file
        ''' options under this test, its twin FileOptionsPage does so under IsTaskReimport.
        ''' </summary>
        Public Function IsApplicableFailsafeSettings() As Boolean
            Return IsTaskReimport
        End Function

        ''' <summary>
        ''' The task's provider as FileOptionsView compares it (with ResourceStrings.ProviderNone, where its
        ''' twin FileOptionsPage compares the task type with the task-based type): the task type.
        ''' </summary>
        Public Function GetProviderName() As String Implements Contracts.ITaskSettings.GetProviderName
            Return TaskType
        End Function

        ''' <summary>An import of the task is under way (ReimportItemsForm sets it before a re-import).</summary>
        Public Sub SetImportInProgress(ByVal value As Boolean)
            _importInProgress = value
        End Sub

        ''' <summary>The settings can't be changed while an import of the task is under way.</summary>
        Public Function IsSettingsLocked() As Boolean
            Return _importInProgress
        End Function

    End Class

    ''' <summary>The holder of a task's settings: the task navigators (TaskNavigation).</summary>
    Public Interface ITaskSettingsHost
        Property Tasksettings() As TaskSettings2
        ''' <summary>The destination libraries' fields by library (the column mapping view reads them).</summary>
        Property FieldsList() As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection)
    End Interface

    ''' <summary>The import wizard's navigator as its views see it: the holder of the task's settings.</summary>
    Public Interface ImportWizardNavigator
        Inherits ITaskSettingsHost
    End Interface

    ''' <summary>The navigator of one task as FileOptionsView casts it: the holder of the task's settings.</summary>
    Public Interface SingleTask
        Inherits ITaskSettingsHost
    End Interface

End Namespace

Namespace Contracts

    ''' <summary>The task settings as the other version's views read them.</summary>
    Public Interface ITaskSettings
        ReadOnly Property TaskType() As String
        Property ExistingTaskName() As String
        Function GetProviderName() As String
    End Interface

End Namespace
