Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' 027's App/Scheduling views read the wizard's session from the form that shows them (its ISNewTask), hand it the
    ''' site credential they built and reach its Next button: IsNewTask
    ''' tells whether the wizard shown in the form creates a new task (any other form creates none); ScheduleTaskPage asks
    ''' whether its form is a wizard (IsLastViewInTree: Finish is offered on every page outside the wizard, as
    ''' IsWizardMode tells). The session is the task wizard's; the views read only whether it creates a new task
    ''' (IWizardSessionState: 020's DocumentTools.ITaskWizard has the same member, and this layer does not see 020).
    ''' </summary>
    Partial Public Class WizardForm

        Public Property WizardBaseObject As IWizardSessionState

        ''' <summary>The site credential the credentials view last built (the later views connect with it).</summary>
        Public Property Credential As System.Net.ICredentials

        ''' <summary>The Next button (the credentials view makes it the accept button again once a password is typed).</summary>
        Public ReadOnly Property NextButton As Button
            Get
                Return _nextButton
            End Get
        End Property

        Public Shared Function IsNewTask(ByVal form As System.Windows.Forms.Form) As Boolean
            Dim wizard As WizardForm = TryCast(form, WizardForm)
            Return wizard IsNot Nothing AndAlso wizard.WizardBaseObject IsNot Nothing AndAlso wizard.WizardBaseObject.ISNewTask
        End Function

        Public Shared Function IsLastViewInTree(ByVal form As System.Windows.Forms.Form) As Boolean
            Return IsWizardMode(form)
        End Function

        ''' <summary>The same test under ActivityView's name.</summary>
        Public Shared Function IsWizardDialog(ByVal form As System.Windows.Forms.Form) As Boolean
            Return IsWizardMode(form)
        End Function

    End Class

    ''' <summary>What the wizard form's views read from its session.</summary>
    Public Interface IWizardSessionState
        ReadOnly Property ISNewTask As Boolean
    End Interface

End Namespace
