' What the other version's mapping templates page (App/Scheduling/MappingWizardView: the domain, user and permission
' mapping templates of a task; its built twin is Wizard/Pages/MappingPage) calls and no file holds, joined as the twin
' reads the same options of 010's model:
' - TaskSettings2.GetMappingSettings(): the task's permission mapping options (PermissionOptionsView over 010's
'   PermissionsMappingOptions): DomainMapping = DomainTemplateName, UserMapping = UserTemplateName, PermissionMapping =
'   PermissionsTemplateName (the twin's three lists);
' - Contracts.ITaskSettings.GetSourceType(): the task's type (this version's tasks have no other source type; the page
'   hides its permission options for the other version's "SPC" sources);
' - GridHelper.SetCurrentDialogHwnd: the painting lock its sibling pages take at the same place (LockWindowPainting).
Namespace App2

    Partial Public Class TaskSettings2

        Public Function GetMappingSettings() As PermissionOptionsView
            Return GetOptions()
        End Function

        Public Function GetSourceType() As String Implements Contracts.ITaskSettings.GetSourceType
            Return TaskType
        End Function

    End Class

    Partial Public Class PermissionOptionsView

        Public Function GetDomainMapping() As String
            Return _options.DomainTemplateName
        End Function

        Public Sub SetDomainMapping(ByVal value As String)
            _options.DomainTemplateName = value
        End Sub

        Public Function GetUserMapping() As String
            Return _options.UserTemplateName
        End Function

        Public Sub SetUserMapping(ByVal value As String)
            _options.UserTemplateName = value
        End Sub

        Public Function GetPermissionMapping() As String
            Return _options.PermissionsTemplateName
        End Function

        Public Sub SetPermissionMapping(ByVal value As String)
            _options.PermissionsTemplateName = value
        End Sub

    End Class

End Namespace

Namespace Contracts

    Partial Public Interface ITaskSettings
        Function GetSourceType() As String
    End Interface

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub SetCurrentDialogHwnd(ByVal handle As IntPtr)
            LockWindowPainting(handle)
        End Sub

    End Class

End Namespace
