' Picks which week of a month a monthly day-of-week schedule uses, from the first to the fourth or
' the last; the XML stores member names.
Imports System.Xml.Serialization

Namespace Pelvera.Windows.Application.Schedule
    <XmlType("ScheduleTaskWeekPart", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskWeekPart
        <XmlEnum()>
        FirstWeek = 0
        <XmlEnum()>
        SecondWeek = 1
        <XmlEnum()>
        ThirdWeek = 2
        <XmlEnum()>
        FourthWeek = 3
        <XmlEnum()>
        LastWeek = 4
    End Enum
End Namespace
