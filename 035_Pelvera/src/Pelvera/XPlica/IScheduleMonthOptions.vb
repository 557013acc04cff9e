' Schedule option holding the selected months as a single string.
Namespace Pelvera.XPlica
    Public Interface IScheduleMonthOptions
        Inherits IScheduleAppliable

        Property SelectedMonths() As String

    End Interface
End Namespace
