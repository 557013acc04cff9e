' What the publish wizard's task name, schedule and accounts page (ExportWizard/AuthenticationSchedulePage) calls and no
' file holds, written from the page and from the migrator's own page of the same layout (Wizards/Views/TaskSettingsView:
' its radios "Run Later", "Run Now", "Schedule" stand where this page's NoSchedule/ManualRun/ScheduledRun radios do):
'  - ScheduleDialogs: the scheduler's password, advanced-options and month dialogs (017's SchedulePasswordDialog,
'    ScheduleAdvancedOptionsDialog, ScheduleMonthOptionsDialog, which the migrator's page opens on the same settings)
'    under the names this page creates them by;
'  - AccountSettingsStore: the task name checks the migrator's page makes (035's TaskManagerBase.IsValidFileName,
'    IsTaskExists) and the "run now" choice it hands on (TaskManagerBase.RunTaskNow);
'  - CredentialStore (022's Added/AppHost.CredentialStore.vb, with all its members): the two account tests of the page's log line for a chosen account that is no stored profile
'    (a judgement, the names being hashed: a name was given, and it is not the signed-on account);
'  - the task's type and its name setter under the hashed names (as GetTaskName reads the name, 035 cs/MappingSettings.StoreApi.cs).
Imports System.Runtime.CompilerServices
Imports Pelvera.XPlica

Namespace ScheduleDialogs

    Public Class ScheduleSettingsDialog
        Inherits Pelvera.Windows.Application.Schedule.SchedulePasswordDialog

        Public Sub New(ByVal settings As Pelvera.Windows.Application.Schedule.ISchedulePasswordSettings)
            MyBase.New(settings)
        End Sub
    End Class

    Public Class ScheduleAdvancedDialog
        Inherits Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog

        Public Sub New(ByVal settings As Pelvera.Windows.Application.Schedule.IScheduleAdvancedOptions)
            MyBase.New(settings)
        End Sub
    End Class

    Public Class ScheduleMonthlyDialog
        Inherits Pelvera.Windows.Application.Schedule.ScheduleMonthOptionsDialog

        Public Sub New(ByVal settings As Pelvera.Windows.Application.Schedule.IScheduleMonthOptions)
            MyBase.New(settings)
        End Sub
    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>True when the name can be a task's (folder) name.</summary>
        Public Shared Function CanBeFileName(ByVal taskName As String) As Boolean
            Return TaskManagerBase.IsValidFileName(taskName)
        End Function

        ''' <summary>True when a task of this name is saved.</summary>
        Public Shared Function TaskExists(ByVal taskName As String) As Boolean
            Return TaskManagerBase.IsTaskExists(taskName)
        End Function

        ''' <summary>Whether the task runs as soon as the wizard is finished.</summary>
        Public Shared Sub SetRunNow(ByVal runNow As Boolean)
            TaskManagerBase.RunTaskNow = runNow
        End Sub

    End Class

End Namespace

Public Module TaskBaseHashedNames

    ''' <summary>The task's type, which the page searches for the task kinds it treats apart.</summary>
    <Extension()>
    Public Function GetTaskType(ByVal task As TaskBase) As String
        Return task.TaskType
    End Function

    ''' <summary>Names the task (GetTaskName reads the name back).</summary>
    <Extension()>
    Public Sub SetTaskName(ByVal task As TaskBase, ByVal taskName As String)
        task.TaskName = taskName
    End Sub

End Module
