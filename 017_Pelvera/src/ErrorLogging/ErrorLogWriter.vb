Imports System.IO
Imports System.Management
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Text
Imports System.Threading
Imports Pelvera.Windows.Application.Logging

Namespace ErrorLogging
''' <summary>
''' Writes one line per error to ErrorLogPath\ProductNameErrorLog.txt and opens and closes the file
''' around every write. A file starts with a header whose first line holds the product long name and
''' version. An existing file whose first line differs is truncated and given a new header on the
''' next open.
''' </summary>
Friend Class ErrorLogWriter
    Implements IErrorLogWriter
    Implements IDisposable

#Region "Class Member Declarations"
    'Member variables to hold property values
    Private msErrorLogPath As String 'Error Log Path
    Private msProductName As String 'Short name of the product
    Private msProductLongName As String 'Long name of the product
    Private msProductVersion As String 'The product version
    Private miProductLanguageCode As Integer 'The product language
    Private mbEnableSignaling As Boolean = False 'Indicates whether signaling is enabled
    Private msGatewaySignalName As String = String.Empty 'Signal name
    Private mLogHeaders As ArrayList 'Logging header list 
    Private mglobalsemaphore As Semaphore = Nothing
    Private mbGlobalSemaphoreHeld As Boolean
    Private mfs As FileStream 'File stream pointing to the log file
    Private msw As StreamWriter 'Stream writer wrapping the file stream instance
    Private mdtLogDateTimeFormat As Date 'Date time format
    Private msErrorLogDateTimeFormat As String
    Private mbLogFileSizeExceedsThreshold As Boolean
    Private mOpenMode As FileMode
    Private mSyncLock As Object = New Object

#End Region

#Region "Constructors and Destructors"
    Friend Sub New()
        'Set member variables to null in order to obey Code FxCop rule
        Me.msErrorLogPath = Nothing
        Me.msProductName = Nothing
        Me.msProductVersion = Nothing
        Me.mLogHeaders = Nothing
        Me.mfs = Nothing
        Me.msw = Nothing
        Me.mdtLogDateTimeFormat = Nothing
        Me.msErrorLogDateTimeFormat = Nothing
        Me.mdtLogDateTimeFormat = Date.Now
        Me.msErrorLogDateTimeFormat = "MM/dd/yyyy HH:mm:ss"
        Me.mbLogFileSizeExceedsThreshold = False
        Me.mOpenMode = FileMode.CreateNew
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.CloseStream()
        Me.ReleaseGlobalLock()
    End Sub

#End Region

