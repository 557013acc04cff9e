' The list updater's library (batch) wizard host, which no file of the first commit holds: written from its callers
' (Wizards/TaskWizardManager opens it for the library task type; the UpdateViews pages read WizardBaseObject from
' their form); the same frame as QuickUpdateTaskWizard, driven by BatchTaskNavigator.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Wizards
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.Navigators

Namespace Pelvera.DMS.AllList

    Public Class LibraryTaskWizard
        Inherits TaskWizardForm

        Protected Overrides Function CreateNavigator(ByVal settings As TaskSettings) As NavigatorBase
            Return New BatchTaskNavigator(ContainerPanel, settings)
        End Function
    End Class
End Namespace
