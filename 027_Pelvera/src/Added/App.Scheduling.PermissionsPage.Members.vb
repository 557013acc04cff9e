' What the other version's permissions page (App/Scheduling/PermissionsPage) calls and no file holds, joined line by line
' as its built twin PermissionOptionsPage reads the same options of 010's model:
' - TaskSettings2.GetOptions(): the task's permission mapping options (010's PermissionsMappingOptions:
'   DestinationPath = PermissionsTemplateName, GrantPermissionsOption = GrantUserPermissions, PermissionsExistingOption =
'   PermissionsExistingOptions, NTFSMappingOption = NTFSPermissionsMappingOptions, AssignmentOption, SharePermissionsOption
'   = SharePermissionsOptions, ProfileName = Profile); its option values are 010 enum aliases next to the twin's;
' - ActivityDialogs.ProfileDialog: the profile dialog built in this project (039's, see App.vbproj);
'   Contracts.AccountValidator.GetProfileNames = 016's ProfileManagerBase.GetProfiles (the twin's list);
' - the page's SetDirtyData (IsDirty) and its page base's SetPageIcon (the banner icon's name its designer sets).
Namespace App.Scheduling

    Partial Class PermissionsPage
        Private Sub SetDirtyData(ByVal changed As Boolean)
            IsDirty = changed
        End Sub
    End Class

End Namespace

Namespace ActivityDialogs

    Friend Class ProfileDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.ProfileDialog
    End Class

End Namespace

Namespace Contracts

    Partial Public NotInheritable Class AccountValidator
        Private Sub New()
        End Sub

        Public Shared Function GetProfileNames(ByVal sortAsListed As Boolean) As String()
            Return Pelvera.DMS.ProfileManagerBase.GetProfiles(sortAsListed)
        End Function
    End Class

End Namespace

Namespace Controls2

    Partial Public Class WizardPageBase
        ''' <summary>The name of the page's banner icon (set by its designer).</summary>
        Protected Property PageIcon As String

        Protected Sub SetPageIcon(ByVal iconName As String)
            PageIcon = iconName
        End Sub
    End Class

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        Public Function GetOptions() As PermissionOptionsView
            Return New PermissionOptionsView(PermissionsMappingOptions)
        End Function

    End Class

    Partial Public Class PermissionOptionsView
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions)
            _options = options
        End Sub

        Public Function GetDestinationPath() As String
            Return _options.PermissionsTemplateName
        End Function

        Public Function GetGrantPermissionsOption() As Pelvera.Dockit.GrantPermissionsOption
            Return _options.GrantUserPermissions
        End Function

        Public Sub SetGrantPermissionsOption(ByVal value As Pelvera.Dockit.GrantPermissionsOption)
            _options.GrantUserPermissions = value
        End Sub

        Public Function GetPermissionsExistingOption() As Pelvera.Dockit.PermissionsExistingOptions
            Return _options.PermissionsExistingOptions
        End Function

        Public Sub SetPermissionsExistingOption(ByVal value As Pelvera.Dockit.PermissionsExistingOptions)
            _options.PermissionsExistingOptions = value
        End Sub

        Public Function GetNTFSMappingOption() As Pelvera.Dockit.NTFSMappingOptions
            Return _options.NTFSPermissionsMappingOptions
        End Function

        Public Sub SetNTFSMappingOption(ByVal value As Pelvera.Dockit.NTFSMappingOptions)
            _options.NTFSPermissionsMappingOptions = value
        End Sub

        Public Function GetAssignmentOption() As Pelvera.Dockit.AssignmentOption
            Return _options.AssignmentOption
        End Function

        Public Sub SetAssignmentOption(ByVal value As Pelvera.Dockit.AssignmentOption)
            _options.AssignmentOption = value
        End Sub

        Public Function GetSharePermissionsOption() As Pelvera.Dockit.SharePermissionsOptions
            Return _options.SharePermissionsOptions
        End Function

        Public Sub SetSharePermissionsOption(ByVal value As Pelvera.Dockit.SharePermissionsOptions)
            _options.SharePermissionsOptions = value
        End Sub

        Public Function GetProfileName() As String
            Return _options.Profile
        End Function

        Public Sub SetProfileName(ByVal value As String)
            _options.Profile = value
        End Sub
    End Class

End Namespace
