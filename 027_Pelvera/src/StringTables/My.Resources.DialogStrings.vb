' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class DialogStrings
        Public Shared Function [Cancel_Text](ParamArray args As Object()) As String
            Return NameOf([Cancel_Text])
        End Function
        Public Shared Function [DoNotImportFolderContentOption_Text](ParamArray args As Object()) As String
            Return NameOf([DoNotImportFolderContentOption_Text])
        End Function
        Public Shared Function [FolderTraversalDialog_BannerLabel_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_BannerLabel_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_BannerLabel_Text](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_BannerLabel_Text])
        End Function
        Public Shared Function [FolderTraversalDialog_CloseButton_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_CloseButton_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_CreateTopLevelFolderLabel_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_CreateTopLevelFolderLabel_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_CreateTopLevelFolderLabel_Text](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_CreateTopLevelFolderLabel_Text])
        End Function
        Public Shared Function [FolderTraversalDialog_DoNotImportFolderContentOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_DoNotImportFolderContentOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_FolderContentsPanel_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_FolderContentsPanel_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_IgnoreStructureOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_IgnoreStructureOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_ImportFullStructureOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_ImportFullStructureOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_ImportSubFoldersOnlyOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_ImportSubFoldersOnlyOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_ImportTopLevelOnlyOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_ImportTopLevelOnlyOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_NoToCreateOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_NoToCreateOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_OkButton_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_OkButton_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_Panel1_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_Panel1_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_Panel2_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_Panel2_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_Text](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_Text])
        End Function
        Public Shared Function [FolderTraversalDialog_YesToCreateOption_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_YesToCreateOption_Name])
        End Function
        Public Shared Function [FolderTraversalDialog_topfolderPanel_Name](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalDialog_topfolderPanel_Name])
        End Function
        Public Shared Function [FontFamily](ParamArray args As Object()) As String
            Return NameOf([FontFamily])
        End Function
        Public Shared Function [IgnoreStructureOption_Text](ParamArray args As Object()) As String
            Return NameOf([IgnoreStructureOption_Text])
        End Function
        Public Shared Function [ImportFullStructureOption_Text](ParamArray args As Object()) As String
            Return NameOf([ImportFullStructureOption_Text])
        End Function
        Public Shared Function [ImportSubFoldersOnlyOption_Text](ParamArray args As Object()) As String
            Return NameOf([ImportSubFoldersOnlyOption_Text])
        End Function
        Public Shared Function [ImportTopLevelOnlyOption_Text](ParamArray args As Object()) As String
            Return NameOf([ImportTopLevelOnlyOption_Text])
        End Function
        Public Shared Function [No_Text](ParamArray args As Object()) As String
            Return NameOf([No_Text])
        End Function
        Public Shared Function [Ok_Text](ParamArray args As Object()) As String
            Return NameOf([Ok_Text])
        End Function
        Public Shared Function [Yes_Text](ParamArray args As Object()) As String
            Return NameOf([Yes_Text])
        End Function
    End Class
End Namespace
