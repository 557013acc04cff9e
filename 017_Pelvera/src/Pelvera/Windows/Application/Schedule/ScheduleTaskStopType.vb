' Whether a repeating job is killed when its duration ends; the XML carries the member name.
Imports System.Xml.Serialization

Namespace Pelvera.Windows.Application.Schedule
    <XmlType("ScheduleTaskStopType", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskStopType
        <XmlEnum()>
        DontKillJobAtDurationEnd = 0
        <XmlEnum()>
        KillJobAtDurationEnd = 1
    End Enum
End Namespace