#Region "Property Declarations"
    Public ReadOnly Property ErrorLogFile() As String Implements IErrorLogWriter.ErrorLogFile
        Get
            ' Example: ErrorLogPath "C:\Logs" and ProductName "Abc" give
            ' "C:\Logs\AbcErrorLog.txt". A trailing backslash on the path is not removed.
            Return String.Format("{0}\{1}ErrorLog.txt", Me.ErrorLogPath, Me.ProductName)
        End Get
    End Property

    'Error log path property. Contains valid file name of the log
    Public Property ErrorLogPath() As String Implements IErrorLogWriter.ErrorLogPath
        Get
            Return msErrorLogPath
        End Get
        Set(ByVal Value As String)
            Try
                ' The comparison ignores case, so reassigning the same path in other casing does
                ' nothing. Set GatewaySignalName, EnableSignaling and the product properties
                ' before this, because the semaphore name and the header are taken from them here.
                If Not (Me.msErrorLogPath IsNot Nothing AndAlso String.Compare(Me.msErrorLogPath, Value, True) = 0) Then
                    Me.msErrorLogPath = Value
                    mbLogFileSizeExceedsThreshold = False
                    mOpenMode = FileMode.CreateNew
                    'Get the global lock if the signaling functionality is turned on
                    Me.GetGlobalLock()
                    ' Opening and closing at once creates the directory and file and writes the
                    ' header now, so a path that cannot be written fails in this setter.
                    Me.OpenStream()
                    Me.CloseStream()
                End If
            Catch heads As HeaderCheckingFailedException
                ' Header check failures pass through unchanged. Any other error becomes
                ' FileOpenFailedException carrying only the message text.
                Throw
            Catch ex As Exception
                'LoggerUtil doesn't support any locale. All error message
                'will be logged in English only. No exception handling is done
                'for this exception
                Throw New FileOpenFailedException(ex.Message)
            End Try

        End Set
    End Property

    'Returns a cloned collection of the header objects.
    'Cloning happens to prevent any client code from being able to manipulate the header collection except
    'through the APIs exposed by this class. This will avoid inadvertent tampering of log headers with the intent
    'of ensuring that log header data once logged by this class cannot be modified/deleted preventing any
    'auditing issues
    Public Property LogHeaders() As ArrayList Implements IErrorLogWriter.LogHeaders
        Get
            'Always return a cloned collection of the header collection.
            'This will ensure that no client code has the ability to reference the main header collection object
            'and will make any updates directly on it
            If Not Me.mLogHeaders Is Nothing Then
                ' Clone copies the list only; the LogHeader objects inside are the same instances
                ' held here.
                Return CType(Me.mLogHeaders.Clone, ArrayList)
            End If
            Return Nothing
        End Get
        Set(ByVal Value As ArrayList)
            ' Assigning Nothing is ignored and keeps the current headers. Items must be LogHeader
            ' objects, since WriteLogHeaders reads each entry as one.
            If Not (Value Is Nothing) Then
                'We are going to copy the header collection to our internal header collection 
                'by value.
                'However if the LogHeaders collection already has header objects, clear the 
                'collection 
                'and start fresh before copying over the Header collection
                If Not Me.mLogHeaders Is Nothing Then
                    Me.mLogHeaders.Clear()
                    Me.mLogHeaders = CType(Value.Clone, ArrayList)
                    ' Only replacing an existing list resets the flag; the first assignment leaves
                    ' it. Resetting forces the first line to be re-read on the next open. New
                    ' headers reach the file only when the header is rewritten, which happens when
                    ' that line no longer matches.
                    Me.mbLogFileSizeExceedsThreshold = False
                Else
                    Me.mLogHeaders = New ArrayList(Value)
                End If
            End If
        End Set
    End Property

    'Returns True to indicate that the product supports Signaling
    'Returns False to indicate that the product does not support Signaling
    Public Property EnableSignaling() As Boolean Implements IErrorLogWriter.EnableSignaling
        Get
            Return Me.mbEnableSignaling
        End Get
        Set(ByVal Value As Boolean)
            Me.mbEnableSignaling = Value
        End Set
    End Property

    'Returns the name of the signal to indicate to the log gateway that
    'a message needs to be logged to the log file
    Public Property GatewaySignalName() As String Implements IErrorLogWriter.GatewaySignalName
        Get
            Return Me.msGatewaySignalName
        End Get
        Set(ByVal Value As String)
            Me.msGatewaySignalName = Value
        End Set
    End Property

    Public Property ProductLongName() As String Implements IErrorLogWriter.ProductLongName
        Get
            Return Me.msProductLongName
        End Get
        Set(ByVal Value As String)
            'Ensure we recycle the file the next time a log is to be written
            Me.mbLogFileSizeExceedsThreshold = False
            ' Changing the long name, like ProductVersion, makes the next open truncate an
            ' existing file whose first line holds the old value.
            Me.msProductLongName = Value
        End Set
    End Property

    Public Property ProductName() As String Implements IErrorLogWriter.ProductName
        Get
            Return Me.msProductName
        End Get
        Set(ByVal Value As String)
            'Ensure we recycle the file the next time a log is to be written
            Me.mbLogFileSizeExceedsThreshold = False
            ' ProductName is part of the file name, so a new value switches to a different file
            ' instead of truncating the old one.
            Me.msProductName = Value
        End Set
    End Property

    'Returns the language code
    Public Property ProductLanguageCode() As Integer Implements IErrorLogWriter.ProductLanguageCode
        Get
            Return Me.miProductLanguageCode
        End Get
        Set(ByVal Value As Integer)
            Me.miProductLanguageCode = Value
        End Set
    End Property

    Public Property ProductVersion() As String Implements IErrorLogWriter.ProductVersion
        Get
            Return Me.msProductVersion
        End Get
        Set(ByVal Value As String)
            'Ensure we recycle the file the next time a log is to be written
            Me.mbLogFileSizeExceedsThreshold = False
            Me.msProductVersion = Value
        End Set
    End Property
