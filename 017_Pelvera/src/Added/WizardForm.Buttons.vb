Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' What a form that runs 027's TaskNavigation navigators in this wizard form (027 Added/TaskNavigation.Host.vb) needs
    ''' of it: the Finish button (Finish saves only once the navigator accepts it) and the button row (its Back button).
    ''' </summary>
    Partial Public Class WizardForm

        Public ReadOnly Property FinishButton As Button
            Get
                Return _finishButton
            End Get
        End Property

        Protected ReadOnly Property ButtonPanel As Panel
            Get
                Return _buttonPanel
            End Get
        End Property

    End Class

End Namespace
