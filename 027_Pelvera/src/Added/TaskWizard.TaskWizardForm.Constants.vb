' The task types TaskWizardForm.Load tells apart (no file holds them; values are their own names). Nested in the form,
' the one class that reads them: a TaskWizard.Constants type would make every bare "Constants" ambiguous with
' Microsoft.VisualBasic.Constants in the files that see the project import TaskWizard. Built with the form.
Namespace TaskWizard
    Partial Friend Class TaskWizardForm

        Private NotInheritable Class Constants
            Public Const SourceADSingle As String = NameOf(SourceADSingle)
            Public Const SourceADMutiple As String = NameOf(SourceADMutiple)
            Public Const SourceSharePointWorkspace As String = NameOf(SourceSharePointWorkspace)
            ''' <summary>A copy of a task: the form drops its first character to get the copied task's type.</summary>
            Public Const DestinationSharePointSite As String = NameOf(DestinationSharePointSite)
            Public Const DestinationOfSharePointWorkspace As String = NameOf(DestinationOfSharePointWorkspace)
        End Class

    End Class
End Namespace