#End Region

#Region "Function Declarations"

    ''' <summary>
    ''' Function logs the specified error message string to the log stream
    ''' </summary>
    ''' <param name="moduleName">Name of the object on which the error generated</param>
    ''' <param name="functionName">Name of the method which raised the error condition</param>
    ''' <param name="errorMessage">Error message to be logged</param>
    ''' <returns>True - logged successfully in log file, false, otherwise</returns>
    ''' <remarks></remarks>
    Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean Implements IErrorLogWriter.WriteToLog
        'Start off with a false value, set it to true after the first successful write to the log
        Dim IsSuccessful As Boolean = False
        Dim msLogEntry As StringBuilder
        Dim ex As Exception

        Try
            'Open the stream
            Me.OpenStream()
            If (Not Me.msw Is Nothing) Then
                'Create a log entry
                msLogEntry = New System.Text.StringBuilder()
                ' The date is padded to 20 columns and the module and function names to 40, each
                ' followed by a tab; longer values are not cut. The "/" and ":" in the format are
                ' replaced by the current culture's date and time separators.
                msLogEntry.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}{1}", Date.Now, ControlChars.Tab)
                msLogEntry.AppendFormat("{0,-40}{1}{2,-40}{3}{4}", moduleName, ControlChars.Tab, functionName, ControlChars.Tab, errorMessage)
                Me.msw.WriteLine(msLogEntry.ToString)
                Me.msw.Flush()
                ' OpenStream either throws or leaves msw set, so a failed write surfaces as the
                ' exception below rather than as a False result.
                IsSuccessful = True
            End If
        Catch ex
            ' Every failure, including file-open and header-check errors from OpenStream, is
            ' rethrown with only its message; the inner exception and stack trace are not kept.
            ' The Finally block still closes the file.
            Throw New LogEntryWritingFailedException(ex.Message)
            'We are handling this error due to the internationalization support. Only the first exception
            'is localized (if required). Therefore, LoggerUtil doesn't support internationalization
            'since multiple messages can occurr here if the user is trying to log multiple error messages.
            'We just throw the error and don't really send any error message in the exception object
        Finally
            'Close the log stream
            Me.CloseStream()
        End Try
        Return IsSuccessful
    End Function

    ''' <summary>
    ''' Function logs the specified Exception object to the log stream
    ''' </summary>
    ''' <param name="moduleName">Name of the object on which the error generated</param>
    ''' <param name="functionName">Name of the method which raised the error condition</param>
    ''' <param name="ex">Exception object indicating the error condition</param>
    ''' <returns>True - logged successfully in log file, false, otherwise</returns>
    ''' <remarks></remarks>
    Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean Implements IErrorLogWriter.WriteToLog
        'Start off with a false value, set it to true after the first successful write to the log
        Dim IsSuccessful As Boolean = False
        Dim msLogEntry As StringBuilder
        Dim e As Exception

        Try
            'Open the stream
            Me.OpenStream()
            'Create a log entryn
            If (Not Me.msw Is Nothing) Then
                msLogEntry = New StringBuilder()
                msLogEntry.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}{1}", Date.Now, ControlChars.Tab)
                msLogEntry.AppendFormat("{0,-40}{1}{2,-40}{3}", moduleName, ControlChars.Tab, functionName, ControlChars.Tab)
                If Not ex Is Nothing Then
                    ' Source, message and stack trace are separated by tabs. Line breaks in the
                    ' stack trace become spaces so the entry stays on one line. When ex is
                    ' Nothing, the entry ends after the function name.
                    msLogEntry.AppendFormat("{0}{1}{2}{3}{4}", IIf(ex.Source Is Nothing, "", ex.Source), ControlChars.Tab, IIf(ex.Message Is Nothing, "", ex.Message), ControlChars.Tab, If(ex.StackTrace Is Nothing, "", ex.StackTrace.Replace(ControlChars.NewLine, " ")))
                End If
                Me.msw.WriteLine(msLogEntry.ToString)
                Me.msw.Flush()
                IsSuccessful = True
            End If
        Catch e
            Throw New LogEntryWritingFailedException(e.Message)
            'We are handling this error due to the internationalization support. Only the first exception
            'is localized (if required). Therefore, LoggerUtil doesn't support internationalization
            'since multiple messages can occurr here if the user is trying to log multiple error messages.
            'We just throw the error and don't really send any error message in the exception object
        Finally
            'Close the log stream
            Me.CloseStream()
        End Try
        Return IsSuccessful
    End Function

    ''' <summary>
    ''' Logs the error string/Exception object to the log file.
    ''' </summary>
    ''' <param name="moduleName">Name of the object on which the error generated</param>
    ''' <param name="functionName">Name of the method which raised the error condition</param>
    ''' <param name="errorMessages">Error message/Exception object to be logged to file</param>
    ''' <returns>True - logged successfully in log file, false, otherwise</returns>
    ''' <remarks></remarks>
    Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object) As Boolean Implements IErrorLogWriter.WriteToLog
        'Variable declarations
        'Start off with a false value, set it to true after the first successful write to the log
        Dim IsSuccessful As Boolean = False
        'Create the Log entry here
        Dim msLogEntry As StringBuilder
        Dim errorMessage As Object
        Dim ex As Exception
        ' Of the three overloads, only this one takes mSyncLock, so within a process only calls
        ' through it are serialized against each other.
        SyncLock mSyncLock

            Try
                'Open the stream
                Me.OpenStream()
                'Create a log entryn
                If (Not Me.msw Is Nothing) Then
                    msLogEntry = New StringBuilder()
                    msLogEntry.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}{1}", Date.Now, ControlChars.Tab)
                    msLogEntry.AppendFormat("{0,-40}{1}{2,-40}{3}", moduleName, ControlChars.Tab, functionName, ControlChars.Tab)
                    If Not (errorMessages Is Nothing) Then
                        For Each errorMessage In errorMessages
                            ' Each item is followed by a tab, and Nothing is written as a single
                            ' space. For example, the items "a", Nothing, 5 give "a<tab>
                            ' <tab>5<tab>".
                            msLogEntry.AppendFormat("{0}{1}", If(errorMessage Is Nothing, " ", errorMessage.ToString()), ControlChars.Tab)
                        Next
                    End If
                    Me.msw.WriteLine(msLogEntry.ToString)
                    Me.msw.Flush()
                    IsSuccessful = True
                End If
            Catch ex
                Throw New LogEntryWritingFailedException(ex.Message)
                'We are handling this error due to the internationalization support. Only the first exception
                'is localized (if required). Therefore, LoggerUtil doesn't support internationalization
                'since multiple messages can occurr here if the user is trying to log multiple error messages.
                'We just throw the error and don't really send any error message in the exception object
            Finally
                'Close the log stream
                Me.CloseStream()
            End Try
        End SyncLock
        Return IsSuccessful
    End Function
