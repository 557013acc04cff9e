' Marked obsolete; exposes a dirty flag and button visibility set from an IWizardViewTransition.
Namespace Pelvera.Office.Application.UI
<Obsolete()> Public Interface IViewManager
    Property IsDirty() As Boolean
    Sub SetButtonVisibility(ByVal view As IWizardViewTransition)
    ReadOnly Property CalledByButtonVisibilityRequest() As Boolean
End Interface
End Namespace
