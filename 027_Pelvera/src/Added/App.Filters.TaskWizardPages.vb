' The three pages the task wizard's navigators (TaskWizard2) create that no file holds under any name (nor their
' twins in PageSets/DocumentSourceWizard: HeaderPage, ContextPage, OptionsPage): written from their calls, plain pages
' on the wizard page base the navigators add their other App/Filters pages on. IntroPage opens MainTaskPage's wizard
' (New()), SettingsPage and ConfirmPage are given the task (New(settings)); the navigators mark SettingsPage changed
' (the base's Dirty). No texts or controls: none is named by any file.
Namespace App.Filters

    ''' <summary>The first page of the server-folder task wizard (MainTaskPage).</summary>
    Friend Class IntroPage
        Inherits WizardFramework.WizardPageBase

        Friend Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>The task's settings page of the four task wizards.</summary>
    Friend Class SettingsPage
        Inherits WizardFramework.WizardPageBase

        Private ReadOnly m_Controller As ImportModel.ContentSource

        Friend Sub New(ByVal Container As ImportModel.ContentSource)
            MyBase.New()
            m_Controller = Container
        End Sub
    End Class

    ''' <summary>The confirmation page of the server task wizard (ServerTaskPage).</summary>
    Friend Class ConfirmPage
        Inherits WizardFramework.WizardPageBase

        Private ReadOnly m_Controller As ImportModel.ContentSource

        Friend Sub New(ByVal Container As ImportModel.ContentSource)
            MyBase.New()
            m_Controller = Container
        End Sub
    End Class

End Namespace
