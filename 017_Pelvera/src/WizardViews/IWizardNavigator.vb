' Drives a wizard by view name. Callers ask which moves are allowed, navigate to or activate
' views, and get the active page or its button support.
Namespace WizardViews
Public Interface IWizardNavigator
    Function CanMoveNext() As Boolean
    Function CanMoveBack() As Boolean
    Function CanCancel() As Boolean
    Function CanFinish() As Boolean
    Function Navigate(ByVal navigateValue As String) As Boolean
    Function GetActiveView() As IWizardPage
    Function GetActiveWizardViewTransition() As IWizardButtonSupport
    Sub ActivateView(ByVal viewName As String)
    Sub DeactivateCurrentView()
    Sub SendInvalidateRequest(ByVal view As IWizardButtonSupport)
End Interface
End Namespace
