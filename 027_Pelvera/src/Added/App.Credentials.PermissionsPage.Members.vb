' What the other version's permissions page of the import wizard (App/Credentials/PermissionsPage) calls and no file
' holds, joined line by line as its built twin PermissionOptionsPage reads the same options (010's permission option
' values; the new names are 010 enum aliases next to the twin's):
' - WizardContext.getMigrationInfo(): the wizard's permission choices (the options the twin reads from the task's
'   PermissionsMappingOptions: a task's context - the task wizard hands the page its task - reads and writes them there,
'   any other context keeps them itself); getWeb = the permissions template (the page is disabled without one, as the
'   twin is); getSharePermissionTypeText = the chosen profile;
' - ProfileStore.GetSharePermissionData = the stored profiles (the twin's list, 016's ProfileManagerBase.GetProfiles);
' - GridPaintSuspender.SetThreadExecutionStateEx = the painting lock (020's GridView); LogManager.GetDefaultLogUtility =
'   the error log; the page's MigrationPageChanged (SetDirty).
Namespace SourceModels

    Partial Public Class WizardContext
        Private _migrationInfo As MigrationInfo

        Public Function getMigrationInfo() As MigrationInfo
            If _migrationInfo Is Nothing Then _migrationInfo = New MigrationInfo(If(Task Is Nothing, Nothing, Task.PermissionsMappingOptions))
            Return _migrationInfo
        End Function
    End Class

    ''' <summary>The wizard's permission choices: a task's PermissionsMappingOptions when the context is a task's (the
    ''' task wizard's ResultPage), else kept here.</summary>
    Public Class MigrationInfo
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions
        Private _web As String = String.Empty
        Private _grant As Pelvera.Dockit.GrantPermissionsOption
        Private _existing As Pelvera.Dockit.PermissionsExistingOptions
        Private _ntfs As Pelvera.Dockit.NTFSMappingOptions
        Private _assignment As Pelvera.Dockit.AssignmentOption
        Private _share As Pelvera.Dockit.SharePermissionsOptions
        Private _sharePermissionTypeText As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions)
            _options = options
        End Sub

        ''' <summary>The permissions template (the page is enabled with one, as its twin is).</summary>
        Public Function getWeb() As String
            If _options IsNot Nothing Then Return If(_options.PermissionsTemplateName, String.Empty)
            Return _web
        End Function

        Public Sub setWeb(ByVal value As String)
            If _options IsNot Nothing Then _options.PermissionsTemplateName = value Else _web = value
        End Sub

        Public Function getGrantPermissionOption() As Pelvera.Dockit.GrantPermissionsOption
            If _options IsNot Nothing Then Return _options.GrantUserPermissions
            Return _grant
        End Function

        Public Sub setGrantPermissionOption(ByVal value As Pelvera.Dockit.GrantPermissionsOption)
            If _options IsNot Nothing Then _options.GrantUserPermissions = value Else _grant = value
        End Sub

        Public Function getExistingPermissionsOption() As Pelvera.Dockit.PermissionsExistingOptions
            If _options IsNot Nothing Then Return _options.PermissionsExistingOptions
            Return _existing
        End Function

        Public Sub setExistingPermissionsOption(ByVal value As Pelvera.Dockit.PermissionsExistingOptions)
            If _options IsNot Nothing Then _options.PermissionsExistingOptions = value Else _existing = value
        End Sub

        Public Function getNTFSMappingOption() As Pelvera.Dockit.NTFSMappingOptions
            If _options IsNot Nothing Then Return _options.NTFSPermissionsMappingOptions
            Return _ntfs
        End Function

        Public Sub setNTFSMappingOption(ByVal value As Pelvera.Dockit.NTFSMappingOptions)
            If _options IsNot Nothing Then _options.NTFSPermissionsMappingOptions = value Else _ntfs = value
        End Sub

        Public Function getAssignmentOption() As Pelvera.Dockit.AssignmentOption
            If _options IsNot Nothing Then Return _options.AssignmentOption
            Return _assignment
        End Function

        Public Sub setAssignmentOption(ByVal value As Pelvera.Dockit.AssignmentOption)
            If _options IsNot Nothing Then _options.AssignmentOption = value Else _assignment = value
        End Sub

        Public Function getSharePermissionsOption() As Pelvera.Dockit.SharePermissionsOptions
            If _options IsNot Nothing Then Return _options.SharePermissionsOptions
            Return _share
        End Function

        Public Sub setSharePermissionsOption(ByVal value As Pelvera.Dockit.SharePermissionsOptions)
            If _options IsNot Nothing Then _options.SharePermissionsOptions = value Else _share = value
        End Sub

        ''' <summary>The chosen share permission profile.</summary>
        Public Function getSharePermissionTypeText() As String
            If _options IsNot Nothing Then Return If(_options.Profile, String.Empty)
            Return _sharePermissionTypeText
        End Function

        Public Sub setSharePermissionTypeText(ByVal value As String)
            If _options IsNot Nothing Then _options.Profile = value Else _sharePermissionTypeText = value
        End Sub
    End Class

End Namespace

Namespace ApplicationHost

    Partial Public Class ProfileStore
        Public Shared Function GetSharePermissionData() As String()
            Return Pelvera.DMS.ProfileManagerBase.GetProfiles(False)
        End Function
    End Class

    Public NotInheritable Class GridPaintSuspender
        Private Sub New()
        End Sub

        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock.</summary>
        Public Shared Sub SetThreadExecutionStateEx(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace

Namespace LoggerProvider

    Partial Public NotInheritable Class LogManager
        Public Shared Function GetDefaultLogUtility() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class

End Namespace

Namespace App.Credentials

    Partial Class PermissionsPage
        Private Sub MigrationPageChanged(ByVal changed As Boolean)
            SetDirty(changed)
        End Sub
    End Class

End Namespace
