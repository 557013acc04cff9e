' The two calls by which the designer of a wizard page sets the page's banner texts, written from
' those designers: the description (the longer text, set before the page's name) and the title
' (set after it). They set the WizardViews page's Description and Title.
Imports System.Runtime.CompilerServices

Namespace WizardViews

    Friend Module WizardPageText

        <Extension()>
        Friend Sub __n7fc9f99984959c3a45b80cfe(ByVal view As FormView, ByVal description As String)
            view.SetDescription(description)
        End Sub

        <Extension()>
        Friend Sub BYMBGZ(ByVal view As FormView, ByVal title As String)
            view.SetHeading(title)
        End Sub

    End Module

End Namespace
