' The search rule page's (App.Export.Forms.SearchRulePage) members that its code calls and no file holds: each edit
' of the search clears the page's error icons (as the site page's edits do, WizardViews.WizardPageBase.ClearError).
Namespace App.Export.Forms

Partial Friend Class SearchRulePage

    Private Sub ScheduleRecurrenceValue()
        ClearError()
    End Sub

End Class

End Namespace
