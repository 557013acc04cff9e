' The migrator UI's settings folders and account helpers (AppHost.AccountSettingsStore), declared nowhere in the first
' commit and written from its callers: the folders are those of part 035's TaskManagerBase, where the task runner
' (018's TaskRunnerCore) reads the proxy and agent settings back.
Imports Pelvera.DMS
Imports Pelvera.XPlica

Namespace AppHost

    Public NotInheritable Class AccountSettingsStore

        ''' <summary>The publish wizard's schedule page creates one (ExportWizard/AuthenticationSchedulePage.vb:111).</summary>
        Public Sub New()
        End Sub

        ''' <summary>The configuration folder (proxy settings).</summary>
        Public Shared Function GetAppSettingsFolder() As String
            Return TaskManagerBase.ConfigFolderPath
        End Function

        ''' <summary>The configuration folder (agent server names and ports).</summary>
        Public Shared Function GetSettingsFolder() As String
            Return TaskManagerBase.ConfigFolderPath
        End Function

        ''' <summary>The user's own data folder (the site dashboard's cache).</summary>
        Public Shared Function GetUserFolder() As String
            Return TaskManagerBase.CommonUserDataPath
        End Function

        ''' <summary>The folder the publish wizard saves a file into before opening it (FileExportTask.SaveStreamAndOpen):
        ''' the user's own data folder.</summary>
        Public Shared Function GetExportFolder() As String
            Return System.IO.Path.Combine(TaskManagerBase.CommonUserDataPath, "Export")
        End Function

        ''' <summary>The product instance name that the site activity service (004's ServiceHostController) puts in its
        ''' pipe address: the product's short name, else the program's file name.</summary>
        Public Shared Function GetXPlicaServiceName() As String
            Dim name As String = Pelvera.Windows.Application.Usage.Product.ShortName
            If String.IsNullOrEmpty(name) Then name = System.IO.Path.GetFileNameWithoutExtension(System.Windows.Forms.Application.ExecutablePath)
            Return name
        End Function

        ''' <summary>Splits "domain\user" (or "user@domain") of a profile name; False when it has no domain.</summary>
        Public Shared Function TryGetUserNameAndDomain(ByVal profileName As String, ByRef userName As String, ByRef domain As String) As Boolean
            Return ProfileManagerBase.SplitUserAndDomain(profileName, userName, domain)
        End Function

    End Class

End Namespace

' The template name check of the template name dialog (ActivityLogExport.TemplateNameDialog).
Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>Whether a new template may take this name though a template of that name was deleted before.
        ''' Deleting a template (MappingSettings.DeleteTemplate) removes its file and keeps no record of the name, so every
        ''' name that no saved template holds (checked before this) may be reused.</summary>
        Public Shared Function IsTemplateNameReusable(ByVal templateName As String) As Boolean
            Return True
        End Function

    End Class

End Namespace
