' The new-profile dialog's (Dialogs/ProfileDialog) string-table member that no file of the first commit
' declares: it returns its own name as a placeholder.
Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

    Friend Module ProfileDialogTexts
        Friend ReadOnly Property SPAN As String
            Get
                Return NameOf(SPAN)
            End Get
        End Property
    End Module

End Namespace
