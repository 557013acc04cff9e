Namespace PelveraTaskScheduler

    ''' <summary>
    ''' A task's schedule settings as 027's month options dialog (Pelvera/Dockit/UIManagement/Dialogs/
    ''' ScheduleMonthOptionsDialog) takes them: its first trigger's months and the description its messages are
    ''' captioned with. The task's ScheduleTaskSettings (017's, what TaskBase.ScheduleSettings holds) implements it.
    ''' </summary>
    Public Interface ScheduleTaskSettings
        Property Triggers() As List(Of ScheduleTrigger)
        ReadOnly Property ScheduleTaskDescription() As String
    End Interface

End Namespace

Namespace Pelvera.Windows.Application.Schedule

    Partial Public Class ScheduleTaskSettings
        Implements PelveraTaskScheduler.ScheduleTaskSettings

        Private Property MonthOptionsTriggers() As List(Of PelveraTaskScheduler.ScheduleTrigger) Implements PelveraTaskScheduler.ScheduleTaskSettings.Triggers
            Get
                Return Triggers
            End Get
            Set(ByVal value As List(Of PelveraTaskScheduler.ScheduleTrigger))
                Triggers = value
            End Set
        End Property

        Private ReadOnly Property MonthOptionsDescription() As String Implements PelveraTaskScheduler.ScheduleTaskSettings.ScheduleTaskDescription
            Get
                Return ScheduleTaskDescription
            End Get
        End Property

    End Class

End Namespace
