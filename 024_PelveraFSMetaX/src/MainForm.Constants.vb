' Texts and values that MainForm reads and the first commit does not declare. Message and
' log texts are placeholders equal to their names; separators, formats and the values that
' other members set are given as the code that uses them needs.
Partial Public Class MainForm

#Region " Missing texts "

    Private Const CANCEL_BUTTON_MESSAGE As String = "CANCEL_BUTTON_MESSAGE"
    Private Const CLOSE_APPLICATION_ERROR_QUESTION_MESSAGE As String = "CLOSE_APPLICATION_ERROR_QUESTION_MESSAGE"
    Private Const CLOSE_APPLICATION_QUESTION As String = "CLOSE_APPLICATION_QUESTION"
    Private Const DuplicateSheetNameExists1Text As String = "DuplicateSheetNameExists1Text"
    Private Const DuplicateSheetNameExistsText As String = "DuplicateSheetNameExistsText"
    Private Const DuplicatedFolderNameWarningText As String = "DuplicatedFolderNameWarningText"
    Private Const ERROR_IN_DISPLAY_ERROR_LOG_FILE As String = "ERROR_IN_DISPLAY_ERROR_LOG_FILE"
    Private Const ERROR_IN_SETTING_FILTER As String = "ERROR_IN_SETTING_FILTER"
    Private Const ERROR_LOG_NOT_FOUND As String = "ERROR_LOG_NOT_FOUND"
    Private Const EXIT_APPLICATION_QUESTION As String = "EXIT_APPLICATION_QUESTION"
    Private Const EmptyMetdataFilenameWarningText As String = "EmptyMetdataFilenameWarningText"
    Private Const ErrorLogFilename As String = "ErrorLogFilename"
    Private Const ErrorOccuredTextDescription As String = "ErrorOccuredTextDescription"
    Private Const FOLDERPATH_ERROR_MESSAGE As String = "FOLDERPATH_ERROR_MESSAGE"
    Private Const FolderNameTextBoxEmptyWarningText As String = "FolderNameTextBoxEmptyWarningText"
    Private Const InvalidFolderNameErrorText As String = "InvalidFolderNameErrorText"
    Private Const InvalidMetadataFilenameErrorText As String = "InvalidMetadataFilenameErrorText"
    Private Const METADATAFOLDERPATH_ERROR_MESSAGE As String = "METADATAFOLDERPATH_ERROR_MESSAGE"
    Private Const METHOD_DISPLAY_ERROR_LOG_FILE As String = "METHOD_DISPLAY_ERROR_LOG_FILE"
    Private Const METHOD_SET_FILTER As String = "METHOD_SET_FILTER"
    Private Const MetadataExtractedMessageText As String = "MetadataExtractedMessageText"
    Private Const MetadataExtractionCanceledMessageText As String = "MetadataExtractionCanceledMessageText"
    Private Const MetadataExtractionStartedStatusMessage As String = "MetadataExtractionStartedStatusMessage"
    Private Const MethodError As String = "MethodError"
    Private Const NO_EXCEPTION_POLICY As String = "NO_EXCEPTION_POLICY"
    Private Const NewSheetNameContainsInvalidCharsWarningText As String = "NewSheetNameContainsInvalidCharsWarningText"
    Private Const NewSheetNameTextBoxEmptyWarningText As String = "NewSheetNameTextBoxEmptyWarningText"
    Private Const NoFolderSelectedMessageText As String = "NoFolderSelectedMessageText"
    Private Const OverwriteExistinMetadataFileWarningText As String = "OverwriteExistinMetadataFileWarningText"
    Private Const PromptTextForExportingFileListAfterCancelText As String = "PromptTextForExportingFileListAfterCancelText"
    Private Const PromptTextForExportingFileListText As String = "PromptTextForExportingFileListText"
    Private Const REMOVE_ALL_BUTTON_MESSAGE As String = "REMOVE_ALL_BUTTON_MESSAGE"
    Private Const RUNNING_EXTRACTION_MESSAGE As String = "RUNNING_EXTRACTION_MESSAGE"
    Private Const STRING_EMPTY_MESSAGE As String = "STRING_EMPTY_MESSAGE"
    Private Const SheetNameValidationErrorText As String = "SheetNameValidationErrorText"
    Private Const UnableToExtractMetadata As String = "UnableToExtractMetadata"
    Private Const UnableToExtractMetadataFileLogFilename As String = "UnableToExtractMetadataFileLogFilename"
    Private Const UnableToValidateSheetNameLogFilename As String = "UnableToValidateSheetNameLogFilename"
    Private Const UnableToValidateSheetNameText As String = "UnableToValidateSheetNameText"
    Private Const UnableToValidateSheetNameWarningText As String = "UnableToValidateSheetNameWarningText"
    Private Const ApplicationStartupPath As String = "ApplicationStartupPath"
    Private Const DEFAULT_METADATA_FILE_NAME As String = "DEFAULT_METADATA_FILE_NAME"
    Private Const DEFAULT_METADATA_FOLDER_NAME As String = "DEFAULT_METADATA_FOLDER_NAME"
    Private Const EXPORTLIST_7Z As String = "EXPORTLIST_7Z"
    Private Const EXPORTLIST_ALL As String = "EXPORTLIST_ALL"
    Private Const EXPORTLIST_ALL_ARCHIVE_FILES As String = "EXPORTLIST_ALL_ARCHIVE_FILES"
    Private Const EXPORTLIST_ALL_IMAGE_FILES As String = "EXPORTLIST_ALL_IMAGE_FILES"
    Private Const EXPORTLIST_ALL_MEDIA_FILES As String = "EXPORTLIST_ALL_MEDIA_FILES"
    Private Const EXPORTLIST_AOX As String = "EXPORTLIST_AOX"
    Private Const EXPORTLIST_ARJ As String = "EXPORTLIST_ARJ"
    Private Const EXPORTLIST_AVI As String = "EXPORTLIST_AVI"
    Private Const EXPORTLIST_AppImage As String = "EXPORTLIST_AppImage"
    Private Const EXPORTLIST_BMP As String = "EXPORTLIST_BMP"
    Private Const EXPORTLIST_DEFAULT As String = "EXPORTLIST_DEFAULT"
    Private Const EXPORTLIST_DOC As String = "EXPORTLIST_DOC"
    Private Const EXPORTLIST_DOCX As String = "EXPORTLIST_DOCX"
    Private Const EXPORTLIST_EXCEL As String = "EXPORTLIST_EXCEL"
    Private Const EXPORTLIST_GIF As String = "EXPORTLIST_GIF"
    Private Const EXPORTLIST_JP2 As String = "EXPORTLIST_JP2"
    Private Const EXPORTLIST_JPEG As String = "EXPORTLIST_JPEG"
    Private Const EXPORTLIST_JPF As String = "EXPORTLIST_JPF"
    Private Const EXPORTLIST_JPG As String = "EXPORTLIST_JPG"
    Private Const EXPORTLIST_Jar As String = "EXPORTLIST_Jar"
    Private Const EXPORTLIST_LZH As String = "EXPORTLIST_LZH"
    Private Const EXPORTLIST_MKV As String = "EXPORTLIST_MKV"
    Private Const EXPORTLIST_MOV As String = "EXPORTLIST_MOV"
    Private Const EXPORTLIST_MP3 As String = "EXPORTLIST_MP3"
    Private Const EXPORTLIST_MP4 As String = "EXPORTLIST_MP4"
    Private Const EXPORTLIST_MPEG As String = "EXPORTLIST_MPEG"
    Private Const EXPORTLIST_OGG As String = "EXPORTLIST_OGG"
    Private Const EXPORTLIST_P3F As String = "EXPORTLIST_P3F"
    Private Const EXPORTLIST_PCKG As String = "EXPORTLIST_PCKG"
    Private Const EXPORTLIST_PDF As String = "EXPORTLIST_PDF"
    Private Const EXPORTLIST_PDP As String = "EXPORTLIST_PDP"
    Private Const EXPORTLIST_PNG As String = "EXPORTLIST_PNG"
    Private Const EXPORTLIST_PPT As String = "EXPORTLIST_PPT"
    Private Const EXPORTLIST_PPTX As String = "EXPORTLIST_PPTX"
    Private Const EXPORTLIST_TIF As String = "EXPORTLIST_TIF"
    Private Const EXPORTLIST_TYPE_43 As String = "EXPORTLIST_TYPE_43"
    Private Const EXPORTLIST_TYPE_44 As String = "EXPORTLIST_TYPE_44"
    Private Const EXPORTLIST_TYPE_45 As String = "EXPORTLIST_TYPE_45"
    Private Const EXPORTLIST_TYPE_46 As String = "EXPORTLIST_TYPE_46"
    Private Const EXPORTLIST_WAV As String = "EXPORTLIST_WAV"
    Private Const EXPORTLIST_WMA As String = "EXPORTLIST_WMA"
    Private Const EXPORTLIST_WMV As String = "EXPORTLIST_WMV"
    Private Const EXPORTLIST_XAP As String = "EXPORTLIST_XAP"
    Private Const EXPORTLIST_XLSX As String = "EXPORTLIST_XLSX"
    Private Const EXPORTLIST_ZERO As String = "EXPORTLIST_ZERO"
    Private Const EXPORTLIST_ZIP As String = "EXPORTLIST_ZIP"
    Private Const EXPORTLIST_ZZP As String = "EXPORTLIST_ZZP"

