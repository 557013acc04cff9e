' What part 018's group migration (TaskRunnerCore.MigratePermissions/.UserGroups) needs of a web that is not in the first commit: dropping
' the web's cached site groups and users, so that groups it has just created, changed or removed are read again.
Namespace Pelvera.SharePoint.Remoting
    Partial Public Class SPWeb

        ''' <summary>Drops the cached site groups and users; the next read loads them again.</summary>
        Public Sub ResetSiteGroups()
            _siteGroups = Nothing
            _siteUsers = Nothing
        End Sub

    End Class
End Namespace
