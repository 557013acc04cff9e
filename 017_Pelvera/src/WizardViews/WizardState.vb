' WizardViews.WizardState: a name that 015's search rule wizard metadata page declares a variable of (no member called);
' written from that page.
Namespace WizardViews

Public Class WizardState
End Class

End Namespace
