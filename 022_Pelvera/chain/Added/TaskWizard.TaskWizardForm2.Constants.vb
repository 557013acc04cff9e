' Written (declared in no file): the names that TaskWizard/TaskWizardForm2 reads. ACaption holds the navigation values
' that its buttons hand to Navigate (the ones 017's NavigatorBase.Navigate compares with). The task types are the
' model's (023 ListManagement), as the host hands its type on to TaskSettings.TaskSettingsFactory, whose item list
' (UpdateItems, which the items page SiteWizard/ItemUpdateView shows) is made for those types only: the list item
' update and deletion tasks (their picked items) and the batch task (its lookup file). The action types are the
' names under which its host (WizardBase.ShowWizard) hands them in, each its own name.
Namespace TaskWizard

    Friend NotInheritable Class ACaption
        Public Shared ReadOnly WhatToDoNext As String = Pelvera.Windows.Application.UI.WizardNavigationTypes.Next
        Public Shared ReadOnly WhatToDoBack As String = Pelvera.Windows.Application.UI.WizardNavigationTypes.Back
        Public Shared ReadOnly WhatToDoFinish As String = Pelvera.Windows.Application.UI.WizardNavigationTypes.Finish
    End Class

    Friend NotInheritable Class ListTaskTypeConstants
        ' 023 ListManagement.AllListUpdatingTask, AllListDeletionTask, AllListUpdatingBatchMode (VB sees that class under
        ' both casings of its namespace, so their values stand here).
        Public Const GetUpdateListItemTask As String = "AllListUpdatingTask"
        Public Const StopGetUpdateListItemTask As String = "AllListDeletionTask"
        Public Const GetUpdateSPQuery As String = "AllListUpdatingBatchMode"
    End Class

    Friend NotInheritable Class ActionTypeConstants
        Public Const GetUpdateListItem As String = NameOf(GetUpdateListItem)
        Public Const StopGetUpdateListItem As String = NameOf(StopGetUpdateListItem)
        Public Const CreateSPQuery As String = NameOf(CreateSPQuery)
        Public Const UpdateSPQuery As String = NameOf(UpdateSPQuery)
        Public Const StopUpdateSPQuery As String = NameOf(StopUpdateSPQuery)
    End Class

End Namespace
