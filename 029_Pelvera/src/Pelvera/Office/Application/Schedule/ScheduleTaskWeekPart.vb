Namespace Pelvera.Office.Application.Schedule
    ''' <summary>
    ''' Denotes the Week Part to which month a schedule would be held.
    ''' </summary>
    <System.Xml.Serialization.XmlType("ScheduleTaskWeekPart", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskWeekPart
        ''' <summary>
        ''' Denotes the First Week in the month.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        FirstWeek = 0

        ''' <summary>
        ''' Denotes the Second Week in the month.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        SecondWeek = 1

        ''' <summary>
        ''' Denotes the Third Week in the month.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        ThirdWeek = 2

        ''' <summary>
        ''' Denotes the Fourth Week in the month.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        FourthWeek = 3

        ''' <summary>
        ''' Denotes the Last Week in the month.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        LastWeek = 4

    End Enum
End Namespace
