Imports System.Xml.Serialization

' The schedule's triggers and actions that 039's task settings pages read and write (017's PelveraTaskScheduler types,
' the task scheduler's vocabulary of another version; see 017_Pelvera/src/PelveraTaskScheduler/ScheduleTrigger.vb).
Namespace Pelvera.XPlica

    Partial Public Class ScheduleTaskSettings
        Implements PelveraTaskScheduler.IScheduleTriggerOwner

        ''' <summary>The separator of the schedule's lists (months, week days), as the settings join them.</summary>
        Public Const LIST_DELIMITER As String = " | "

        Private _triggers As List(Of PelveraTaskScheduler.ScheduleTrigger)

        <XmlIgnore()>
        Public Property Triggers() As List(Of PelveraTaskScheduler.ScheduleTrigger)
            Get
                Return _triggers
            End Get
            Set(ByVal value As List(Of PelveraTaskScheduler.ScheduleTrigger))
                _triggers = value
                If value IsNot Nothing AndAlso value.Count > 0 Then
                    value(0).Attach(Me)
                End If
            End Set
        End Property

        <XmlIgnore()>
        Public Property Actions() As List(Of PelveraTaskScheduler.ScheduleTaskAction)

        ' The settings as the first trigger of Triggers reads and writes them.
        Private Property TriggerRunType() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.RunType
            Get
                Return CInt(ScheduleRunType)
            End Get
            Set(ByVal value As Integer)
                ScheduleRunType = CType(value, ScheduleTaskRunType)
            End Set
        End Property
        Private Property TriggerDaysInterval() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.DaysInterval
            Get
                Return DaysInterval
            End Get
            Set(ByVal value As Integer)
                DaysInterval = value
            End Set
        End Property
        Private Property TriggerWeeksInterval() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.WeeksInterval
            Get
                Return WeeksInterval
            End Get
            Set(ByVal value As Integer)
                WeeksInterval = value
            End Set
        End Property
        Private Property TriggerDayOfMonth() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.DayOfMonth
            Get
                Return DayOfMonth
            End Get
            Set(ByVal value As Integer)
                DayOfMonth = value
            End Set
        End Property
        Private Property TriggerSelectedWeekDays() As String Implements PelveraTaskScheduler.IScheduleTriggerOwner.SelectedWeekDays
            Get
                Return SelectedWeekDays
            End Get
            Set(ByVal value As String)
                SelectedWeekDays = value
            End Set
        End Property
        Private Property TriggerWeekPart() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.WeekPart
            Get
                Return CInt(WeekPart)
            End Get
            Set(ByVal value As Integer)
                WeekPart = CType(value, ScheduleTaskWeekPart)
            End Set
        End Property
        Private Property TriggerSelectedMonths() As String Implements PelveraTaskScheduler.IScheduleTriggerOwner.SelectedMonths
            Get
                Return SelectedMonths
            End Get
            Set(ByVal value As String)
                SelectedMonths = value
            End Set
        End Property
        Private Property TriggerStartDate() As String Implements PelveraTaskScheduler.IScheduleTriggerOwner.StartDate
            Get
                Return StartDate
            End Get
            Set(ByVal value As String)
                StartDate = value
            End Set
        End Property
        Private Property TriggerStartTime() As String Implements PelveraTaskScheduler.IScheduleTriggerOwner.StartTime
            Get
                Return StartTime
            End Get
            Set(ByVal value As String)
                StartTime = value
            End Set
        End Property
        Private Property TriggerEndDate() As String Implements PelveraTaskScheduler.IScheduleTriggerOwner.EndDate
            Get
                Return EndDate
            End Get
            Set(ByVal value As String)
                EndDate = value
            End Set
        End Property
        Private Property TriggerHasEndDate() As Boolean Implements PelveraTaskScheduler.IScheduleTriggerOwner.HasEndDate
            Get
                Return HasEndDate
            End Get
            Set(ByVal value As Boolean)
                HasEndDate = value
            End Set
        End Property
        Private Property TriggerIsRepeated() As Boolean Implements PelveraTaskScheduler.IScheduleTriggerOwner.IsRepeated
            Get
                Return IsRepeated
            End Get
            Set(ByVal value As Boolean)
                IsRepeated = value
            End Set
        End Property
        Private Property TriggerRepeatedCount() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.RepeatedCount
            Get
                Return RepeatedCount
            End Get
            Set(ByVal value As Integer)
                RepeatedCount = value
            End Set
        End Property
        Private Property TriggerRepeatedDuration() As Integer Implements PelveraTaskScheduler.IScheduleTriggerOwner.RepeatedDuration
            Get
                Return RepeatedDuration
            End Get
            Set(ByVal value As Integer)
                RepeatedDuration = value
            End Set
        End Property

    End Class

End Namespace
