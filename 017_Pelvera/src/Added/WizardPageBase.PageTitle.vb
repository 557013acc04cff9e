Namespace WizardViews

    Partial Public Class WizardPageBase

        ''' <summary>The page's title (FormView.Title) under the name 022's ScheduleTaskUi/DestinationSitePage reads it.</summary>
        Public Function BYp5WZ() As String
            Return Title
        End Function

    End Class

End Namespace
