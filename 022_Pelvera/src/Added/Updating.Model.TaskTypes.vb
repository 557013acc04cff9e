Namespace Pelvera.Dockit.AllList.Updating.Model

    ''' <summary>
    ''' Written from its caller (UpdateViews/LookupFileView; no file of the first commit holds it): the task types that
    ''' the update pages compare the task's TaskType with. A batch task is "Batch", as MappingLoadOption compares it.
    ''' </summary>
    Public NotInheritable Class TaskTypes
        Public Const Batch As String = "Batch"
    End Class

End Namespace
