Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    '''     IViewManager exposes constructs to REWizardX to load, set button visibility, 
    '''     enable/disable Back/Next/Finish buttons and do Cancel, Back and Next and 
    '''     Finish processing
    ''' </summary>
    <Obsolete()> _
    Public Interface IViewManager
        ''' <summary>
        ''' Marked Obsolete without the error flag, so existing references still build, only with a
        ''' warning.
        ''' </summary>
        Property IsDirty() As Boolean
        ReadOnly Property CalledByButtonVisibilityRequest() As Boolean
        Sub SetButtonVisibility(ByVal view As IWizardViewTransition)
    End Interface
End Namespace
