' Read-only flags a wizard view reports: whether it supports next, back, finish and cancel, plus
' ValidateOnBack.
Namespace Pelvera.Office.Application.UI
Public Interface IWizardViewTransition
    ReadOnly Property SupportsNext() As Boolean
    ReadOnly Property SupportsBack() As Boolean
    ReadOnly Property SupportsFinish() As Boolean
    ReadOnly Property SupportsCancel() As Boolean
    ReadOnly Property ValidateOnBack() As Boolean
End Interface
End Namespace
