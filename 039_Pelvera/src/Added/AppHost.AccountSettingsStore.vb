' The migrator UI's settings folders and account helpers (AppHost.AccountSettingsStore), declared nowhere in the first
' commit and written from its callers: the folders are those of part 035's TaskManagerBase, where the task runner
' (018's TaskRunnerCore) reads the proxy and agent settings back.
Imports Pelvera.DMS
Imports Pelvera.XPlica

Namespace AppHost

    Public NotInheritable Class AccountSettingsStore

        Private Sub New()
        End Sub

        ''' <summary>The configuration folder (proxy settings).</summary>
        Public Shared Function GetAppSettingsFolder() As String
            Return TaskManagerBase.ConfigFolderPath
        End Function

        ''' <summary>The configuration folder (agent server names and ports).</summary>
        Public Shared Function GetSettingsFolder() As String
            Return TaskManagerBase.ConfigFolderPath
        End Function

        ''' <summary>Splits "domain\user" (or "user@domain") of a profile name; False when it has no domain.</summary>
        Public Shared Function TryGetUserNameAndDomain(ByVal profileName As String, ByRef userName As String, ByRef domain As String) As Boolean
            Return ProfileManagerBase.SplitUserAndDomain(profileName, userName, domain)
        End Function

    End Class

End Namespace
