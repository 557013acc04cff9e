' Written (declared in no file): the base class that TaskWizards.FileExportTask (the publish wizard's task) names through
' Imports AppHost. FileExportTask uses none of its members, so it has none.
Namespace AppHost
    Public MustInherit Class TaskBase
    End Class
End Namespace
