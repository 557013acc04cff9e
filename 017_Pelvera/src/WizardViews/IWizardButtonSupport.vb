' Lets a wizard view report which navigation buttons it supports and whether going back requires
' validation.
Namespace WizardViews
Public Interface IWizardButtonSupport
    ReadOnly Property SupportsNext() As Boolean
    ReadOnly Property SupportsBack() As Boolean
    ReadOnly Property SupportsFinish() As Boolean
    ReadOnly Property SupportsCancel() As Boolean
    ReadOnly Property ValidateOnBack() As Boolean
End Interface
End Namespace
