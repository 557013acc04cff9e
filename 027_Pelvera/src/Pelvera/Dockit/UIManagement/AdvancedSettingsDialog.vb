' Declares a Friend class whose constructor does nothing but call InitializeComponent.
Namespace Pelvera.Dockit.UIManagement
Friend Class AdvancedSettingsDialog

    Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
