' Lifecycle contract for a wizard page, including a Boolean validation check.
Namespace WizardViews
Partial Public Interface IWizardPage

    Sub Initialize()
    Sub Load()
    Sub Save()
    Sub Activate()
    Sub Deactivate()

    Function Validate() As Boolean

End Interface

End Namespace
