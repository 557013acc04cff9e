Namespace Pelvera.Dockit.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectItemsDialog
    Inherits System.Windows.Forms.Form
End Class
End Namespace
