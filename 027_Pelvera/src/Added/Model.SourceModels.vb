' SourceModels.WizardContext: the context that the other version's import wizard hands to each
' of its pages (App/Credentials, PageSets/DocumentSourceWizard, Dialogs/FileBrowserForm).
' The pages read it as an ApplicationHost.DocumentWithMacro (CheckOutOptionsPage, ExistingFileSettingsPage,
' DocumentStatusPanel). Members are added as the pages that use them come into the build.
Namespace SourceModels

    Public Class WizardContext
        Inherits ApplicationHost.DocumentWithMacro
    End Class

End Namespace
