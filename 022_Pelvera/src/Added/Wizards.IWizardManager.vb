' Written from its implementer (Wizards/TaskWizardManager) and the pages that read the task back from their wizard
' (WizardBaseObject): the wizard manager's contract, which no file of the first commit declares.
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards

    Public Interface IWizardManager
        Property ApplicationPath() As String
        Property TaskName() As String
        Property TaskType() As String
        Property SubTaskType() As String
        Property IsNewTask() As Boolean
        Property Web() As Pelvera.SharePoint.Remoting.WebManagement.WebClient
        Property TemplateMgr() As Pelvera.DMS.ITemplateManager
        Function ShowWizard() As System.Windows.Forms.DialogResult
    End Interface
End Namespace
