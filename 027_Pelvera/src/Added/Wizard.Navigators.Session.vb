' The session (WizardBaseObject) of the Wizard/Navigators wizards' host (Wizard.WizardContainer): the importer's task
' wizard session TaskWizard.TaskConfigurator (task name, type, application path, ISNewTask) – the same members as
' ITaskWizardSession, which no class implemented – joined here, with the template manager the launcher hands in.
' The navigators (BlankTaskNavigator, MetadataUpdationNavigator) are Friend: 006's commands create them.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.ActivityLogViewer")>

Namespace TaskWizard
    Partial Public Class TaskConfigurator
        Implements Pelvera.Dockit.UIManagement.Wizard.ITaskWizardSession

        Public Property TemplateMgr As Pelvera.DMS.ITemplateManager Implements Pelvera.Dockit.UIManagement.Wizard.ITaskWizardSession.TemplateMgr

        Private Property SessionTaskName As String Implements Global.DocumentTools.ITaskWizard.TaskName
            Get
                Return TaskName
            End Get
            Set(ByVal value As String)
                TaskName = value
            End Set
        End Property

        Private Property SessionApplicationPath As String Implements Global.DocumentTools.ITaskWizard.ApplicationPath
            Get
                Return ApplicationPath
            End Get
            Set(ByVal value As String)
                ApplicationPath = value
            End Set
        End Property

        Private Property SessionTaskType As String Implements Global.DocumentTools.ITaskWizard.TaskType
            Get
                Return TaskType
            End Get
            Set(ByVal value As String)
                TaskType = value
            End Set
        End Property

        Private Property SessionIsNewTask As Boolean Implements Global.DocumentTools.ITaskWizard.ISNewTask
            Get
                Return ISNewTask
            End Get
            Set(ByVal value As Boolean)
                ISNewTask = value
            End Set
        End Property

        Private Function SessionShowWizard() As DialogResult Implements Global.DocumentTools.ITaskWizard.ShowWizard
            Return ShowWizard()
        End Function
    End Class
End Namespace
