Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    ''' The buttons a wizard view supports, under the name the views implement them by;
    ''' IWizardViewTransition carries it for the navigator.
    ''' </summary>
    Public Interface IWizardView
        ReadOnly Property SupportsNext() As Boolean
        ReadOnly Property SupportsBack() As Boolean
        ReadOnly Property SupportsFinish() As Boolean
        ReadOnly Property SupportsCancel() As Boolean
        ReadOnly Property ValidateOnBack() As Boolean
    End Interface
End Namespace
