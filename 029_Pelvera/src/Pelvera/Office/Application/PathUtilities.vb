Namespace Pelvera.Office.Application

    ''' <summary>
    ''' Path helpers of the schedule settings.
    ''' </summary>
    Public NotInheritable Class PathUtilities

        ''' <summary>
        ''' The value enclosed the way ScheduleTaskSettings writes a task's program and parameter (between
        ''' LocalizedText.kg), so a stored parameter can be compared with it.
        ''' </summary>
        Public Shared Function sfiqp(ByVal value As String) As String
            Return MacroDialogs.LocalizedText.kg() & value & MacroDialogs.LocalizedText.kg()
        End Function

    End Class

End Namespace
