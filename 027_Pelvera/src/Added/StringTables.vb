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
