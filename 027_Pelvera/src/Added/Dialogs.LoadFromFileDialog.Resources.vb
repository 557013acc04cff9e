' The resource strings LoadFromFileDialog (Pelvera/Dockit/UIManagement/Dialogs) reads as Resources.<name>: no resource
' file of the first commit holds them (in this namespace the bare name would bind to 010's empty global Resources
' namespace). Placeholders, their own names; the two extensions, compared with a file name, are the extensions.
Namespace Pelvera.Dockit.UIManagement.Dialogs
    Friend NotInheritable Class Resources
        Private Sub New()
        End Sub
        Friend Shared ReadOnly Property ArgumentError As String
            Get
                Return NameOf(ArgumentError)
            End Get
        End Property
        Friend Shared ReadOnly Property ContentTypeColumn As String
            Get
                Return NameOf(ContentTypeColumn)
            End Get
        End Property
        Friend Shared ReadOnly Property ContentTypeMapping As String
            Get
                Return NameOf(ContentTypeMapping)
            End Get
        End Property
        Friend Shared ReadOnly Property ContentTypeMappingNotValid As String
            Get
                Return NameOf(ContentTypeMappingNotValid)
            End Get
        End Property
        Friend Shared ReadOnly Property DocitTitle As String
            Get
                Return NameOf(DocitTitle)
            End Get
        End Property
        Friend Shared ReadOnly Property DocumentTypeLogSource As String
            Get
                Return NameOf(DocumentTypeLogSource)
            End Get
        End Property
        Friend Shared ReadOnly Property ErrorMessage As String
            Get
                Return NameOf(ErrorMessage)
            End Get
        End Property
        Friend Shared ReadOnly Property ExceptionMUPopulatingCompositeColumns As String
            Get
                Return NameOf(ExceptionMUPopulatingCompositeColumns)
            End Get
        End Property
        Friend Shared ReadOnly Property FetchingDetailsFromMetadataMessage As String
            Get
                Return NameOf(FetchingDetailsFromMetadataMessage)
            End Get
        End Property
        Friend Shared ReadOnly Property ListsByRefColumn As String
            Get
                Return NameOf(ListsByRefColumn)
            End Get
        End Property
        Friend Shared ReadOnly Property LoadFromMetaDataDialogLabelMsg As String
            Get
                Return NameOf(LoadFromMetaDataDialogLabelMsg)
            End Get
        End Property
        Friend Shared ReadOnly Property LoadFromMetaDataDialogLabelMsgContentTypes As String
            Get
                Return NameOf(LoadFromMetaDataDialogLabelMsgContentTypes)
            End Get
        End Property
        Friend Shared ReadOnly Property MappingUsersNotValid As String
            Get
                Return NameOf(MappingUsersNotValid)
            End Get
        End Property
        Friend Shared ReadOnly Property MetadataFileSelectorDialog As String
            Get
                Return NameOf(MetadataFileSelectorDialog)
            End Get
        End Property
        Friend Shared ReadOnly Property UserDetailsMapping As String
            Get
                Return NameOf(UserDetailsMapping)
            End Get
        End Property
        Friend Shared ReadOnly Property UserListsByRefColumn As String
            Get
                Return NameOf(UserListsByRefColumn)
            End Get
        End Property
        Friend Shared ReadOnly Property UserNameColumn As String
            Get
                Return NameOf(UserNameColumn)
            End Get
        End Property
        Friend Shared ReadOnly Property xls_extension As String
            Get
                Return ".xls"
            End Get
        End Property
        Friend Shared ReadOnly Property xlsx_extension As String
            Get
                Return ".xlsx"
            End Get
        End Property
    End Class
End Namespace
