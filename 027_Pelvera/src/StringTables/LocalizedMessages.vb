' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public NotInheritable Class LocalizedMessages
        Public Shared Function [CaptionClearList](ParamArray args As Object()) As String
            Return NameOf([CaptionClearList])
        End Function
        Public Shared Function [ColumnManagerDialog_CaptionLoad](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerDialog_CaptionLoad])
        End Function
        Public Shared Function [ColumnManagerDialog_CaptionLoading](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerDialog_CaptionLoading])
        End Function
        Public Shared Function [CommonCaption_Task](ParamArray args As Object()) As String
            Return NameOf([CommonCaption_Task])
        End Function
        Public Shared Function [CommonMessages_Completed](ParamArray args As Object()) As String
            Return NameOf([CommonMessages_Completed])
        End Function
        Public Shared Function [UIManager_CaptionLoadColumnManager](ParamArray args As Object()) As String
            Return NameOf([UIManager_CaptionLoadColumnManager])
        End Function
    End Class
End Namespace
