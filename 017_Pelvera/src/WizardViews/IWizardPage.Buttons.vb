Imports Pelvera.Windows.Application.UI

Namespace WizardViews
''' <summary>
''' The rest of IWizardPage: a page also reports the wizard buttons it supports, as its callers
''' implement them (SupportsNext/Back/Finish/Cancel, ValidateOnBack).
''' </summary>
Partial Public Interface IWizardPage
    Inherits IWizardViewTransition
End Interface
End Namespace
