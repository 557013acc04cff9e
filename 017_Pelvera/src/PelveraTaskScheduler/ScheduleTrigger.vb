Imports System.Xml.Serialization

' The task scheduler's vocabulary of another version: a schedule's triggers and actions, which the task settings pages
' of 022 (UpdateViews, QuickUpdateViews), 027 and 039 read and write on their task's ScheduleTaskSettings (017's, or
' 035's Pelvera.XPlica one). A schedule has one trigger: the first trigger of the list is the schedule itself, so what a
' page sets on it goes into the settings that SaveScheduleSettings hands to the scheduler, and what the advanced and
' month options dialogs set on the settings reads back through it. The action (the task runner and its arguments) is
' kept as it is given. Written from the pages; here, in the lowest project all of them see.
Namespace Pelvera.Windows.Application.Schedule

    Partial Public Class ScheduleTaskSettings
        Implements PelveraTaskScheduler.IScheduleTriggerOwner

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

Namespace PelveraTaskScheduler

    ''' <summary>When a trigger starts the task; the values are those of the schedule's run types.</summary>
    Public Enum ScheduleTaskRunType
        IDailyRunSchedule = 0
        IWeeklyRunSchedule = 1
        IMonthlyRunSchedule = 2
        IMonthlyDOWRunSchedule = 3
        IOnceScheduleTask = 4
        IAtStartupScheduleTask = 5
        IAtLogonScheduleTask = 6
        IOnIdleScheduleTask = 7
        Once = IOnceScheduleTask
        ' The names of 022's task settings pages (UpdateViews and QuickUpdateViews), each the run type of that meaning;
        ' the quick-update page's "now" entry stands where the other page has "at system start-up".
        Daily = IDailyRunSchedule
        Weekly = IWeeklyRunSchedule
        Monthly = IMonthlyRunSchedule
        DayOfMonth = IMonthlyRunSchedule
        WeekPartDay = IMonthlyDOWRunSchedule
        WeekPartOfMonth = IMonthlyDOWRunSchedule
        AtSystemStartUp = IAtStartupScheduleTask
        RunNow = IAtStartupScheduleTask
        AtLogOn = IAtLogonScheduleTask
        OnWindowsLogon = IAtLogonScheduleTask
        Idle = IOnIdleScheduleTask
        ' The names of 027's task settings page (Wizard/Pages/TaskSettingsPage): monthly on days / on a week part, at idle time.
        MonthDays = IMonthlyRunSchedule
        MonthOn = IMonthlyDOWRunSchedule
        MonthlyDOW = IMonthlyDOWRunSchedule
        OnIdle = IOnIdleScheduleTask
        AtIdleTime = IOnIdleScheduleTask
    End Enum

    ''' <summary>
    ''' A schedule that a trigger reads and writes once attached: the settings members it stands for, the run type and
    ''' week part as their numbers (each settings class has its own enums of the same values).
    ''' </summary>
    Public Interface IScheduleTriggerOwner
        Property RunType() As Integer
        Property DaysInterval() As Integer
        Property WeeksInterval() As Integer
        Property DayOfMonth() As Integer
        Property SelectedWeekDays() As String
        Property WeekPart() As Integer
        Property SelectedMonths() As String
        Property StartDate() As String
        Property StartTime() As String
        Property EndDate() As String
        Property HasEndDate() As Boolean
        Property IsRepeated() As Boolean
        Property RepeatedCount() As Integer
        Property RepeatedDuration() As Integer
    End Interface

    ''' <summary>What a scheduled task starts: the task runner and its arguments.</summary>
    Public Class ScheduleTaskAction
        Public Property ScheduleTaskRunnerAbsolutePath() As String
        Public Property ScheduleTaskRunnerArguments() As String
    End Class

    ''' <summary>
    ''' A trigger of a scheduled task. Until it is attached to a schedule it keeps its own values; once attached (as the
    ''' first trigger of ScheduleTaskSettings.Triggers) it reads and writes that schedule's settings.
    ''' </summary>
    Public Class ScheduleTrigger

        Private _owner As IScheduleTriggerOwner
        Private _runType As ScheduleTaskRunType
        Private _daysInterval As Integer = 1
        Private _weeksInterval As Integer = 1
        Private _daysOfMonth As Integer = 1
        Private _selectedWeekDays As String = String.Empty
        Private _selectedWeekParts As String = String.Empty
        Private _selectedMonths As String = String.Empty
        Private _startDateTime As Date = Date.Now
        Private _endDateTime As Date = Date.Today
        Private _hasEndDate As Boolean
        Private _isRepeated As Boolean
        Private _repeatCount As Integer
        Private _repeatDuration As Integer

        Public Property EnableSchedule() As Boolean

        ''' <summary>Binds the trigger to the schedule and hands it the values set so far.</summary>
        Public Sub Attach(ByVal owner As IScheduleTriggerOwner)
            If owner Is _owner Then Return
            _owner = Nothing
            Dim values() As Object = {ScheduleRunType, DaysInterval, WeeksInterval, DaysOfMonth, SelectedWeekDays, SelectedWeekParts, SelectedMonths, StartDateTime, EndDateTime, HasEndDate, IsRepeated, RepeatCount, RepeatDuration}
            _owner = owner
            ScheduleRunType = CType(values(0), ScheduleTaskRunType)
            DaysInterval = CInt(values(1))
            WeeksInterval = CInt(values(2))
            DaysOfMonth = CInt(values(3))
            SelectedWeekDays = CStr(values(4))
            SelectedWeekParts = CStr(values(5))
            SelectedMonths = CStr(values(6))
            StartDateTime = CDate(values(7))
            EndDateTime = CDate(values(8))
            HasEndDate = CBool(values(9))
            IsRepeated = CBool(values(10))
            RepeatCount = CInt(values(11))
            RepeatDuration = CInt(values(12))
        End Sub

        Public Property ScheduleRunType() As ScheduleTaskRunType
            Get
                If _owner IsNot Nothing Then Return CType(_owner.RunType, ScheduleTaskRunType)
                Return _runType
            End Get
            Set(ByVal value As ScheduleTaskRunType)
                _runType = value
                If _owner IsNot Nothing Then _owner.RunType = CInt(value)
            End Set
        End Property

        Public Property DaysInterval() As Integer
            Get
                If _owner IsNot Nothing Then Return _owner.DaysInterval
                Return _daysInterval
            End Get
            Set(ByVal value As Integer)
                _daysInterval = value
                If _owner IsNot Nothing Then _owner.DaysInterval = value
            End Set
        End Property

        Public Property WeeksInterval() As Integer
            Get
                If _owner IsNot Nothing Then Return _owner.WeeksInterval
                Return _weeksInterval
            End Get
            Set(ByVal value As Integer)
                _weeksInterval = value
                If _owner IsNot Nothing Then _owner.WeeksInterval = value
            End Set
        End Property

        Public Property DaysOfMonth() As Integer
            Get
                If _owner IsNot Nothing Then Return _owner.DayOfMonth
                Return _daysOfMonth
            End Get
            Set(ByVal value As Integer)
                _daysOfMonth = value
                If _owner IsNot Nothing Then _owner.DayOfMonth = value
            End Set
        End Property

        Public Property SelectedWeekDays() As String
            Get
                If _owner IsNot Nothing Then Return _owner.SelectedWeekDays
                Return _selectedWeekDays
            End Get
            Set(ByVal value As String)
                _selectedWeekDays = value
                If _owner IsNot Nothing Then _owner.SelectedWeekDays = value
            End Set
        End Property

        ''' <summary>The week of the month (monthly by week day); a name of the schedule's week parts sets its week part.</summary>
        Public Property SelectedWeekParts() As String
            Get
                Return _selectedWeekParts
            End Get
            Set(ByVal value As String)
                _selectedWeekParts = value
                Dim weekPart As Pelvera.Windows.Application.Schedule.ScheduleTaskWeekPart
                If _owner IsNot Nothing AndAlso [Enum].TryParse(value, True, weekPart) Then _owner.WeekPart = CInt(weekPart)
            End Set
        End Property

        Public Property SelectedMonths() As String
            Get
                If _owner IsNot Nothing Then Return _owner.SelectedMonths
                Return _selectedMonths
            End Get
            Set(ByVal value As String)
                _selectedMonths = value
                If _owner IsNot Nothing Then _owner.SelectedMonths = value
            End Set
        End Property

        ''' <summary>The first start; the schedule keeps it as its start date and start time.</summary>
        Public Property StartDateTime() As Date
            Get
                If _owner IsNot Nothing AndAlso IsDate(_owner.StartTime) Then Return CDate(_owner.StartTime)
                Return _startDateTime
            End Get
            Set(ByVal value As Date)
                _startDateTime = value
                If _owner IsNot Nothing Then
                    _owner.StartDate = CStr(value.Date)
                    _owner.StartTime = CStr(value)
                End If
            End Set
        End Property

        Public Property EndDateTime() As Date
            Get
                If _owner IsNot Nothing AndAlso IsDate(_owner.EndDate) Then Return CDate(_owner.EndDate)
                Return _endDateTime
            End Get
            Set(ByVal value As Date)
                _endDateTime = value
                If _owner IsNot Nothing Then _owner.EndDate = CStr(value)
            End Set
        End Property

        Public Property HasEndDate() As Boolean
            Get
                If _owner IsNot Nothing Then Return _owner.HasEndDate
                Return _hasEndDate
            End Get
            Set(ByVal value As Boolean)
                _hasEndDate = value
                If _owner IsNot Nothing Then _owner.HasEndDate = value
            End Set
        End Property

        Public Property IsRepeated() As Boolean
            Get
                If _owner IsNot Nothing Then Return _owner.IsRepeated
                Return _isRepeated
            End Get
            Set(ByVal value As Boolean)
                _isRepeated = value
                If _owner IsNot Nothing Then _owner.IsRepeated = value
            End Set
        End Property

        Public Property RepeatCount() As Integer
            Get
                If _owner IsNot Nothing Then Return _owner.RepeatedCount
                Return _repeatCount
            End Get
            Set(ByVal value As Integer)
                _repeatCount = value
                If _owner IsNot Nothing Then _owner.RepeatedCount = value
            End Set
        End Property

        Public Property RepeatDuration() As Integer
            Get
                If _owner IsNot Nothing Then Return _owner.RepeatedDuration
                Return _repeatDuration
            End Get
            Set(ByVal value As Integer)
                _repeatDuration = value
                If _owner IsNot Nothing Then _owner.RepeatedDuration = value
            End Set
        End Property

    End Class

End Namespace
