' Written (declared in no file): the task wizard contract that TaskWizard.TaskWizardLauncher implements and hands its
' setup dialogs. 021's Support.ITaskWizard has these members and IsNewTask, which the launcher does not implement, so
' only the members that the launcher implements are here.
Namespace AppHost
    Public Interface ITaskWizard
        Property ApplicationPath() As String
        Property TaskName() As String
        Property TaskType() As String
        Property SubTaskType() As String
        Function ShowWizard() As DialogResult
    End Interface
End Namespace
