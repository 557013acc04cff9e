Namespace Pelvera.Dockit.UIManagement.Dialogs
Partial Class SelectItemsDialog
    Inherits System.Windows.Forms.Form
End Class
End Namespace
