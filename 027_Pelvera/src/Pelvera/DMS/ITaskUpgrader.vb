Namespace Pelvera.DMS
    ''' <summary>
    ''' Upgrades saved import and update tasks from an older settings location; implemented by
    ''' Pelvera.Dockit.UIManagement.TaskUpgrader. ReportTable receives one row per upgraded task.
    ''' </summary>
    Public Interface ITaskUpgrader
        Property ReportTable() As DataTable
        Function UpgradeTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String) As Boolean
        Function UpgradeTaskNamingRule(ByVal taskConfigFolder As String) As Boolean
        Function UpgradeLatestVersionTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal sourcetasksettingspath As String, ByVal sourcetasksPath As String) As Boolean
    End Interface
End Namespace
