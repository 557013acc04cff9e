Namespace Pelvera.Office.Application.Schedule

    ''' <summary>
    ''' Denotes whether to kill a job at the duration end or not.
    ''' </summary>
    <System.Xml.Serialization.XmlType("ScheduleTaskStopType", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskStopType
        ''' <summary>
        ''' The task will NOT be stopped.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        DontKillJobAtDurationEnd = 0
        ''' <summary>
        ''' Kills the task when the duration ends.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        KillJobAtDurationEnd = 1
    End Enum

End Namespace
