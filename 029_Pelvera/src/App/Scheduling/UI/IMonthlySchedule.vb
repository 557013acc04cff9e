Namespace App.Scheduling.UI

    ''' <summary>
    '''   Represents the view class 
    ''' </summary>
    Public Interface IMonthlySchedule
        Inherits IScheduleTaskBase

        ''' <summary>
        ''' Months are passed as one string, not a list or enum.
        ''' </summary>
        Property SelectedMonths() As String

    End Interface

End Namespace
