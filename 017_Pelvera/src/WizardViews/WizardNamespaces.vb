Imports Pelvera.Windows.Application.UI

' The same wizard page base and button interfaces under the other namespaces the pages name
' (WizardFramework, Wizard, WizardCore): each is the WizardViews type.

Namespace WizardFramework

Public Class WizardPageBase
    Inherits WizardViews.WizardPageBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

End Class

Public Interface IWizardView
    Inherits IWizardViewTransition
End Interface

Public Interface IRequiresContext
    Inherits IWizardViewTransition
End Interface

End Namespace

Namespace Wizard

Public Class WizardPageBase
    Inherits WizardViews.WizardPageBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

End Class

''' <summary>
''' A page that shows the task's values again (UpdateDisplay) and checks its input (ValidateView),
''' besides its button flags.
''' </summary>
Public Interface IWizardPage
    Inherits IWizardViewTransition
    Sub UpdateDisplay()
    Function ValidateView() As Boolean
End Interface

End Namespace

Namespace WizardCore

Public Class WizardPageBase
    Inherits WizardViews.WizardPageBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

End Class

End Namespace
