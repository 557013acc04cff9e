' Ways a scheduled task can be triggered, numbered zero to seven.
Namespace Pelvera.XPlica
    '*****************************************************************************
    <Serializable()> Public Enum ScheduleTaskRunType
        RunDaily = 0
        RunWeekly = 1
        RunMonthly = 2
        RunMonthlyDayOfWeek = 3
        RunOnce = 4
        RunAtStartup = 5
        RunAtLogon = 6
        RunOnIdle = 7
        ' The names that 039's batch task settings page uses.
        Daily = RunDaily
        ''' <summary>
        ''' Each alias equals its original member, so both names compare as the same value; startup
        ''' and logon have no alias.
        ''' </summary>
        Weekly = RunWeekly
        Monthly = RunMonthly
        MonthlyNthWeekDay = RunMonthlyDayOfWeek
        Once = RunOnce
        OnIdle = RunOnIdle
    End Enum
End Namespace
