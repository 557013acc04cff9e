Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    ''' 	Exposed by Views and used by ViewManager(REWizardX) to configure/display 
    ''' messages and perform transition validations
    ''' </summary>
    Public Interface IWizardViewTransition
        ''' <summary>
        ''' All flags are read-only; views report them, and SetButtonVisibility and
        ''' SendInvalidateRequest receive the view holding them.
        ''' </summary>
        ReadOnly Property SupportsNext() As Boolean
        ReadOnly Property SupportsBack() As Boolean
        ReadOnly Property SupportsFinish() As Boolean
        ReadOnly Property SupportsCancel() As Boolean
        ReadOnly Property ValidateOnBack() As Boolean
    End Interface
End Namespace
