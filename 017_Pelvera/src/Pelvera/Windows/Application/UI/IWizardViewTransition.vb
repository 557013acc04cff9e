Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    ''' 	Exposed by Views and used by ViewManager(REWizardX) to configure/display 
    ''' messages and perform transition validations
    ''' </summary>
    Public Interface IWizardViewTransition
        ''' <summary>
        ''' All flags are read-only; views report them, and SetButtonVisibility and
        ''' SendInvalidateRequest receive the view holding them. The flags are declared
        ''' in IWizardView, the name the views implement them by.
        ''' </summary>
        Inherits IWizardView
    End Interface
End Namespace
