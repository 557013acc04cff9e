' The application host under the names that the export wizard pages (App\Export\Ui, ExportTemplateWizard) log
' through, declared nowhere: each accessor is the application's active error log writer (part 017's ErrorLog),
' which writes the page's messages and gives the product name.
Imports Pelvera.Windows.Application.Logging

Namespace ApplicationServices

    Public NotInheritable Class AppHost

        Private Sub New()
        End Sub

        Public Shared Function GetInstance() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

        Public Shared Function Instance() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

        Public Shared Function Logger() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

        Public Shared Function GetLogger() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

        Public Shared Function GetErrorLogWriter() As IErrorLogWriter
            Return ErrorLog.ActiveErrorLogWriter
        End Function

    End Class

End Namespace
