' The mapping file viewer's (Dialogs/MappingFileViewerDialog) string-table members that no file of the first
' commit declares: each returns its own name as a placeholder.
Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

    Friend Module MappingFileViewerTexts
        Friend ReadOnly Property _ShowMetadataTitleForm_LoadUpdate_Text As String
            Get
                Return NameOf(_ShowMetadataTitleForm_LoadUpdate_Text)
            End Get
        End Property
        Friend ReadOnly Property _ShowMetadataTitleForm_LoadBrowse_Text As String
            Get
                Return NameOf(_ShowMetadataTitleForm_LoadBrowse_Text)
            End Get
        End Property
        Friend ReadOnly Property _ShowMetadataTitleForm_FormClosed As String
            Get
                Return NameOf(_ShowMetadataTitleForm_FormClosed)
            End Get
        End Property
        Friend ReadOnly Property _DockIT_AllList_UI_Management_ErrorId_Unknown As String
            Get
                Return NameOf(_DockIT_AllList_UI_Management_ErrorId_Unknown)
            End Get
        End Property
    End Module

End Namespace
