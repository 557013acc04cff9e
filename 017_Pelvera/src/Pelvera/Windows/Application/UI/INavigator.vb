' Gives views one object through which they can check and perform wizard moves, track unsaved
' changes and reach the active view.
Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    '''     INavigator exposes navigation constructs(activate view, callback for cancel/next/back, 
    '''     GetActiveWizardViewTransitionView and SendInvalidateRequest) to Presenter/Subclasses
    ''' </summary>
    Public Interface INavigator
        Function CanMoveNext() As Boolean
        Function CanMoveBack() As Boolean
        Function CanCancel() As Boolean
        Function CanFinish() As Boolean
        Function Navigate(ByVal navigateValue As String) As Boolean
        ReadOnly Property NextViewName() As String
        ReadOnly Property PreviousViewName() As String
        Property IsDirty() As Boolean
        ''' <summary>
        ''' True while work runs because of SendInvalidateRequest, so view code can tell it apart
        ''' from a user-driven step.
        ''' </summary>
        ReadOnly Property IsCalledByInvalidateRequest() As Boolean
        Function GetActiveView() As IView
        Function GetActiveWizardViewTransition() As IWizardViewTransition
        Sub ActivateView(ByVal viewName As String)
        Sub DeactivateCurrentView()
        ''' <summary>
        ''' Takes the view whose IWizardViewTransition flags should be read again.
        ''' </summary>
        Sub SendInvalidateRequest(ByVal view As IWizardViewTransition)
    End Interface
End Namespace
