' Written from its callers (022's Wizards/TaskWizardManager, 039's IncrementalUpdateSettings and its own
' TaskWizardManager, 027's Wizard/Pages/MappingPage): in 027, the lowest project all of them see.
Namespace Pelvera.DMS

    ''' <summary>
    ''' Opens the mapping-template manager on a configuration type and set. The wizard's launcher hands it in
    ''' (TaskWizardManager.TemplateMgr); IncrementalUpdateSettings keeps one.
    ''' </summary>
    Public Interface ITemplateManager
        Sub Launch(ByVal configType As Integer, ByVal setType As Integer, Optional ByVal templateName As String = "")
    End Interface

End Namespace
