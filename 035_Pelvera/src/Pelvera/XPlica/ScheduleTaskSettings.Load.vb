Namespace Pelvera.XPlica
    ' The forms in which the migrator's task classes (TaskBase, UpdateTaskBase) create, load and save a
    ' task's schedule.
    Partial Public Class ScheduleTaskSettings

        Public Sub New()
            Me.New(String.Empty, TaskType.None)
        End Sub

        ''' <summary>
        ''' Loads the schedule of the named task into this object and returns it.
        ''' </summary>
        Public Function LoadScheduleSettings(ByVal taskName As String) As ScheduleTaskSettings
            ScheduleTaskName = taskName
            LoadScheduleSettings()
            Return Me
        End Function

        ''' <summary>
        ''' Saves the schedule with the scheduler; a failure is returned in message instead of raised.
        ''' </summary>
        Public Sub SaveSettings(ByRef message As String)
            Try
                SaveScheduleSettings()
            Catch ex As Exception
                message = ex.Message
            End Try
        End Sub

    End Class
End Namespace
