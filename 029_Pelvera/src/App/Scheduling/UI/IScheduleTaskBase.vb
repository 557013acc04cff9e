Namespace App.Scheduling.UI

    ''' <summary>
    '''    Represents the View base class.
    ''' </summary>
    Public Interface IScheduleTaskBase
        ''' <summary>
        ''' The repetition, monthly, settings and account views all inherit this property.
        ''' </summary>
        Property ScheduleTaskDescription() As String

    End Interface

End Namespace
