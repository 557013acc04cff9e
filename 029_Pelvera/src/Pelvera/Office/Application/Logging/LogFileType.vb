Namespace Pelvera.Office.Application.Logging

    ''' <summary>
    ''' Log file type.
    ''' </summary>
    Public Enum LogFileType
        ''' <summary>
        ''' Text log.
        ''' </summary>
        Text = 0
        ''' <summary>
        ''' Xml based log.
        ''' </summary>
        Xml = 1
    End Enum

End Namespace
