' The other version's wizard documents, as its pages cast them: a page's wizard context
' (SourceModels.WizardContext) is read as an ApplicationHost.DocumentWithMacro, a project's current
' document (SourceModels.SourceProject.GetCurrentDocument) is an ApplicationHost.DocumentBase, and a
' fill-in document (ApplicationHost.Document) is read as a DocumentWithMacro too. Members are added
' as the pages that use them come into the build.
Namespace ApplicationHost

    Public Class DocumentBase
    End Class

    Public Class Document
        Inherits DocumentBase
    End Class

    Public Class DocumentWithMacro
        Inherits Document

        ''' <summary>The wizard action the document was opened for.</summary>
        Public Property ActionName() As String = String.Empty

    End Class

End Namespace
