' Lists the two log formats: plain text (0) and XML (1).
Namespace Pelvera.Windows.Application.Logging
    Public Enum LogFileType
        Text = 0
        Xml = 1
    End Enum
End Namespace
