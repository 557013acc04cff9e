Namespace Pelvera.Office.Application.Schedule

    ''' <summary>
    ''' Denotes the type of run.
    ''' </summary>
    <System.Xml.Serialization.XmlType("ScheduleTaskRunType", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskRunType
        ''' <summary>
        ''' Denotes the times of the day an event is to repeated.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunDaily = 0

        ''' <summary>
        ''' Denotes the weeks and the days of the week an event is to be repeated.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunWeekly = 1

        ''' <summary>
        ''' Denotes the days of the month and the months an event is to be repeated.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunMonthly = 2

        ''' <summary>
        ''' Denotes the weeks of a month and the days of the week in the scheduled months.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunMonthlyDayOfWeek = 3

        ''' <summary>
        ''' Denotes the times the scheduled event is to be run.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunOnce = 4

        ''' <summary>
        ''' Action to be run at this startup.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunAtStartup = 5

        ''' <summary>
        ''' Action to be run at logon.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunAtLogon = 6

        ''' <summary>
        ''' Action to be run after the computer has been idle for a specific amount of time.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        RunOnIdle = 7
    End Enum

End Namespace
