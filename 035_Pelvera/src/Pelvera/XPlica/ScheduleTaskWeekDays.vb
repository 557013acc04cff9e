' Days of the week for schedules, each with an explicitly assigned number.
Namespace Pelvera.XPlica
    '*****************************************************************************
    <Serializable()> Public Enum ScheduleTaskWeekDays
        ''' <summary>
        ''' Casts from stored integers depend on these exact values.
        ''' </summary>
        Monday = 0
        Tuesday = 1
        Wednesday = 2
        Thursday = 3
        Friday = 5
        Saturday = 6
        Sunday = 7
    End Enum
End Namespace
