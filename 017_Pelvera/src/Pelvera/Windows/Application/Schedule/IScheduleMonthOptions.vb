' Adds the months chosen for a schedule, held as one string.
Namespace Pelvera.Windows.Application.Schedule
    Public Interface IScheduleMonthOptions
        Inherits IScheduleAppliable
        Property SelectedMonths() As String
    End Interface
End Namespace
