' Adds month selection, held as one string, to the shared task description.
Namespace Pelvera.Office.Application.Schedule
Public Interface IScheduleMonthOptions : Inherits IScheduleAppliable

    Property SelectedMonths() As String

End Interface
End Namespace
