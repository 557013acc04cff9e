Option Strict On

Imports Pelvera.Windows.Application.UI

''' <summary>
''' Base of the installer's wizard pages: a 017 FormView that keeps the navigator it was made
''' for and whose heading and sub-heading the pages' designers set.
''' </summary>
Friend Class WizardPageBase
    Inherits FormView

    Protected m_Navigator As WizardNavigator
    ''' <summary>The pages' own components, which their Dispose releases.</summary>
    Protected components As System.ComponentModel.IContainer

    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

    Protected Sub SetPageHeading(ByVal heading As String)
        Title = heading
    End Sub

    Protected Sub SetPageSubHeading(ByVal subHeading As String)
        Description = subHeading
    End Sub
End Class
