' The string tables the permission pages (Wizard/Pages/PermissionOptionsPage, MappingPage) read and that no file
' holds: placeholders, each member its own name (as string tables are written here).
Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Friend NotInheritable Class EncodedStrings
        Public Shared Function DefaultProfileText() As String
            Return NameOf(DefaultProfileText)
        End Function

        Public Shared Function LogSourceText() As String
            Return NameOf(LogSourceText)
        End Function

        Public Shared Function LogContextText() As String
            Return NameOf(LogContextText)
        End Function
    End Class

End Namespace

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    ''' <summary>The task type MappingPage hides its permission section for (a prefix of the task's type).</summary>
    Friend NotInheritable Class TasksNames
        Public Const RemediatePermissions As String = NameOf(RemediatePermissions)
    End Class

    Friend NotInheritable Class ErrorConstants
        Public Const MappingText As String = NameOf(MappingText)
        Public Const MappingPageText As String = NameOf(MappingPageText)
    End Class

    ''' <summary>The log category MappingPage writes its errors under.</summary>
    Friend NotInheritable Class LogType
        Public Const [Error] As String = NameOf([Error])
    End Class

    Friend NotInheritable Class ResourcesString
        Public Const sNone As String = NameOf(sNone)
    End Class

    ''' <summary>
    ''' The mapping page's status text while it loads the template lists (a placeholder, its own name). Here, in the
    ''' page's namespace, a bare "Resources" is this table (no other file of the namespace reads another).
    ''' </summary>
    Friend NotInheritable Class Resources
        Public Const LoadingTemplate As String = NameOf(LoadingTemplate)
    End Class

    Friend Module MappingPageTexts
        ''' <summary>The process that refills the template lists (MappingPage.processStatusUpdater).</summary>
        Public Const LoadMappingText As String = NameOf(LoadMappingText)
    End Module

    ''' <summary>
    ''' The template sets the mapping page's Load buttons open in the template manager (0, the manage button, opens it on
    ''' no set); the numbers of 039's written TaskWizardEnumLatest for the same sets.
    ''' </summary>
    Friend Enum TemplateTypeEnumeration
        Domain = 1
        User = 2
        Permission = 4
    End Enum

    ''' <summary>The template manager's mode (039's mapping view opens it with 1 from the same buttons).</summary>
    Friend Enum TemplateModeEnumeration
        ManageTemplates = 1
    End Enum

End Namespace
