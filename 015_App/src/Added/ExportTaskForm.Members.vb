' The field the export task navigator ExportTaskForm keeps its connected web in (its Web and Credential read it), which
' no file declares.
Namespace ExportTaskForms

    Partial Public Class ExportTaskForm

        Private webContext As SourceSiteContext

    End Class

End Namespace
