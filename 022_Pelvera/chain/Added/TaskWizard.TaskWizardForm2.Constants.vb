' Written (declared in no file): the names that TaskWizard/TaskWizardForm2 reads. ACaption holds the navigation values
' that its buttons hand to Navigate (the ones 017's NavigatorBase.Navigate compares with); the task and action types
' are the names under which its host (WizardBase.ShowWizard) hands them in, each its own name.
Namespace TaskWizard

    Friend NotInheritable Class ACaption
        Public Shared ReadOnly WhatToDoNext As String = Pelvera.Windows.Application.UI.WizardNavigationTypes.Next
        Public Shared ReadOnly WhatToDoBack As String = Pelvera.Windows.Application.UI.WizardNavigationTypes.Back
        Public Shared ReadOnly WhatToDoFinish As String = Pelvera.Windows.Application.UI.WizardNavigationTypes.Finish
    End Class

    Friend NotInheritable Class ListTaskTypeConstants
        Public Const GetUpdateListItemTask As String = NameOf(GetUpdateListItemTask)
        Public Const StopGetUpdateListItemTask As String = NameOf(StopGetUpdateListItemTask)
        Public Const GetUpdateSPQuery As String = NameOf(GetUpdateSPQuery)
    End Class

    Friend NotInheritable Class ActionTypeConstants
        Public Const GetUpdateListItem As String = NameOf(GetUpdateListItem)
        Public Const StopGetUpdateListItem As String = NameOf(StopGetUpdateListItem)
        Public Const CreateSPQuery As String = NameOf(CreateSPQuery)
        Public Const UpdateSPQuery As String = NameOf(UpdateSPQuery)
        Public Const StopUpdateSPQuery As String = NameOf(StopUpdateSPQuery)
    End Class

End Namespace
