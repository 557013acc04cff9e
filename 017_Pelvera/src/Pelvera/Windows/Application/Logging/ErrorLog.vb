Imports System.Runtime.InteropServices


Namespace Pelvera.Windows.Application.Logging

    ''' <summary>
    ''' Contains static methods used for creating and closing <see cref="IErrorLogWriter"/>
    ''' instances. The class also provide a static property to maintain
    ''' a static global instance of <see cref="IErrorLogWriter"/>.
    ''' </summary>
    Public NotInheritable Class ErrorLog

        ''' <summary>
        ''' Returns a global instance of <see cref="IErrorLogWriter"/> implementing
        ''' type (including  <see cref="TextErrorLogWriter"/>). 
        ''' <remarks>
        ''' This  will be useful if we want to use a global instance of 
        ''' <see cref="TextErrorLogWriter"/> for accessing from different forms in the application.
        ''' </remarks>
        ''' </summary>
        Public Shared Property ActiveErrorLogWriter() As IErrorLogWriter
            Get
                ' Stays Nothing until CreateErrorLogWriter runs or a caller assigns a writer.
                Return _errorLogWriter
            End Get
            Set(ByVal value As IErrorLogWriter)
                _errorLogWriter = value
            End Set
        End Property
        Private Shared _errorLogWriter As IErrorLogWriter

        ''' <summary>
        ''' Creates <see cref="TextErrorLogWriter"/> instance
        ''' that writes error log to a text file.
        ''' </summary>
        ''' <param name="fileType">One of the <see cref="LogFileType"/></param>
        ''' <returns>
        ''' Returns an <see cref="IErrorLogWriter"/> instance if the method successfuly
        ''' create a writer instance, otherwise returns null.
        ''' </returns>
        Public Shared Function CreateErrorLogWriter(ByVal fileType As LogFileType) As IErrorLogWriter
            ' Return a text file log writer.            
            _errorLogWriter = New TextErrorLogWriter()
            ' Every call builds a new TextErrorLogWriter and replaces the shared instance. The
            ' previous writer is not disposed here.
            Return _errorLogWriter
        End Function

        ''' <summary>
        ''' Disposes the <seealso cref="IErrorLogWriter"></seealso> object. 
        ''' This call will allow writer implementation class (if any) to dispose any other 
        ''' managed or unmanaged resources they holded.
        ''' </summary>
        ''' <param name="errorLogWriter">The <seealso cref="IErrorLogWriter"></seealso> object to be closed.</param>
        ''' <returns>Return true if the <see cref="IErrorLogWriter"/> instance close successfully,
        ''' otherwise returns false.</returns>
        Public Shared Function CloseErrorLogWriter(ByVal errorLogWriter As IErrorLogWriter) As Boolean
            Dim flReturn As Boolean = False
            Dim writer As TextErrorLogWriter

            ' A Nothing argument returns False without raising an error.
            If errorLogWriter IsNot Nothing Then
                Try
                    ' A writer of any other type makes this cast throw. The exception is caught
                    ' and reported as False.
                    writer = DirectCast(errorLogWriter, TextErrorLogWriter)
                    writer.Dispose()
                    writer = Nothing
                    ' Only the parameter copy is cleared. ActiveErrorLogWriter keeps its
                    ' reference, so callers must reset it themselves.
                    errorLogWriter = Nothing
                    flReturn = True
                Catch ex As Exception
                    flReturn = False
                End Try
            End If
            Return flReturn
        End Function
    End Class
End Namespace
