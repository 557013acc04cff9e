' The metadata-file dialog's (Pelvera/Dockit/UIManagement/Dialogs/LoadFromFileDialog) resource table, which no file
' holds: placeholders, each member its own name. In the dialogs' namespace, a bare "Resources" is this table (no other
' built file of the namespace reads another).
Namespace Pelvera.Dockit.UIManagement.Dialogs

    Public NotInheritable Class Resources
        Public Shared ReadOnly Property [ArgumentError]() As String
            Get
                Return NameOf([ArgumentError])
            End Get
        End Property
        Public Shared ReadOnly Property [ContentTypeColumn]() As String
            Get
                Return NameOf([ContentTypeColumn])
            End Get
        End Property
        Public Shared ReadOnly Property [ContentTypeMapping]() As String
            Get
                Return NameOf([ContentTypeMapping])
            End Get
        End Property
        Public Shared ReadOnly Property [ContentTypeMappingNotValid]() As String
            Get
                Return NameOf([ContentTypeMappingNotValid])
            End Get
        End Property
        Public Shared ReadOnly Property [DocitTitle]() As String
            Get
                Return NameOf([DocitTitle])
            End Get
        End Property
        Public Shared ReadOnly Property [DocumentTypeLogSource]() As String
            Get
                Return NameOf([DocumentTypeLogSource])
            End Get
        End Property
        Public Shared ReadOnly Property [ErrorMessage]() As String
            Get
                Return NameOf([ErrorMessage])
            End Get
        End Property
        Public Shared ReadOnly Property [ExceptionMUPopulatingCompositeColumns]() As String
            Get
                Return NameOf([ExceptionMUPopulatingCompositeColumns])
            End Get
        End Property
        Public Shared ReadOnly Property [FetchingDetailsFromMetadataMessage]() As String
            Get
                Return NameOf([FetchingDetailsFromMetadataMessage])
            End Get
        End Property
        Public Shared ReadOnly Property [ListsByRefColumn]() As String
            Get
                Return NameOf([ListsByRefColumn])
            End Get
        End Property
        Public Shared ReadOnly Property [LoadFromMetaDataDialogLabelMsg]() As String
            Get
                Return NameOf([LoadFromMetaDataDialogLabelMsg])
            End Get
        End Property
        Public Shared ReadOnly Property [LoadFromMetaDataDialogLabelMsgContentTypes]() As String
            Get
                Return NameOf([LoadFromMetaDataDialogLabelMsgContentTypes])
            End Get
        End Property
        Public Shared ReadOnly Property [MappingUsersNotValid]() As String
            Get
                Return NameOf([MappingUsersNotValid])
            End Get
        End Property
        Public Shared ReadOnly Property [MetadataFileSelectorDialog]() As String
            Get
                Return NameOf([MetadataFileSelectorDialog])
            End Get
        End Property
        Public Shared ReadOnly Property [UserDetailsMapping]() As String
            Get
                Return NameOf([UserDetailsMapping])
            End Get
        End Property
        Public Shared ReadOnly Property [UserListsByRefColumn]() As String
            Get
                Return NameOf([UserListsByRefColumn])
            End Get
        End Property
        Public Shared ReadOnly Property [UserNameColumn]() As String
            Get
                Return NameOf([UserNameColumn])
            End Get
        End Property
        Public Shared ReadOnly Property [xls_extension]() As String
            Get
                Return NameOf([xls_extension])
            End Get
        End Property
        Public Shared ReadOnly Property [xlsx_extension]() As String
            Get
                Return NameOf([xlsx_extension])
            End Get
        End Property
    End Class

End Namespace
