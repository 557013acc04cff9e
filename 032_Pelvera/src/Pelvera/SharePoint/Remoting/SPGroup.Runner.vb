' A group of a web as part 018's group migration (TaskRunnerCore.MigratePermissions/.UserGroups) finds it by name (missing from the first
' commit): the migrator reads the web's groups through their model (SPUserGroup) and hands them on as SPGroup.
Namespace Pelvera.SharePoint.Remoting
    Partial Public Class SPGroup

        ''' <summary>The web's group with the name, id, description and owner of its group model.</summary>
        Public Shared Function FromUserGroup(ByVal web As SPWeb, ByVal group As SPUserGroup) As SPGroup
            Dim id As Integer
            Dim ownerId As Integer
            Integer.TryParse(group.ID, id)
            Integer.TryParse(group.OwnerID, ownerId)
            Return New SPGroup(web, New Schema.XGroup(id, group.Name, group.Description, ownerId, group.OwnerIsUser))
        End Function

    End Class
End Namespace
