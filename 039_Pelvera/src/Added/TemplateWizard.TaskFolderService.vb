' What ActivityLogExport.TaskFolderService (the mapping templates window's task service: copy a task, the tasks that use
' a template) names and no file holds. Its other version, ActivityLogReports/TaskOperations.vb, names the members:
' GetRootPath = CredentialHelper.GetRootPath (the tasks folder), GetConnection; ITaskFolderBase stands where that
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
        Public Shared Function GetRootPath() As String
            Return TaskManagerBase.TasksFolderPath
        End Function

        ''' <summary>GetConnection: the store keeps its settings in folders and holds no open connection (Nothing).</summary>
        Public Function GetConnection() As IDisposable
            Return Nothing
        End Function

    End Class

End Namespace

' The process name the export template wizard's template page (ExportTemplateWizard TemplateSettingsPage) reads from
' its status updater's event: the key the run was started with.
Namespace WizardViews

    Partial Public Class StatusEventArgs

        Public ReadOnly Property ProcessName() As String
            Get
                Return Key
            End Get
        End Property

    End Class

End Namespace

' The template folders the export template wizard's template page (ExportTemplateWizard TemplateSettingsPage) lists and
' writes its default templates to: part 035's template folders, where the mapping templates window keeps them.
Namespace Contracts

    Partial Public NotInheritable Class CredentialHelper

        Public Shared Function ImportColumnMappingFilePath() As String
            Return TaskManagerBase.ColumnMappingFolderPath
        End Function

        Public Shared Function ImportUserMappingFilePath() As String
            Return TaskManagerBase.UserMappingFolderpath
        End Function

        Public Shared Function ImportDomainMappingFilePath() As String
            Return TaskManagerBase.DomainMappingFolderPath
        End Function

        Public Shared Function ImportUserPermissionMappingFilePath() As String
            Return TaskManagerBase.PermissionMappingFolderPath
        End Function

        Public Shared Function ImportListCreationOptionTemplateFilePath() As String
            Return TaskManagerBase.ListCreationOptionFolderPath
        End Function

    End Class

End Namespace
