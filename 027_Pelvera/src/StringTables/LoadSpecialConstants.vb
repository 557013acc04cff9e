' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public NotInheritable Class LoadSpecialConstants
        Public Shared Function [FolderAndSubFolders](ParamArray args As Object()) As String
            Return NameOf([FolderAndSubFolders])
        End Function
        Public Shared Function [FolderFilesOnly](ParamArray args As Object()) As String
            Return NameOf([FolderFilesOnly])
        End Function
        Public Shared Function [FolderNone](ParamArray args As Object()) As String
            Return NameOf([FolderNone])
        End Function
        Public Shared Function [FolderTraversalNone](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalNone])
        End Function
        Public Shared Function [SubFoldersOnly](ParamArray args As Object()) As String
            Return NameOf([SubFoldersOnly])
        End Function
        Public Shared Function [TraversalFolderAndSubFolders](ParamArray args As Object()) As String
            Return NameOf([TraversalFolderAndSubFolders])
        End Function
        Public Shared Function [TraversalFolderFilesOnly](ParamArray args As Object()) As String
            Return NameOf([TraversalFolderFilesOnly])
        End Function
        Public Shared Function [TraversalFolderNone](ParamArray args As Object()) As String
            Return NameOf([TraversalFolderNone])
        End Function
        Public Shared Function [TraversalSubFoldersOnly](ParamArray args As Object()) As String
            Return NameOf([TraversalSubFoldersOnly])
        End Function
    End Class
End Namespace
