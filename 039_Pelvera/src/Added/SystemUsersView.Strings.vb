' The system users page's string table (placeholders: each text is its own name).

Namespace Pelvera.XPlica.UIManagement.Wizards

    ''' <summary>The pages' string table.</summary>
    Friend NotInheritable Class ResourceStrings
        Public Shared Function [ColumnMappingView_ExceptionMethod_Template_Envt_load]() As String
            Return NameOf([ColumnMappingView_ExceptionMethod_Template_Envt_load])
        End Function
        Public Shared Function [DefaultComments]() As String
            Return NameOf([DefaultComments])
        End Function
        Public Shared Function [DefaultContentTyp]() As String
            Return NameOf([DefaultContentTyp])
        End Function
        Public Shared Function [DiscussionBoardLastUpdatedDate]() As String
            Return NameOf([DiscussionBoardLastUpdatedDate])
        End Function
        Public Shared Function [NullString]() As String
            Return NameOf([NullString])
        End Function
        Public Shared Function [PermissionRole_Contribute]() As String
            Return NameOf([PermissionRole_Contribute])
        End Function
        Public Shared Function [PermissionRole_LimitedAccess]() As String
            Return NameOf([PermissionRole_LimitedAccess])
        End Function
        Public Shared Function [PermissionRole_ReadOnly]() As String
            Return NameOf([PermissionRole_ReadOnly])
        End Function
        Public Shared Function [PermissionRole_RestrictedRead]() As String
            Return NameOf([PermissionRole_RestrictedRead])
        End Function
        Public Shared Function [ProcessedByUserString]() As String
            Return NameOf([ProcessedByUserString])
        End Function
        Public Shared Function [ProcessedDateString]() As String
            Return NameOf([ProcessedDateString])
        End Function
        Public Shared Function [ProcessedUserString]() As String
            Return NameOf([ProcessedUserString])
        End Function
        Public Shared Function [SharePointPermission_Contribute]() As String
            Return NameOf([SharePointPermission_Contribute])
        End Function
        Public Shared Function [SharePointPermission_LimitedAccess]() As String
            Return NameOf([SharePointPermission_LimitedAccess])
        End Function
        Public Shared Function [SharePointPermission_ReadOnly]() As String
            Return NameOf([SharePointPermission_ReadOnly])
        End Function
        Public Shared Function [SharePointPermission_RestrictedRead]() As String
            Return NameOf([SharePointPermission_RestrictedRead])
        End Function
        Public Shared Function [TaskDefinitionWizardColumnMapperDefaultMetadataSettings]() As String
            Return NameOf([TaskDefinitionWizardColumnMapperDefaultMetadataSettings])
        End Function
        Public Shared Function [TaskDefinitionWizardSystemUserViewExceptionMethod]() As String
            Return NameOf([TaskDefinitionWizardSystemUserViewExceptionMethod])
        End Function
        Public Shared Function [TaskDefinitionWizardSystemUserViewExceptionSource]() As String
            Return NameOf([TaskDefinitionWizardSystemUserViewExceptionSource])
        End Function
    End Class

End Namespace
