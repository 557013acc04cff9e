' ImportModel.ContentSource: the other version's name of the importer's task model, constructed
' as 010's Pelvera.Dockit.Importing.Model.TaskSettings is (task name and type, optionally the
' settings path), whose tables, reading and saving it inherits.
Namespace ImportModel

    Public Class ContentSource
        Inherits Pelvera.Dockit.Importing.Model.TaskSettings

        Public Sub New(ByVal taskname As String, ByVal type As String)
            MyBase.New(taskname, type)
        End Sub

        Public Sub New(ByVal taskname As String, ByVal type As String, ByVal tasksettingspath As String)
            MyBase.New(taskname, type, tasksettingspath)
        End Sub

    End Class

    ''' <summary>The holder of a task's settings: the task wizard's pages (TaskWizard2).</summary>
    Public Interface ITaskSettingsOwner
        Property Tasksettings() As ContentSource
    End Interface

End Namespace
