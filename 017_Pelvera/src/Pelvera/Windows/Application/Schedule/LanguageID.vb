Namespace Pelvera.Windows.Application.Schedule
    ''' <summary>
    ''' Windows language IDs that the dialogs compare with IErrorLogWriter.ProductLanguageCode.
    ''' </summary>
    Public Enum LanguageID
        JAPANESE = 1041
    End Enum
End Namespace
