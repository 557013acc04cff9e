' Declares the navigator each IView holds: it reports the active view and its transition flags,
' says whether next, back, cancel and finish are allowed, and switches views by name.
Namespace Pelvera.Office.Application.UI
Public Interface INavigator

    Function GetActiveView() As IView
    Function GetActiveWizardViewTransition() As IWizardViewTransition
    Function CanMoveNext() As Boolean
    Function CanMoveBack() As Boolean
    Function CanCancel() As Boolean
    Function CanFinish() As Boolean
    Function Navigate(ByVal navigateValue As String) As Boolean

    ReadOnly Property NextViewName() As String
    ReadOnly Property PreviousViewName() As String

    Property IsDirty() As Boolean
    ReadOnly Property IsCalledByInvalidateRequest() As Boolean

    Sub ActivateView(ByVal viewName As String)
    Sub DeactivateCurrentView()
    ''' <summary>
    ''' IsCalledByInvalidateRequest is the read-only flag that goes with this request.
    ''' </summary>
    Sub SendInvalidateRequest(ByVal view As IWizardViewTransition)

End Interface
End Namespace
