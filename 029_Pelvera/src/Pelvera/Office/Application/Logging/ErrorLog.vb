' Holds the one shared error log writer that other classes log through. The writer can be assigned
' directly, replaced by a new TextErrorLogWriter, or disposed through CloseErrorLogWriter. Closing
' a writer does not clear the shared reference, so ActiveErrorLogWriter keeps returning the
' disposed object until it is reassigned.
Imports Pelvera.Office.Application.Logging

Namespace Pelvera.Office.Application.Logging
    Public NotInheritable Class ErrorLog

        Private Shared Instance As IErrorLogWriter

        Public Shared Property ActiveErrorLogWriter() As IErrorLogWriter
            Get
                Return Instance
            End Get
            Set(ByVal Value As IErrorLogWriter)
                Instance = Value
            End Set
        End Property

        ''' <summary>
        ''' Replaces the shared writer with a new TextErrorLogWriter, leaving the previous one
        ''' undisposed, and returns that same instance.
        ''' </summary>
        Public Shared Function CreateErrorLogWriter(ByVal fileType As LogFileType) As IErrorLogWriter
            Instance = New TextErrorLogWriter
            Return Instance
        End Function

        ''' <summary>
        ''' Returns False for Nothing, or when the writer is not a TextErrorLogWriter, because the
        ''' cast then throws and is caught.
        ''' </summary>
        Public Shared Function CloseErrorLogWriter(ByVal errorLogWriter As IErrorLogWriter) As Boolean
            Dim successful As Boolean = False
            If Not errorLogWriter Is Nothing Then
                Try
                    Dim writer As TextErrorLogWriter = CType(errorLogWriter, TextErrorLogWriter)
                    writer.Dispose()
                    writer = Nothing
                    errorLogWriter = Nothing
                    successful = True
                Catch ex As Exception
                    successful = False
                End Try
            End If
            Return successful
        End Function

    End Class
End Namespace
