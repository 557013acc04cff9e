Imports System.IO
Imports System.Threading
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Management

Namespace Pelvera.Windows.Application.Logging

    ''' <summary>
    ''' Provides methods for writing error log to a text file.
    ''' </summary>
    Friend Class TextErrorLogWriter
        Implements IErrorLogWriter, IDisposable

#Region " Private Variables "
        ''' <summary>
        ''' Closing the stream also releases the semaphore when signaling is on. The semaphore
        ''' handle is closed afterwards.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Close the StreamWriter object.
            CloseStreamWriter()
            ' This must run after CloseStreamWriter, because that method still uses the semaphore.
            CloseGatewayObjects()
        End Sub

        Private _errorLogPath As String
        Private _productName As String
        Private _productLongName As String
        Private _productVersion As String
        Private _productLanguageCode As Integer
        ''' <summary>
        ''' Signaling is off by default. While it is off, the named semaphore is created but is
        ''' never waited on or released.
        ''' </summary>
        Private _enableSignaling As Boolean = False
        ''' <summary>
        ''' Set this before ErrorLogPath, because the path setter creates the semaphore under this
        ''' name. Processes that use the same name share one gate.
        ''' </summary>
        Private _gatewaySignalName As String = String.Empty
        Private _logHeaders As ArrayList
        Private _logGateWay As Semaphore = Nothing
        Private _gatewayHeld As Boolean
        Private errorStream As FileStream
        Private errorStreamWriter As StreamWriter
        Private currentTime As DateTime
        Private formatString As String
        ''' <summary>
        ''' True once the current file is known to start with this product's header line. It decides
        ''' whether the file is appended to or truncated.
        ''' </summary>
        Private isHeaderAvailable As Boolean
        Private logFileMode As FileMode
        ''' <summary>
        ''' Used only by the ParamArray overload of WriteToLog, to serialise callers on this
        ''' instance.
        ''' </summary>
        Private _sync As New Object
#End Region

