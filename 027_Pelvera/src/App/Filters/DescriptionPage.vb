' Wizard page whose only code builds its controls through InitializeComponent.
Namespace App.Filters
Partial Class DescriptionPage
    Inherits WizardFramework.WizardPageBase

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
