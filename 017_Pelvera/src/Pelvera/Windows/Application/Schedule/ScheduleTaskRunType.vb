Imports System.Xml.Serialization

Namespace Pelvera.Windows.Application.Schedule

    ''' <summary>
    ''' XmlEnum with no Name writes each member's name, not its number, so renaming a member breaks
    ''' reading XML already saved, while changing only the numbers leaves the XML text unchanged.
    ''' XmlType fixes the type name and namespace.
    ''' </summary>
    <XmlType("ScheduleTaskRunType", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskRunType
        'for XML serialization and deserlialization, set "Name" property of XmlEnum attribute to the value listed in the enum if the actual value to be written to XML is different from that listed in the enum

        'The task must run every X number of days.
        <XmlEnum()>
        RunDaily = 0
        'The task must run every X number of weeks on days you select.
        <XmlEnum()>
        RunWeekly = 1
        'The task must run certain days of given months.
        <XmlEnum()>
        RunMonthly = 2
        'The task must run on a certain week/day of given months.
        <XmlEnum()>
        RunMonthlyDayOfWeek = 3
        'The task must run one time only at a given time/date.
        <XmlEnum()>
        RunOnce = 4
        'The task will be started every time the computer starts.
        <XmlEnum()>
        RunAtStartup = 5
        'The task will be started every time you log on.
        <XmlEnum()>
        RunAtLogon = 6
        'The task will be started whenever the computer’s idle and waits for a given amount of time to start the task
        <XmlEnum()>
        RunOnIdle = 7
        ' The same run types under the names of the list exporter's schedule page (015).
        Daily = RunDaily
        Weekly = RunWeekly
        Monthly = RunMonthly
        MonthlyDaysOfWeek = RunMonthlyDayOfWeek
        OneTime = RunOnce
        AtStartup = RunAtStartup
        AtLogon = RunAtLogon
        WhenIdle = RunOnIdle
        ' The same run types under the names of the list updater's to-do schedule page (022 SiteWizard/ExportTaskPage).
        Monthly_Type_1_DayMonth = RunMonthly
        Monthly_Type_2_WeekPartMonth = RunMonthlyDayOfWeek
        Once = RunOnce
        Startup = RunAtStartup
        LogOn = RunAtLogon
        IdleComputer = RunOnIdle
        ' The same run types under the names of the list updater's export task page (022 AllListUpdatingWizard/ExportTaskSettingsView).
        MonthDayOfWeek = RunMonthlyDayOfWeek
        OnIdle = RunOnIdle
        ' The same run types under the names of the importer's other-version schedule page (027 App/Scheduling/ScheduleTaskPage).
        MonthDay = RunMonthly
        MonthWeekDay = RunMonthlyDayOfWeek
        RunOnlyOnce = RunOnce
        OnStartUp = RunAtStartup
        OnLogOn = RunAtLogon
        RunMonthWeekPart = RunMonthlyDayOfWeek
        RunOnSystemStartup = RunAtStartup
        RunOnLogon = RunAtLogon
        RunWhenIdle = RunOnIdle
        ' The same run types under the names of the publish wizard's schedule page (039 ExportWizard/AuthenticationSchedulePage); OnStartUp, OnLogon above.
        MonthlyRelative = RunMonthlyDayOfWeek
    End Enum

End Namespace
