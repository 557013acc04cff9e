' Days of the week a schedule can name; because the XmlEnum attributes are empty, the XML carries
' each day's name rather than its number.
Imports System.Xml.Serialization

Namespace Pelvera.Windows.Application.Schedule
    <XmlType("ScheduleTaskWeekDays", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskWeekDays
        <XmlEnum()>
        Monday = 0
        <XmlEnum()>
        Tuesday = 1
        <XmlEnum()>
        Wednesday = 2
        <XmlEnum()>
        Thursday = 3
        <XmlEnum()>
        Friday = 5
        <XmlEnum()>
        Saturday = 6
        <XmlEnum()>
        Sunday = 7
    End Enum
End Namespace
