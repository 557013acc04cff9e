' Declares a class with no members, visible only within its own assembly.
Namespace Pelvera.Dockit.UIManagement.Dialogs
Friend Class LicenseManagerDialog

End Class
End Namespace
