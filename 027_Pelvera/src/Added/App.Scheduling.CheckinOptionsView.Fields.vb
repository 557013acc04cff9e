Namespace App.Scheduling

    Partial Friend Class CheckinOptionsView

        ''' <summary>The task's settings, given to the constructor and replaced by the navigator's on Load.</summary>
        Private m_TaskSettings As App2.TaskSettings2

    End Class

End Namespace
