' Written: the account that the site page (SiteWizard/SiteConnectionView) sets on its host once it has connected and that
' the items page (SiteWizard/ItemUpdateView) reads, as its twin TaskWizard/TaskWizardForm holds it. TaskWizardForm2 is the
' host that opens the pages' navigator (SetupTaskNavigator) for the list item update task.
Namespace TaskWizard

    Partial Public Class TaskWizardForm2

        Friend Property Credential() As System.Net.ICredentials

    End Class

End Namespace
