' App2.TaskSettings2: the other version's name of the importer's task model. It is 010's
' Pelvera.Dockit.Importing.Model.TaskSettings (tables, reading, saving), which it inherits; the
' members below are those its callers in 027 use and 010's model names otherwise.
Namespace App2

    Public Class TaskSettings2
        Inherits Pelvera.Dockit.Importing.Model.TaskSettings

        Public Sub New(ByVal taskname As String, ByVal type As String)
            MyBase.New(taskname, type)
        End Sub

        Public Sub New(ByVal taskname As String, ByVal type As String, ByVal tasksettingspath As String)
            MyBase.New(taskname, type, tasksettingspath)
        End Sub

    End Class

End Namespace
