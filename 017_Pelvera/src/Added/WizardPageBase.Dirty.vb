Namespace WizardFramework

''' <summary>
''' Dirty(True), as 027's task-wizard navigators (TaskWizard2) call it on the pages that read a changed page's
''' choices: the page loads its values again (UpdateView) the next time it is shown.
''' </summary>
Partial Public Class WizardPageBase

    Public Sub Dirty(ByVal value As Boolean)
        If value Then IsLoaded = False
    End Sub

    ''' <summary>
    ''' MarkDirty(True), as 027's navigator set PageSets/DocumentSourceWizard calls it where its twins call Dirty(True).
    ''' (WizardViews.FormView's MarkDirty(showErrors), the recheck 015's navigators call on their FormView pages, is another.)
    ''' </summary>
    Public Shadows Sub MarkDirty(ByVal value As Boolean)
        Dirty(value)
    End Sub

End Class

End Namespace