#End Region

#Region "Private Static Method Declarations"

    ''' <summary>
    ''' Acquires global lock based on the setting done in the config file
    ''' </summary>
    ''' <returns>True - successfully acquired the global lock or the configured 
    ''' setting does not require a global lock, 
    ''' False otherwise</returns>
    ''' <remarks></remarks>
    Private Function GetGlobalLock() As Boolean
        Dim bRetVal As Boolean = True
        Dim bGlobalSemaphoreCreatedSuccessfully As Boolean = False
        Try
            Dim oSemaphoreSecurity As New SemaphoreSecurity
            ' Everyone is granted full control so that processes under other accounts can open the
            ' same named semaphore. With an initial and maximum count of 1, it admits one holder
            ' at a time.
            Dim oSemaphoreSecurityRule As New SemaphoreAccessRule(New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing), SemaphoreRights.FullControl, AccessControlType.Allow)
            oSemaphoreSecurity.SetAccessRule(oSemaphoreSecurityRule)
            ' The flag receives whether this call created the semaphore or opened an existing one;
            ' the handle is used the same way in both cases. A failure leaves mglobalsemaphore as
            ' it was and returns False.
            Me.mglobalsemaphore = New Semaphore(1, 1, msGatewaySignalName, bGlobalSemaphoreCreatedSuccessfully, oSemaphoreSecurity)

            bRetVal = True
        Catch loException As Exception
            bRetVal = False
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Releases the global lock if it has already been acquired
    ''' </summary>
    ''' <returns>True - lock has been released, false otherwise.</returns>
    ''' <remarks></remarks>
    Private Function ReleaseGlobalLock() As Boolean
        Try
            Try
                ' A failed release is ignored so the handle is still closed below.
                If Me.mbGlobalSemaphoreHeld AndAlso Not Me.mglobalsemaphore Is Nothing Then
                    Me.mbGlobalSemaphoreHeld = False
                    Me.mglobalsemaphore.Release()
                End If
            Catch ex As Exception
            End Try
            If Not Me.mglobalsemaphore Is Nothing Then
                Me.mglobalsemaphore.Close()
                Me.mglobalsemaphore = Nothing
            End If
        Catch loException As Exception
        End Try
        Return True
    End Function