#Region " Constructor / Destructor "

        ''' <summary>
        ''' The constructor initializes the writer state. 
        ''' </summary>
        Friend Sub New()
            _errorLogPath = Nothing
            _productName = Nothing
            _productVersion = Nothing
            _logHeaders = Nothing
            errorStream = Nothing
            errorStreamWriter = Nothing
            currentTime = Nothing
            formatString = Nothing
            currentTime = DateTime.Now
            formatString = My.m.jg()
            isHeaderAvailable = False
            ' Stays CreateNew until an existing file's header has been confirmed.
            logFileMode = FileMode.CreateNew
        End Sub
#End Region

#Region " Properties "

        ''' <summary>
        ''' Gets the error log file path and error log file name.
        ''' </summary>
        Public ReadOnly Property ErrorLogFile() As String Implements IErrorLogWriter.ErrorLogFile
            Get
                ' Both ErrorLogPath and ProductName feed the file name, so changing either one
                ' points the writer at a different file.
                Return String.Format(My.m.jf(), ErrorLogPath, ProductName)
            End Get
        End Property

        ''' <summary>
        ''' Gets/sets the error log path information.
        ''' </summary>
        Public Property ErrorLogPath() As String Implements IErrorLogWriter.ErrorLogPath
            Get
                Return _errorLogPath
            End Get
            Set(ByVal value As String)
                Try
                    ' The comparison ignores case, so assigning the same path in a different case
                    ' does nothing.
                    If _errorLogPath Is Nothing OrElse (String.Compare(_errorLogPath, value, True) <> 0) Then
                        _errorLogPath = value
                        isHeaderAvailable = False
                        logFileMode = System.IO.FileMode.CreateNew
                        ' The semaphore is created first so that the trial open below is gated.
                        ' The open and close create the directory, the file and its header
                        ' immediately, so a bad path fails here rather than at the first write.
                        InitializeGatewayObjects()
                        OpenStreamWriter()
                        CloseStreamWriter()
                    End If
                Catch ex As HeaderCheckingFailedException
                    Throw
                Catch ex As Exception
                    Throw New FileOpenFailedException(ex.Message)
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the log headers.
        ''' </summary>
        Public Property LogHeaders() As ArrayList Implements IErrorLogWriter.LogHeaders
            Get
                If _logHeaders IsNot Nothing Then
                    ' Returns a shallow copy, so callers who add or remove entries do not change
                    ' what gets written.
                    Return DirectCast(_logHeaders.Clone(), ArrayList)
                End If
                Return Nothing
            End Get
            Set(ByVal value As ArrayList)
                ' Nothing is ignored and the current headers are kept. Replacing an existing list
                ' forces a header recheck, but the first assignment does not.
                If value IsNot Nothing Then
                    If _logHeaders IsNot Nothing Then
                        _logHeaders.Clear()
                        _logHeaders = DirectCast((value.Clone()), ArrayList)
                        isHeaderAvailable = False
                    Else
                        _logHeaders = New ArrayList(value)
                    End If
                End If
            End Set
        End Property

		Public Property EnableSignaling() As Boolean Implements IErrorLogWriter.EnableSignaling
			Get
				Return _enableSignaling
			End Get
			Set(ByVal value As Boolean)
				_enableSignaling = value
			End Set
		End Property

		Public Property GatewaySignalName() As String Implements IErrorLogWriter.GatewaySignalName
			Get
				Return _gatewaySignalName
			End Get
			Set(ByVal value As String)
				_gatewaySignalName = value
			End Set
		End Property

        ''' <summary>
        ''' Gets/sets the long name of the product.
        ''' </summary>
        Public Property ProductLongName() As String Implements IErrorLogWriter.ProductLongName
            Get
                Return _productLongName
            End Get
            Set(ByVal value As String)
                ' The long name and version make up the first header line. A file whose first line
                ' no longer matches is truncated on the next write.
                isHeaderAvailable = False
                _productLongName = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/sets the name of the product.
        ''' </summary>
        Public Property ProductName() As String Implements IErrorLogWriter.ProductName
            Get
                Return _productName
            End Get
            Set(ByVal value As String)
                ' The product name is part of the file name, so the header must be checked again.
                isHeaderAvailable = False
                _productName = value
            End Set
        End Property

		''' <summary>
		''' Gets/sets the code representing the language of the product.
		''' </summary>      
		Public Property ProductLanguageCode() As Integer Implements IErrorLogWriter.ProductLanguageCode
			Get
				Return _productLanguageCode
			End Get
			Set(ByVal value As Integer)
				_productLanguageCode = value
			End Set
		End Property

		''' <summary>
		''' Gets/sets the version number of the application.
		''' </summary>
		Public Property ProductVersion() As String Implements IErrorLogWriter.ProductVersion
			Get
				Return _productVersion
			End Get
			Set(ByVal value As String)
				isHeaderAvailable = False
				_productVersion = value
			End Set
		End Property

#End Region

