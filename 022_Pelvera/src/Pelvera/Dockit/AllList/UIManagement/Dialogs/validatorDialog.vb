' Constructs the validator dialog and calls InitializeComponent each time an instance is created.
Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Public Class validatorDialog

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
