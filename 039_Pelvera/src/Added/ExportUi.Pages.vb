' What the export wizard's check-in options page (App\Export\Ui\CheckInOptionsPage) names and no file holds:
' - AppHost.Logger (and AppHost.GetInstance, as the content approval page names it): the log
'   it writes its failures to, the application's active error log writer (part 017's ErrorLog), as
'   ApplicationServices.AppHost's accessors give it (the pages' AppHost is this namespace);
' - XPlicaMessages: its string table; each member is a placeholder, its own name (hidden strings are not decoded).
Imports Pelvera.Windows.Application.Logging

Namespace AppHost

    Public Module PageLog

        Public Function Logger() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

        Public Function GetInstance() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

    End Module

End Namespace

Namespace App.Export.Ui

    Friend NotInheritable Class XPlicaMessages
        Public Shared ReadOnly Property [COLUMN_SPEC_FILE_PATH_COLUMN] As String = NameOf([COLUMN_SPEC_FILE_PATH_COLUMN])
        Public Shared ReadOnly Property [COMBOBOX_INIT_FAILURE] As String = NameOf([COMBOBOX_INIT_FAILURE])
        Public Shared ReadOnly Property [COMPLETE_DATE_TIME] As String = NameOf([COMPLETE_DATE_TIME])
        Public Shared ReadOnly Property [CORE_WEB_URL_STRING] As String = NameOf([CORE_WEB_URL_STRING])
        Public Shared ReadOnly Property [EMPTY_STRING] As String = NameOf([EMPTY_STRING])
        Public Shared ReadOnly Property [EXPORT_FILE_CHECK_IN_COMMENTS_TEXT] As String = NameOf([EXPORT_FILE_CHECK_IN_COMMENTS_TEXT])
        Public Shared ReadOnly Property [EXPORT_FILE_CHECK_IN_COMMENTS_TEXT_DGLMT_MESSAGE] As String = NameOf([EXPORT_FILE_CHECK_IN_COMMENTS_TEXT_DGLMT_MESSAGE])
        Public Shared ReadOnly Property [STRING_COL_FORMUALS] As String = NameOf([STRING_COL_FORMUALS])
        Public Shared ReadOnly Property [STRING_COL_PATH_FORMULA] As String = NameOf([STRING_COL_PATH_FORMULA])
        Public Shared ReadOnly Property [STRING_EC_COL_NAME] As String = NameOf([STRING_EC_COL_NAME])
        Public Shared ReadOnly Property [SYSTEM_MACRO_DATE_TIME] As String = NameOf([SYSTEM_MACRO_DATE_TIME])
        Public Shared ReadOnly Property [SYSTEM_MACRO_SITE_ID] As String = NameOf([SYSTEM_MACRO_SITE_ID])
        Public Shared ReadOnly Property [TASK_PROPERTY_MACROS_TOOLTIPS] As String = NameOf([TASK_PROPERTY_MACROS_TOOLTIPS])
        Public Shared ReadOnly Property [XPLICA_500_200] As String = NameOf([XPLICA_500_200])
        Public Shared ReadOnly Property [XPLICA_500_203] As String = NameOf([XPLICA_500_203])
        Public Shared ReadOnly Property [XPLICA_MACROS] As String = NameOf([XPLICA_MACROS])
    End Class

End Namespace