#End Region

#Region "Private Function Declarations"

    ''' <summary>
    ''' Opens the stream to the underlying log file.
    ''' Creates the log file if one does not exist
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OpenStream()
        Try
            ' The semaphore is created whether or not signaling is on, but it is waited on and
            ' released only when signaling is on. WaitOne has no timeout, so this blocks until the
            ' other holder releases. Errors are ignored, and the write goes ahead without waiting.
            If Me.mbEnableSignaling AndAlso Not Me.mglobalsemaphore Is Nothing Then
                Me.mbGlobalSemaphoreHeld = Me.mglobalsemaphore.WaitOne()
            End If
        Catch ex As Exception
            'Never throw an exception for the globalsemaphore
        End Try

        If Not Directory.Exists(Me.ErrorLogPath) Then
            Directory.CreateDirectory(Me.ErrorLogPath)
            mbLogFileSizeExceedsThreshold = False
            mOpenMode = FileMode.CreateNew
        End If

        ' The open mode is decided here on every open. An existing file whose first line matches
        ' is appended to without a header. An existing file that does not match is truncated and
        ' gets a new header. A missing file is created with a header. With signaling on, the wait
        ' above keeps this check and open from interleaving among writers sharing the signal name.
        If File.Exists(ErrorLogFile) Then
            If Not (mbLogFileSizeExceedsThreshold) Then
                ' Once the flag is True, the first line is not re-read until a setter resets it.
                mbLogFileSizeExceedsThreshold = Me.CheckLogHeaders()
            End If
            mOpenMode = CType(IIf(mbLogFileSizeExceedsThreshold, FileMode.Append, FileMode.Truncate), FileMode)
        Else
            mbLogFileSizeExceedsThreshold = False
            mOpenMode = FileMode.CreateNew
        End If

        ' FileShare.ReadWrite lets other processes read and write the file while it is open here.
        Me.mfs = New FileStream(ErrorLogFile, mOpenMode, FileAccess.Write, FileShare.ReadWrite)
        If (Not Me.mfs Is Nothing) Then
            Me.msw = New StreamWriter(Me.mfs)
            If Not Me.msw Is Nothing AndAlso Not mbLogFileSizeExceedsThreshold Then
                Me.WriteLogHeaders()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the stream pointing to the underlying error log file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CloseStream()
        Try
            If (Not Me.msw Is Nothing) Then
                ' The writer is closed before the stream so its buffered text is flushed into the
                ' file, and the semaphore is released only after both are closed, and only when
                ' this writer holds it.
                msw.Close()
                msw.Dispose()
                msw = Nothing
            End If
            If (Not Me.mfs Is Nothing) Then
                Me.mfs.Close()
                Me.mfs.Dispose()
                Me.mfs = Nothing
            End If
            If Me.mbGlobalSemaphoreHeld AndAlso Not Me.mglobalsemaphore Is Nothing Then
                Me.mbGlobalSemaphoreHeld = False
                Me.mglobalsemaphore.Release()
            End If
        Catch e As Exception
            'We are not throwing an exception out just in case something goes wrong
        End Try
    End Sub

    'Method appends the header details to the log file
    Private Sub WriteLogHeaders()
        Dim objSoftwareVersion As OperatingSystem = Nothing
        Dim moSelectQuery As SelectQuery = Nothing
        Dim moManagementObject As ManagementObject = Nothing
        Dim moSearcher As ManagementObjectSearcher = Nothing
        Dim currentProductInfo As String
        If Not msw Is Nothing Then
            'Write product information
            currentProductInfo = String.Format("{0} v{1}", Me.ProductLongName, Me.ProductVersion)
            ' This line must stay first in the file, because CheckLogHeaders compares it, trimmed,
            ' with "LongName vVersion". Example: long name "Abc Tool" and version "2.1" give four
            ' tabs followed by "Abc Tool v2.1". Nothing formats as an empty string.
            msw.WriteLine(ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + currentProductInfo)
            'Write OS information
            objSoftwareVersion = Environment.OSVersion
            If Not (objSoftwareVersion Is Nothing) Then
                msw.WriteLine(String.Format("{0} {1}", "Platform:", objSoftwareVersion.Platform.ToString))
                msw.WriteLine(String.Format("{0} {1}", "OS Version:", objSoftwareVersion.Version.ToString))
                'Get OS language from the installed OS
                moSelectQuery = New SelectQuery("Win32_OperatingSystem")
                'Check if the strongly named assembly you are creating the WMI object
                'has been installed into the .NET cache. If that is not done then you will 
                'get FileNotFoundException when the WMI call is made
                If Not (moSelectQuery Is Nothing) Then
                    moSearcher = New ManagementObjectSearcher(moSelectQuery)
                    If Not (moSearcher Is Nothing) Then


                        ' Only the first Win32_OperatingSystem instance is read. A failing or
                        ' missing property is ignored and drops the remaining OS lines. An error
                        ' from Get itself is not caught here and reaches the caller of OpenStream.
                        For Each moManagementObject In moSearcher.Get()
                            Try
                                'Access the Win32_OperatingSystem  
                                If Not moManagementObject Is Nothing Then
                                    msw.WriteLine(String.Format("{0} {1}", "OS Service Pack:", moManagementObject("ServicePackMajorVersion").ToString))
                                    msw.WriteLine(String.Format("{0} {1}", "OS Language:", moManagementObject("oslanguage").ToString))
                                End If
                            Catch e As Exception
                            Finally
                                moManagementObject.Dispose()
                                moManagementObject = Nothing
                            End Try
                            Exit For
                        Next
                        moSearcher.Dispose()
                        moSearcher = Nothing
                    End If
                    moSelectQuery = Nothing
                End If

                Dim oHeader As LogHeader = Nothing
                If Not mLogHeaders Is Nothing Then
                    For Each oHeader In mLogHeaders
                        ' Extra headers are written one per line as "Name: Value", in list order.
                        msw.WriteLine(String.Format("{0}: {1}", oHeader.HeaderName, oHeader.HeaderValue))
                    Next
                End If


                'Write the divideline
                msw.WriteLine("--------------------------------------------------------------------------------")

                'update the internal flag
                mbLogFileSizeExceedsThreshold = True

                'Ensure that all new log entries after the header information is always appended to the file
                mOpenMode = FileMode.Append
            End If
        End If
    End Sub

    'Checks whether the product information in the header of the log file matches the
    'current product long name and version
    Private Function CheckLogHeaders() As Boolean
        Dim productInfoHeader As StreamReader = Nothing
        Dim productInfo As String
        Dim currentProductInfo As String
        CheckLogHeaders = False
        Try
            'Open reader
            productInfoHeader = New StreamReader(Me.ErrorLogFile)
            If Not productInfoHeader Is Nothing Then
                'Read the product information line from the file
                productInfo = productInfoHeader.ReadLine
                'Check if the Product description info Matches
                currentProductInfo = String.Format("{0} v{1}", Me.ProductLongName, Me.ProductVersion)
                ' Both sides are trimmed, so the header's leading tabs do not matter, and the
                ' comparison is case-sensitive. An empty file gives Nothing here, so it counts as
                ' a mismatch and is truncated.
                If (Not productInfo Is Nothing AndAlso productInfo.Trim.Equals(currentProductInfo.Trim)) Then
                    CheckLogHeaders = True
                Else
                    CheckLogHeaders = False
                End If
            End If

        Catch e As Exception
            ' Any read error becomes HeaderCheckingFailedException carrying only the message.
            Throw New HeaderCheckingFailedException(e.Message)
        Finally
            If Not productInfoHeader Is Nothing Then
                productInfoHeader.Close()
                productInfoHeader.Dispose()
                productInfoHeader = Nothing
            End If
        End Try
    End Function

#End Region

End Class
End Namespace
