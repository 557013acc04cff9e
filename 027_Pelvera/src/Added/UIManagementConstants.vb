' Written from their caller (Pelvera/Dockit/UIManagement/Dialogs/ShowMetadataForm): the names of the processes the
' form starts on its progress updater and handles itself, its status texts, and the column names it reads. The first
' commit holds neither module; per BUILD.md each value is its own name (the process names only need to differ).
Namespace Pelvera.Dockit.UIManagement
    Public Module UIManagementConstants
        Public Const PROCESS_RECORD_COUNT_UPDATE As String = "PROCESS_RECORD_COUNT_UPDATE"
        Public Const PROCESS_PREVIOUS_PAGE As String = "PROCESS_PREVIOUS_PAGE"
        Public Const PROCESS_NEXT_PAGE As String = "PROCESS_NEXT_PAGE"
        Public Const PROCESS_CALCULATE_TOTAL_FILE_SIZE As String = "PROCESS_CALCULATE_TOTAL_FILE_SIZE"
        Public Const STATUS_LOADING_RECORD_COUNT As String = "STATUS_LOADING_RECORD_COUNT"
        Public Const STATUS_LOADING_VALUES As String = "STATUS_LOADING_VALUES"
    End Module

    Public Module DocumentConstants
        Public Const COL_CONTENT_ITEM_LOGO_SRC As String = "COL_CONTENT_ITEM_LOGO_SRC"
        Public Const DOC_FILE_SOURCE_COLUMN As String = "DOC_FILE_SOURCE_COLUMN"
    End Module
End Namespace
