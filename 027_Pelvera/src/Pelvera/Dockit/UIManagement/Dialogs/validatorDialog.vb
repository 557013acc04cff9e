' Declares a public class with no members, so it has no state or behavior of its own.
Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class validatorDialog

End Class
End Namespace
