Namespace Pelvera.Office.Application.Schedule

    ''' <summary>
    ''' Denotes the WeekDays in a Schedule.
    ''' </summary>
    <System.Xml.Serialization.XmlType("ScheduleTaskWeekDays", Namespace:="http://schemas.example/application/schedule/")> _
    Public Enum ScheduleTaskWeekDays
        ''' <summary>
        ''' Denotes the Monday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Monday = 0

        ''' <summary>
        ''' Denotes the Tuesday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Tuesday = 1

        ''' <summary>
        ''' Denotes the Wednesday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Wednesday = 2

        ''' <summary>
        ''' Denotes the Thursday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Thursday = 3

        ''' <summary>
        ''' Denotes the Friday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Friday = 5

        ''' <summary>
        ''' Denotes the Saturday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Saturday = 6

        ''' <summary>
        ''' Denotes the Sunday weekday.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum()> _
        Sunday = 7

    End Enum

End Namespace
