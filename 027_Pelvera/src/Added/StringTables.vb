' String-table members that 027's files call and no file holds. Per BUILD.md each returns its own name (placeholder).
Namespace Pelvera.DocKIT.AllList
    Partial Public NotInheritable Class Languages
        Public NotInheritable Class English
            Public Shared Function MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_NUMBER_FIELD() As String
                Return NameOf(MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_NUMBER_FIELD)
            End Function
            Public Shared Function MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_MUTIPLE_TEXTLINE_FIELD() As String
                Return NameOf(MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_MUTIPLE_TEXTLINE_FIELD)
            End Function
            Public Shared Function MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_CHOICE_FIELD() As String
                Return NameOf(MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_CHOICE_FIELD)
            End Function
        End Class
    End Class
End Namespace

Namespace My.Resources
    ''' <summary>String resources of the folder-traversal choices (FolderTraversalDialog), not in the resource file.</summary>
    Friend Module FolderTraversalResources
        Friend ReadOnly Property FullFolderStructure() As String
            Get
                Return NameOf(FullFolderStructure)
            End Get
        End Property
        Friend ReadOnly Property ItemsOnly() As String
            Get
                Return NameOf(ItemsOnly)
            End Get
        End Property
        Friend ReadOnly Property FoldersOnly() As String
            Get
                Return NameOf(FoldersOnly)
            End Get
        End Property
        Friend ReadOnly Property TopLevelItemsAndSubFolders() As String
            Get
                Return NameOf(TopLevelItemsAndSubFolders)
            End Get
        End Property
        Friend ReadOnly Property NoFolderTraversal() As String
            Get
                Return NameOf(NoFolderTraversal)
            End Get
        End Property
    End Module
End Namespace

Namespace My.Resources
    ''' <summary>String resources of the save-template dialog (SaveTemplateDialog), not in the resource file.</summary>
    Friend Module TemplateDialogResources
        Friend ReadOnly Property TEMPLATENAME_VALIDATIONERROR() As String
            Get
                Return NameOf(TEMPLATENAME_VALIDATIONERROR)
            End Get
        End Property
        Friend ReadOnly Property MseasyTitle() As String
            Get
                Return NameOf(MseasyTitle)
            End Get
        End Property
        Friend ReadOnly Property TEMPLATELENGTH_VALIDATION() As String
            Get
                Return NameOf(TEMPLATELENGTH_VALIDATION)
            End Get
        End Property
        Friend ReadOnly Property INVALIDFILENAME() As String
            Get
                Return NameOf(INVALIDFILENAME) & " {0}"
            End Get
        End Property
        Friend ReadOnly Property DUPLICATENAME_ERROR() As String
            Get
                Return NameOf(DUPLICATENAME_ERROR)
            End Get
        End Property
        Friend ReadOnly Property SUFFIX() As String
            Get
                Return NameOf(SUFFIX)
            End Get
        End Property
    End Module
End Namespace

Namespace Pelvera.Dockit.UIManagement.Extensions
    ''' <summary>Names that the copy-template dialog (CopyTemplateDialog) checks and logs under.</summary>
    Public Module TemplateConstants
        ' The default template's name: SaveTemplateDialog rejects the same name as the literal "Default".
        Public Const IMPORTSETTING_TEMPLATETEXT_DEFAULTTEMPLATE As String = "Default"
        Public Const IMPORTSETTING_PRIVATETEMPLATETEXT_DEFAULTTEMPLATE As String = "IMPORTSETTING_PRIVATETEMPLATETEXT_DEFAULTTEMPLATE"
        Public Const LOG_COMPONENT_DIALOG_COPY_TEMPLATE As String = "LOG_COMPONENT_DIALOG_COPY_TEMPLATE"
        Public Const SEV_FAILED_TO_COPY_DESTINATION_TEMPLATE_IMPORT As String = "SEV_FAILED_TO_COPY_DESTINATION_TEMPLATE_IMPORT"
    End Module
End Namespace

Namespace My.Resources
    Public NotInheritable Class GeneralResouce
        Public Shared Function ExceptionLogTag() As String
            Return NameOf(ExceptionLogTag)
        End Function
    End Class
End Namespace

Namespace My.Resources
    ''' <summary>String resources of the wizard pages (Wizard/Pages), not in the resource file; each returns its own name.</summary>
    Friend Module WizardPageResources
        Friend ReadOnly Property ОбСтраницаПодключения() As String
            Get
                Return NameOf(ОбСтраницаПодключения)
            End Get
        End Property
    End Module
End Namespace

Namespace Localization
    ''' <summary>The task-type names the wizard pages compare with (FileVersionStatus); each returns its own name.</summary>
    Public NotInheritable Class Resources
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Windows_Task() As String
            Get
                Return NameOf(Windows_Task)
            End Get
        End Property
    End Class
End Namespace

Namespace My.Resources
    ''' <summary>String resources of the wizard's rules page (RulesPage), not in the resource file; each returns its own name.</summary>
    Friend NotInheritable Class Wizard
        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property RulesError() As String
            Get
                Return NameOf(RulesError)
            End Get
        End Property
    End Class

    Friend NotInheritable Class [Global]
        Private Sub New()
        End Sub

        Friend NotInheritable Class Commons
            Private Sub New()
            End Sub

            Friend Shared ReadOnly Property CommonError() As String
                Get
                    Return NameOf(CommonError)
                End Get
            End Property
        End Class
    End Class
End Namespace

Namespace My.Resources
    ''' <summary>String resources of the login dialog (SharePointConnection/LoginForm), not in the resource file; each returns its
    ''' own name. (017's My.Resources.Resource is Friend to 017.)</summary>
    Friend NotInheritable Class Resource
        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property BackSlash() As String
            Get
                Return NameOf(BackSlash)
            End Get
        End Property

        Friend Shared ReadOnly Property YourDescription() As String
            Get
                Return NameOf(YourDescription)
            End Get
        End Property

        Friend Shared ReadOnly Property YourSecret() As String
            Get
                Return NameOf(YourSecret)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrManadatoryField() As String
            Get
                Return NameOf(ErrManadatoryField)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardSlash() As String
            Get
                Return NameOf(ForwardSlash)
            End Get
        End Property

        Friend Shared ReadOnly Property CredentialsText() As String
            Get
                Return NameOf(CredentialsText)
            End Get
        End Property

        Friend Shared ReadOnly Property UserNameFormat() As String
            Get
                Return NameOf(UserNameFormat)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeCredentialsTitle() As String
            Get
                Return NameOf(ChangeCredentialsTitle)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeCredentialsText() As String
            Get
                Return NameOf(ChangeCredentialsText)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorSettingCombobox() As String
            Get
                Return NameOf(ErrorSettingCombobox)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorSettingComboboxDESCRIPTION() As String
            Get
                Return NameOf(ErrorSettingComboboxDESCRIPTION)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorCouldNotGetCredentials() As String
            Get
                Return NameOf(ErrorCouldNotGetCredentials)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentUser() As String
            Get
                Return NameOf(CurrentUser)
            End Get
        End Property

        Friend Shared ReadOnly Property ExplicitCredentials() As String
            Get
                Return NameOf(ExplicitCredentials)
            End Get
        End Property

        Friend Shared ReadOnly Property ProfileCredentials() As String
            Get
                Return NameOf(ProfileCredentials)
            End Get
        End Property
    End Class
End Namespace