#Region " private and public Methods "

        ''' <summary>
        ''' Writes the error message to the log file.
        ''' </summary>
        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean Implements IErrorLogWriter.WriteToLog
            Dim returnValue As Boolean = False
            Try
                ' Each entry opens, writes and closes the file. The file is never held between
                ' writes, so other processes can use it in between.
                OpenStreamWriter()
                If errorStreamWriter IsNot Nothing Then
                    Dim sb As New StringBuilder()
                    sb.AppendFormat(My.m.ja(), DateTime.Now, ChrW(9))
                    sb.AppendFormat(My.m.je(), moduleName, ChrW(9), functionName, ChrW(9), errorMessage)
                    errorStreamWriter.WriteLine(sb.ToString())
                    errorStreamWriter.Flush()
                    returnValue = True
                End If
            Catch ex As Exception
                Throw New LogEntryWritingFailedException(ex.Message)
            Finally
                ' Runs even when writing fails, so the file handle is freed and, with signaling
                ' on, the semaphore is released.
                CloseStreamWriter()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Writes the error message to the log file.
        ''' </summary>
        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean Implements IErrorLogWriter.WriteToLog
            Dim returnValue As Boolean = False
            Try
                OpenStreamWriter()
                If errorStreamWriter IsNot Nothing Then
                    ' Begin writing errors to the log file.
                    Dim outputBuilder As New StringBuilder()
                    outputBuilder.AppendFormat(My.m.ja(), DateTime.Now, ChrW(9))
                    outputBuilder.AppendFormat(My.m.jb(), moduleName, ChrW(9), functionName, ChrW(9))
                    ' If ex is Nothing, only the timestamp, module and function are written.
                    If ex IsNot Nothing Then
                        ' A null Source, Message or StackTrace is written as an empty field
                        ' instead of causing a throw.
                        outputBuilder.AppendFormat(My.m.jd(), IIf(ex.Source Is Nothing, "", ex.Source), ChrW(9), IIf(ex.Message Is Nothing, "", ex.Message), ChrW(9), If(ex.StackTrace Is Nothing, "", ex.StackTrace.Replace(My.m.fe(), My.m.bc())))
                    End If
                    errorStreamWriter.WriteLine(outputBuilder.ToString())
                    errorStreamWriter.Flush()
                    returnValue = True
                End If
            Catch exp As Exception
                Throw New LogEntryWritingFailedException(exp.Message)
            Finally
                CloseStreamWriter()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Writes the error messages to the log file.
        ''' </summary>
        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object) As Boolean Implements IErrorLogWriter.WriteToLog
            Dim returnValue As Boolean = False
            ' This overload serialises threads that share this instance. Across processes, only
            ' the semaphore orders writes, and only when signaling is enabled.
            SyncLock _sync
                Try
                    OpenStreamWriter()
                    If errorStreamWriter IsNot Nothing Then
                        ' Begin writing errors to the log file.
                        Dim outputBuilder As New StringBuilder()
                        outputBuilder.AppendFormat(My.m.ja(), DateTime.Now, ChrW(9))
                        outputBuilder.AppendFormat(My.m.jb(), moduleName, ChrW(9), functionName, ChrW(9))
                        ' Passing Nothing as the array writes only the timestamp, module and
                        ' function.
                        If errorMessages IsNot Nothing Then
                            For Each errorMessage As Object In errorMessages
                                ' A Nothing element is written as a fixed placeholder instead of
                                ' causing a throw.
                                outputBuilder.AppendFormat(My.m.jc(), If(errorMessage Is Nothing, My.m.bc(), errorMessage.ToString()), ChrW(9))
                            Next
                        End If
                        errorStreamWriter.WriteLine(outputBuilder.ToString())
                        errorStreamWriter.Flush()
                        returnValue = True
                    End If
                Catch ex As Exception
                    Throw New LogEntryWritingFailedException(ex.Message)
                Finally
                    CloseStreamWriter()
                End Try
            End SyncLock
            Return returnValue
        End Function

        ''' <summary>
        ''' Creates the gateway objects (Mutex/Semaphore) for safe
        ''' access from various applications or threads to read/write
        ''' on the physical file system file.
        ''' </summary>
        Private Function InitializeGatewayObjects() As Boolean
            Dim reserved As Boolean = True
            Dim boolVal As Boolean = False
            Try
                Dim semaphoreSecurity As New System.Security.AccessControl.SemaphoreSecurity()
                ' Grants the Everyone SID full control, so processes running under other accounts
                ' can open the same named semaphore.
                Dim sam As New System.Security.AccessControl.SemaphoreAccessRule(New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing), System.Security.AccessControl.SemaphoreRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)
                semaphoreSecurity.SetAccessRule(sam)

                ' Create a non-acquired semaphore with the name as "gatewaySignalName".
                _logGateWay = New System.Threading.Semaphore(1, 1, _gatewaySignalName, boolVal, semaphoreSecurity)
                reserved = True
            Catch ex As Exception
                ' The failure is swallowed. _logGateWay keeps its earlier value, or Nothing, and
                ' in that case no waiting happens.
                reserved = False
            End Try
            Return reserved
        End Function

        ''' <summary>
        ''' Releases the previously created gateway objects like Mutex/Semaphore
        ''' </summary>
        ''' <returns>Returns true if successfully completed the operation, otherwise false.</returns>
        Private Function CloseGatewayObjects() As Boolean
            Try
                Try
                    ' A failed release is ignored so that the handle is still closed.
                    If _gatewayHeld AndAlso _logGateWay IsNot Nothing Then
                        _gatewayHeld = False
                        _logGateWay.Release()
                    End If
                Catch ex As Exception
                End Try
                If _logGateWay IsNot Nothing Then
                    _logGateWay.Close()
                    _logGateWay = Nothing
                End If
            Catch ex As Exception
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Opens the log file if it exists or create the log file if it
        ''' does not exists.
        ''' </summary>
        ''' <remarks>The method also initializes the file header information,
        ''' like the application name and version.
        ''' </remarks>
        Private Sub OpenStreamWriter()
            Try
                ' Acquire the semaphore gateway object.
                If _enableSignaling AndAlso _logGateWay IsNot Nothing Then
                    ' Blocks with no timeout until the current holder releases. If the wait fails,
                    ' the failure is ignored and the open continues.
                    _gatewayHeld = _logGateWay.WaitOne()
                End If
            Catch ex As Exception
            End Try
            ' A newly created directory cannot contain the file, so the header must be written.
            If Not Directory.Exists(Me.ErrorLogPath) Then
                Directory.CreateDirectory(Me.ErrorLogPath)
                isHeaderAvailable = False
                logFileMode = FileMode.CreateNew
            End If
            ' Open the file if it exists or if it does not exists create it.
            If File.Exists(ErrorLogFile) Then
                If Not isHeaderAvailable Then
                    isHeaderAvailable = CheckLogFileHeaders()
                End If
                ' An existing file whose first line matches is appended to. Any other existing
                ' file is emptied and receives a fresh header.
                logFileMode = CType(IIf(isHeaderAvailable, FileMode.Append, FileMode.Truncate), FileMode)
            Else
                isHeaderAvailable = False
                logFileMode = FileMode.CreateNew
            End If
            ' FileShare.ReadWrite lets other handles stay open during the write. CreateNew throws
            ' if another process created the file after the Exists check.
            errorStream = New FileStream(ErrorLogFile, logFileMode, FileAccess.Write, FileShare.ReadWrite)
            ' If the error log stream is created.
            If errorStream IsNot Nothing Then
                errorStreamWriter = New StreamWriter(errorStream)
                ' If the error log stream writer is created and if the headers are not written already.
                If errorStreamWriter IsNot Nothing AndAlso Not isHeaderAvailable Then
                    ' Then write down all the headers.
                    WriteHeaders()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Closes all the streams and all the writers
        ''' it opened, after the write operation
        ''' </summary>
        Private Sub CloseStreamWriter()
            Try
                If errorStreamWriter IsNot Nothing Then
                    ' Close the stream writer object and dispose it.
                    errorStreamWriter.Close()
                    DirectCast(errorStreamWriter, IDisposable).Dispose()
                    errorStreamWriter = Nothing
                End If
                If errorStream IsNot Nothing Then
                    ' Close the stream object and dispose it.
                    errorStream.Close()
                    DirectCast(errorStream, IDisposable).Dispose()
                    errorStream = Nothing
                End If
                ' Release the semaphore gateway object if this writer holds it.
                If _gatewayHeld AndAlso _logGateWay IsNot Nothing Then
                    _gatewayHeld = False
                    _logGateWay.Release()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes the application name and version as the header of the file it created.
        ''' </summary>        
        Private Sub WriteHeaders()
            Dim cpuId As ManagementObject = Nothing
            Dim os As OperatingSystem = Nothing
            Dim query As SelectQuery = Nothing
            Dim search As ManagementObjectSearcher = Nothing
            If errorStreamWriter IsNot Nothing Then

                ' CheckLogFileHeaders compares against this line, so the two methods must build it
                ' from the same format and values.
                Dim softwareInstance As String = String.Format(My.m.il(), ProductLongName, ProductVersion)
                errorStreamWriter.WriteLine(My.m.im() & softwareInstance)
                os = Environment.OSVersion
                ' The platform, processor, custom header and closing lines are all written only
                ' when OSVersion is available.
                If os IsNot Nothing Then
                    errorStreamWriter.WriteLine(String.Format(My.m.io(), My.m.ip(), os.Platform.ToString()))
                    errorStreamWriter.WriteLine(String.Format(My.m.io(), My.m.iq(), os.Version.ToString()))
                    ' Where WMI cannot be queried (no WMI on this platform), the processor lines
                    ' are left out and the header is still completed.
                    Try
                    query = New SelectQuery(My.m.ir())
                    If query IsNot Nothing Then
                        search = New ManagementObjectSearcher(query)
                        If search IsNot Nothing Then
                            ' Each processor adds two lines. A failure on one processor is skipped
                            ' so that the header can still be completed.
                            For Each cpuId In search.Get()
                                Try
                                    If cpuId IsNot Nothing Then
                                        errorStreamWriter.WriteLine(String.Format(My.m.io(), My.m.iu(), cpuId.Item(My.m.iv()).ToString()))
                                        errorStreamWriter.WriteLine(String.Format(My.m.io(), My.m.iw(), cpuId.Item(My.m.ix()).ToString()))
                                    End If
                                Catch ex As Exception
                                Finally
                                    cpuId.Dispose()
                                    cpuId = Nothing
                                End Try
                            Next
                            search.Dispose()
                            search = Nothing
                        End If
                        query = Nothing
                    End If
                    Catch ex As Exception When TypeOf ex Is NotImplementedException OrElse TypeOf ex Is ManagementException
                    End Try
					Dim currentHeader As LogHeader = New LogHeader

                    If _logHeaders IsNot Nothing Then
                        ' Entries must be LogHeader values. Any other type throws during the
                        ' conversion, which fails the open.
                        For Each currentHeader In _logHeaders
                            errorStreamWriter.WriteLine(String.Format(My.m.iy(), currentHeader.HeaderName, currentHeader.HeaderValue))
                        Next
                    End If


                    ' After the closing header line, the flags switch to Append so that later
                    ' opens by this instance skip writing the header.
                    errorStreamWriter.WriteLine(My.m.iz())
                    isHeaderAvailable = True
                    logFileMode = FileMode.Append
                End If
            End If
        End Sub

        ''' <summary>
        ''' Checks for headers,if the stream reader reads a line,
        ''' then it compares it with the sofrware instance,checks
        ''' if that the first line is the header else it is not
        ''' </summary>
        Private Function CheckLogFileHeaders() As Boolean
            Dim ioStream As StreamReader = Nothing
            Dim returnValue As Boolean = False
            Dim currentLogBuffer As String = String.Empty
            Dim softwareInstance As String = String.Empty
            Try
                ' The reader is opened read-only and closed before the FileStream is created, so
                ' it never overlaps this writer's own handle.
                ioStream = New StreamReader(ErrorLogFile)
                If ioStream IsNot Nothing Then
                    currentLogBuffer = ioStream.ReadLine()
                    softwareInstance = String.Format(My.m.il(), ProductLongName, ProductVersion)
                    ' Both sides are trimmed and then compared ordinally with case sensitivity. An
                    ' empty file reads as Nothing and counts as having no header.
                    If currentLogBuffer IsNot Nothing AndAlso currentLogBuffer.Trim().Equals(softwareInstance.Trim()) Then
                        returnValue = True
                    Else
                        returnValue = False
                    End If
                End If
            Catch ex As Exception
                ' Any read failure becomes HeaderCheckingFailedException, which the ErrorLogPath
                ' setter passes on unchanged.
                Throw New HeaderCheckingFailedException(ex.Message)
            Finally
                If ioStream IsNot Nothing Then
                    ioStream.Close()
                    DirectCast(ioStream, IDisposable).Dispose()
                    ioStream = Nothing
                End If
            End Try
            Return returnValue
        End Function
#End Region
    End Class
End Namespace