#End Region

#Region " Missing values "

    Private Const STRING_EMPTY As String = ""
    ''' <summary>The separator the writer puts between the metadata file's name and format (ExportMetadataToFile).</summary>
    Private ReadOnly Property FileExtensionSeparator As String
        Get
            Return My.Resources._fstExtn
        End Get
    End Property
    Private ReadOnly Property FILE_EXTENSION_SEPARATOR As String
        Get
            Return My.Resources._fstExtn
        End Get
    End Property
    ''' <summary>The path separator that the folder name check looks for.</summary>
    Private Const Dot As String = "\"
    Private Const FolderSeparator As String = "\"
    ''' <summary>The error log lies in the metadata folder beside the metadata file.</summary>
    Private Const LOG_FOLDER_PATH As String = "\"
    Private Const VIEW_METHOD As String = "open"
    Private Const CSVFileFormat As String = "csv"
    Private Const TextFileFormat As String = "txt"
    Private Const ExcelFile2007Format As String = "xlsx"

    ''' <summary>
    ''' The process names that OnProcessStarted tells apart are the names the two StartProcess
    ''' calls pass: the folder scan (StartFolderProcessing) and the metadata file (ExportMetadataToFile).
    ''' </summary>
    Private ReadOnly Property TXT_METHOD() As String
        Get
            Return MetadataExtractionStartedStatusMessage
        End Get
    End Property

    Private ReadOnly Property DOC_METHOD() As String
        Get
            Return My.Resources._metadataFileCreationStarted
        End Get
    End Property

    ''' <summary>
    ''' The folder grid's columns and sub-folder values as the form's Load creates them.
    ''' </summary>
    Private ReadOnly Property FolderNameColumn() As DataGridViewColumn
        Get
            Return FoldersDataGridView.Columns(App.StringTable.FolderPathColumnName())
        End Get
    End Property

    Private ReadOnly Property RecurseColumn() As DataGridViewColumn
        Get
            Return FoldersDataGridView.Columns(App.StringTable.SubFolderOptionColumnName())
        End Get
    End Property

    Private ReadOnly Property YesText() As String
        Get
            Return App.StringTable.IncludeSubFoldersOption()
        End Get
    End Property

    Private ReadOnly Property NoText() As String
        Get
            Return App.StringTable.ExcludeSubFoldersOption()
        End Get
    End Property

#End Region

End Class
