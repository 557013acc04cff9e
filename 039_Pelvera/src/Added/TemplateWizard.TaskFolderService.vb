' What ActivityLogExport.TaskFolderService (the mapping templates window's task service: copy a task, the tasks that use
' a template) names and no file holds. Its other version, ActivityLogReports/TaskOperations.vb, names the members:
' MZdp3 = CredentialHelper.GetRootPath (the tasks folder), GUYpNZ = GetConnection; ITaskFolderBase stands where that
' version inherits TaskOperationsBase, and neither version calls a member of it.
Imports Pelvera.XPlica

Namespace ActivityLogExport

    ''' <summary>The task folder services' contract (TaskFolderService implements it; no caller uses a member).</summary>
    Public Interface ITaskFolderBase
    End Interface

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>GetRootPath: the folder that holds a folder per task.</summary>
        Public Shared Function MZdp3() As String
            Return TaskManagerBase.TasksFolderPath
        End Function

        ''' <summary>GetConnection: the store keeps its settings in folders and holds no open connection (Nothing).</summary>
        Public Function GUYpNZ() As IDisposable
            Return Nothing
        End Function

    End Class

End Namespace
