Imports Pelvera.Windows.Application.UI

Namespace CleanupWizard
''' <summary>
''' Base of the cleanup wizard pages: a 017 FormView whose title and description the pages'
''' designers set through SetPanelTitle and SetPanelDescription.
''' </summary>
Friend Class WizardPage
    Inherits FormView

    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

    Protected Sub SetPanelTitle(ByVal panelTitle As String)
        Title = panelTitle
    End Sub

    Protected Sub SetPanelDescription(ByVal panelDescription As String)
        Description = panelDescription
    End Sub
End Class
End Namespace
