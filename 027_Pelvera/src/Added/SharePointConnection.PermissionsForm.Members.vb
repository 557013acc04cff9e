' What the other version's share-permission options dialog (SharePointConnection/PermissionsForm) calls and no file
' holds, joined as the built PermissionOptionsPage reads the same options of the task (010's PermissionsMappingOptions:
' SharePermissionsOption = SharePermissionsOptions, GrantPermissionsOption = GrantUserPermissions, ProfileName = Profile;
' the share assignment level is the options' LevelofAssignment, folder or list); its option values are 010 enum
' aliases; ProfileHelper.GetCredentialProfiles = the stored profiles.
Namespace ImportModel

    Partial Public Class ContentSource

        Public Function GetSettings() As PermissionSettingsView
            Return New PermissionSettingsView(PermissionsMappingOptions)
        End Function

    End Class

    Public Class PermissionSettingsView
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions)
            _options = options
        End Sub

        Public Function GetSharePermissionsOption() As Pelvera.Dockit.SharePermissionsOptions
            Return _options.SharePermissionsOptions
        End Function

        Public Sub SetSharePermissionsOption(ByVal value As Pelvera.Dockit.SharePermissionsOptions)
            _options.SharePermissionsOptions = value
        End Sub

        Public Function GetShareAssignmentLevel() As Pelvera.Dockit.SharePermissionAssignmentLevels
            If _options.LevelofAssignment = Pelvera.Dockit.LevelofAssignment.Folder Then
                Return Pelvera.Dockit.SharePermissionAssignmentLevels.Folder
            End If
            Return Pelvera.Dockit.SharePermissionAssignmentLevels.List
        End Function

        Public Sub SetShareAssignmentLevel(ByVal value As Pelvera.Dockit.SharePermissionAssignmentLevels)
            _options.LevelofAssignment = If(value = Pelvera.Dockit.SharePermissionAssignmentLevels.Folder, _
                Pelvera.Dockit.LevelofAssignment.Folder, Pelvera.Dockit.LevelofAssignment.List)
        End Sub

        Public Function GetGrantPermissionsOption() As Pelvera.Dockit.GrantPermissionsOption
            Return _options.GrantUserPermissions
        End Function

        Public Sub SetGrantPermissionsOption(ByVal value As Pelvera.Dockit.GrantPermissionsOption)
            _options.GrantUserPermissions = value
        End Sub

        Public Function GetProfileName() As String
            Return _options.Profile
        End Function

        Public Sub SetProfileName(ByVal value As String)
            _options.Profile = value
        End Sub
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ProfileHelper
        Public Shared Function GetCredentialProfiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function
    End Class

End Namespace
