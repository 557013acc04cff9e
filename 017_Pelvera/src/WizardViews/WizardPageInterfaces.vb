Imports Pelvera.Windows.Application.UI

Namespace WizardViews

''' <summary>
''' Names under which the wizard pages report their buttons. Each carries the navigator's
''' IWizardViewTransition, so the navigator and the wizard forms read the flags of any page.
''' </summary>
Public Interface IView
    Inherits IWizardViewTransition
End Interface

Public Interface IPage
    Inherits IWizardViewTransition
End Interface

Public Interface VIPageBase
    Inherits IWizardViewTransition
End Interface

Public Interface IWizardStep
    Inherits IWizardViewTransition
End Interface

Public Interface IWizardView
    Inherits IWizardViewTransition
End Interface

Public Interface ISupportCustomization
    Inherits IWizardViewTransition
End Interface

Public Interface IWizardPageView
    Inherits IWizardPage
End Interface

''' <summary>
''' The button flags as the wizard form reads them from the page that StepChanged hands on.
''' </summary>
Public Interface IWizardNavigation
    Inherits IWizardViewTransition
End Interface

End Namespace

Namespace WizardViews

Public Interface IViewEx
    Inherits IWizardViewTransition
End Interface

End Namespace
