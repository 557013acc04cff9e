' SourceModels.WizardContext: the context that the other version's import wizard hands to each
' of its pages (App/Credentials, PageSets/DocumentSourceWizard, Dialogs/FileBrowserForm).
' Members are added as the pages that use them come into the build.
Namespace SourceModels

    Public Class WizardContext
    End Class

End Namespace
