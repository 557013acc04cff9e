' Obsolete contract that pairs a dirty flag with setting button visibility from a view.
Namespace WizardViews
<Obsolete()>
Public Interface IWizardButtonController
    Property IsDirty() As Boolean
    ReadOnly Property CalledByButtonVisibilityRequest() As Boolean
    Sub SetButtonVisibility(ByVal view As IWizardButtonSupport)
End Interface
End Namespace
