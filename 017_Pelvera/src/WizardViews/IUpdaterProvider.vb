' Exposes a single read-only StatusDialogController through the SharedUpdater property.
Namespace WizardViews
Public Interface IUpdaterProvider
    ReadOnly Property SharedUpdater() As StatusDialogController
End Interface
End Namespace
