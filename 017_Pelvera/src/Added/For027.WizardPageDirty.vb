Namespace WizardFramework

''' <summary>
''' Dirty(True), as 027's task-wizard navigators (TaskWizard2) call it on the pages that read a changed page's
''' choices: the page loads its values again (UpdateView) the next time it is shown.
''' </summary>
Partial Public Class WizardPageBase

    Public Sub Dirty(ByVal value As Boolean)
        If value Then IsLoaded = False
    End Sub

End Class

End Namespace
