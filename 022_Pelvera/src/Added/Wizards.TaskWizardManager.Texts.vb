' The wizard manager's (Wizards/TaskWizardManager) texts, declared nowhere: the library task type's name, the sub
' task types' prefixes and its log texts. Each returns its own name as placeholder, so only a task type given as
' "LibraryTaskTypeName" opens the library wizard (the start passes through the type it is given).
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards

    Partial Public Class TaskWizardManager
        Friend Shared Function LibraryTaskTypeName() As String
            Return NameOf(LibraryTaskTypeName)
        End Function
        Private Shared Function LibraryActionPrefix() As String
            Return NameOf(LibraryActionPrefix)
        End Function
        Private Shared Function QuickUpdateActionPrefix() As String
            Return NameOf(QuickUpdateActionPrefix)
        End Function
        Private Shared Function ShowWizardLogSource() As String
            Return NameOf(ShowWizardLogSource)
        End Function
        Private Shared Function ShowWizardLogDetail() As String
            Return NameOf(ShowWizardLogDetail)
        End Function
    End Class
End Namespace
