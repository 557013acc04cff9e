' What the publish wizard's run page (ExportWizard.TaskRunView: runs the task in-process, then "View Task Log" opens
' MetadataViewer.TaskActivityForm) calls and no file holds, written from the page and its designer:
'  - its designer's components container; FormCurrentView, the page's view name (017's FormView.ViewName, the key the
'    navigator addresses the page by); ViewHelp, its help topic (usynL.WizardPageBase.HelpString);
'  - ExportWizard.ViewResources.RunTaskView: the run page's view name (a string table no file holds; placeholder, its
'    own name).
' Out of the build with the page until the run and log classes it creates (ActivityLogExport.ExportProgressForm,
' ActivityLogEntry, ActivityLogReport2) build.
Namespace ExportWizard

    Partial Class TaskRunView

        Private components As System.ComponentModel.IContainer

        Public Property FormCurrentView() As String
            Get
                Return ViewName
            End Get
            Set(ByVal value As String)
                ViewName = value
            End Set
        End Property

        Public Property ViewHelp() As String
            Get
                Return HelpString
            End Get
            Set(ByVal value As String)
                HelpString = value
            End Set
        End Property

    End Class

    Public NotInheritable Class ViewResources

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property RunTaskView() As String = NameOf(RunTaskView)

    End Class

End Namespace
