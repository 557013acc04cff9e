Namespace MacroDialogs
    ''' <summary>
    ''' Interface that the Wizard control will use to invoke the implementing class.
    ''' </summary>
    Public Interface IWizardNavigator
        ''' <summary>
        ''' Returns whether the 'Next' button can be enabled at this step.
        ''' </summary>
        Function CanMoveNext() As Boolean
        ''' <summary>
        ''' Returns whether the 'Back' button can be enabled at this step.
        ''' </summary>
        Function CanMoveBack() As Boolean
        ''' <summary>
        ''' Returns whether the 'Cancel' button can be enabled at this step.
        ''' </summary>
        Function CanCancel() As Boolean
        ''' <summary>
        ''' Returns whether the 'Finish' button can be enabled at this step.
        ''' </summary>
        Function CanFinish() As Boolean
        ''' <summary>
        ''' Does the navigation. Returns whether the navigation was successful.
        ''' </summary>
        Function Navigate(ByVal navigateValue As String) As Boolean
        ''' <summary>
        ''' The function returns the currently active view.
        ''' </summary>
        Function GetActiveView() As IWizardView
        ''' <summary>
        ''' The function is used to get the required transition settings of the active view.
        ''' </summary>
        Function GetActiveWizardViewTransition() As IWizardNavigationSupport
        ''' <summary>
        ''' Used to activate a current view programmatically.
        ''' </summary>
        ''' <param name="viewName">Name of the view to be activated.</param>
        Sub ActivateView(ByVal viewName As String)

        ''' <summary>
        ''' De-activates the control.
        ''' </summary>
        Sub DeactivateCurrentView()

        ''' <summary>
        ''' Takes the transition settings type, the same type GetActiveWizardViewTransition returns
        ''' and that SetButtonVisibility on IWizardPageState accepts, rather than an IWizardView.
        ''' </summary>
        Sub SendInvalidateRequest(ByVal view As IWizardNavigationSupport)
    End Interface
End Namespace
