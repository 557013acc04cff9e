' The base that TaskWizard/WizardBase inherits (AppUtilities.BaseObject, declared nowhere); WizardBase calls none of
' its members.
Namespace AppUtilities
    Public Class BaseObject
    End Class
End Namespace
